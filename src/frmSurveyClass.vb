' Runs a touch-screen survey page by page. It lays questions from the shared SurveyQ array onto
' panels and controls pooled by myFactory, and control events write each answer into that
' question's DefaultAnswer. On Next the form checks answers, resolves conflicts, applies skip
' logic and builds the following page. loadSurvey fills a page by calling loadQ, which hands each
' question to a Load* helper; each helper advances CurrentQuestion, CurrentNumber, the panel
' number and the running scrnTop, and calls ScrollQ on overflow. ResetPanels must run before each
' page so the pool counters start again at 1. Audio plays from a rotating voiceQue through
' ReadQuestion and Timer1, QuickSave writes a binary snapshot at each section start, and
' SaveResults appends the final answer lines.
Imports System.IO

Public Class frmSurveyClass

    ''' <summary>
    ''' Set True on MouseUp and cleared by Timer1_Tick, so a second press in the left 24 pixels of
    ''' pnlControl before the timer fires counts as the hidden double tap that pnlControl_MouseDown
    ''' acts on.
    ''' </summary>
    Dim DoubleClicked As Boolean = False
    ''' <summary>
    ''' Set when TxtFillin_Validating rejects an over-long answer, so the LostFocus that follows
    ''' leaves the keyboard and scroll position alone; LostFocus clears it again and LoadFillin
    ''' resets it for each fill-in it builds.
    ''' </summary>
    Dim myValidating As Boolean
    ''' <summary>
    ''' Source of every pooled panel and control used on a page; panels are addressed by number
    ''' starting at 1, and its Width is kept equal to pnlControl.Width by New and SetOrientation.
    ''' </summary>
    Dim myFactory As GUIFactory
    ''' <summary>
    ''' Only read at the end of loadSurvey, where it is brought to the front when it holds a label.
    ''' </summary>
    Dim tempQlabel As HTMLlabel
    ''' <summary>
    ''' Playback order for the current page: loadQ enqueues QPanel objects for questions with
    ''' sounds, and LoadSingleSelect and LoadMultiSelect enqueue answer sound names as strings.
    ''' ReadQuestion rotates it by moving the played item to the back, and loadSurvey clears it.
    ''' </summary>
    Dim voiceQue As Queue = New Queue
    ''' <summary>
    ''' Item ReadQuestion highlighted last. Nothing tells ReadQuestion to start over from the queue
    ''' head and record a fresh firstquestion, which is why picPlay_Click and btnNext_Click clear
    ''' it.
    ''' </summary>
    Dim lastquestion As Object
    ''' <summary>
    ''' Qnum of the first QPanel at the head of voiceQue when playback started; when rotation brings
    ''' that panel round again ReadQuestion returns 0, ending the read-through loop.
    ''' </summary>
    Dim firstquestion As Integer

    Public Sub New()

        MyBase.New()

        InitializeComponent()

        ' Menu is cleared before SetOrientation so hCenter is taken from the full screen height
        ' without subtracting the menu bar.
        Menu = Nothing
        ControlBox = False
        Me.WindowState = FormWindowState.Maximized
        Call SetOrientation()
        Me.Refresh()
        ' The factory is created after SetOrientation, so SetOrientation's own update of
        ' myFactory.Width is skipped on this first call; the next line sets the width directly.
        myFactory = New GUIFactory(Me)
        myFactory.Width = pnlControl.Width
        ' Initial placement only; ScrollQ recomputes the bar's bounds, range and visibility every
        ' time it runs.
        VScrollBar1.Bounds = New Rectangle((hCenter * 2), 0, 12, (vCenter * 2) - VScrollBar1.Width)
        VScrollBar1.BringToFront()
        ' The slider starts at the current system volume so opening it later does not jump the
        ' level.
        Me.tbrVolume.Value = GetVolume()
    End Sub

    Private Sub pnlControl_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlControl.Paint

        Dim myPen As New Pen(SystemColors.WindowFrame)

        ' One-pixel separator along the top of the control bar, spanning vCenter * 2, the full
        ' working-area width.
        e.Graphics.DrawLine(myPen, 0, 0, vCenter * 2, 0)
        myPen.Dispose()

    End Sub

    Private Sub picPause_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picPause.Paint

        Dim myPen As New Pen(SystemColors.WindowFrame)
        Dim myBrush As New SolidBrush(SystemColors.WindowFrame)
        Dim myBrushF As New SolidBrush(SystemColors.InactiveBorder)

        ' HighQ is the panel number of the last loaded question that has a sound; above zero the
        ' icon is drawn in the frame colour, otherwise in the inactive border colour so it looks
        ' disabled.
        If HighQ > 0 Then
            e.Graphics.FillRectangle(myBrush, 6, 6, 13, 13)
            e.Graphics.DrawRectangle(myPen, 0, 0, 23, 23)
        Else
            e.Graphics.FillRectangle(myBrushF, 6, 6, 13, 13)
            e.Graphics.DrawRectangle(myPen, 0, 0, 23, 23)

        End If
        myPen.Dispose() : myBrush.Dispose() : myBrushF.Dispose()

    End Sub

    Private Sub picPlay_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picPlay.Paint

        Dim myPen As New Pen(SystemColors.WindowFrame)
        Dim myBrush As New SolidBrush(SystemColors.WindowFrame)
        Dim myBrushF As New SolidBrush(SystemColors.InactiveBorder)

        ' Triangle inside the 24 by 24 box that the rectangle outlines.
        Dim myPlay(2) As Point
        myPlay(0) = New Point(5, 5)
        myPlay(1) = New Point(19, 12)
        myPlay(2) = New Point(5, 19)
        If HighQ > 0 Then
            e.Graphics.FillPolygon(myBrush, myPlay)
            e.Graphics.DrawRectangle(myPen, 0, 0, 23, 23)
        Else
            e.Graphics.FillPolygon(myBrushF, myPlay)
            e.Graphics.DrawRectangle(myPen, 0, 0, 23, 23)
        End If
        myPen.Dispose() : myBrush.Dispose() : myBrushF.Dispose()
    End Sub

    Private Sub picVolume_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picVolume.Paint

        Dim myPen As New Pen(SystemColors.WindowFrame)
        Dim myPenF As New Pen(SystemColors.InactiveBorder)
        Dim myBrush As New SolidBrush(SystemColors.WindowFrame)
        Dim myBrushF As New SolidBrush(SystemColors.InactiveBorder)

        ' Speaker body as a six-point polygon; the three lines drawn beside it form the sound
        ' waves.
        Dim myVolume(5) As Point
        myVolume(0) = New Point(3, 9)
        myVolume(1) = New Point(6, 9)
        myVolume(2) = New Point(11, 3)
        myVolume(3) = New Point(11, 19)
        myVolume(4) = New Point(6, 13)
        myVolume(5) = New Point(3, 13)
        If HighQ > 0 Then
            e.Graphics.FillPolygon(myBrush, myVolume)
            e.Graphics.DrawLine(myPen, 15, 8, 20, 3)
            e.Graphics.DrawLine(myPen, 15, 11, 20, 11)
            e.Graphics.DrawLine(myPen, 15, 15, 20, 19)
            e.Graphics.DrawRectangle(myPen, 0, 0, 23, 23)
        Else
            e.Graphics.FillPolygon(myBrushF, myVolume)
            e.Graphics.DrawLine(myPenF, 15, 8, 20, 3)
            e.Graphics.DrawLine(myPenF, 15, 11, 20, 11)
            e.Graphics.DrawLine(myPenF, 15, 15, 20, 19)
            e.Graphics.DrawRectangle(myPen, 0, 0, 23, 23)
        End If
        myPen.Dispose() : myPenF.Dispose() : myBrush.Dispose() : myBrushF.Dispose()
    End Sub

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        ' Layout is taken from screen metrics rather than the form size, so each resize simply
        ' recomputes every position.
        Call SetOrientation()
    End Sub

    Private Sub picPlay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picPlay.Click
        ' Clearing lastquestion makes ReadQuestion restart from the head of voiceQue and record a
        ' new firstquestion.
        lastquestion = Nothing
        Call ReadQuestion(Nothing)
    End Sub

    Private Sub InputPanel1_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles InputPanel1.EnabledChanged
        ' While a fill-in box has focus the soft keyboard is switched back on whenever something
        ' disables it; TxtFillin_LostFocus clears FillinGotFocus before turning it off.
        If FillinGotFocus Then
            Me.InputPanel1.Enabled = True
        End If
    End Sub

    Private Sub picPause_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picPause.Click
        ' Playback is stopped through SurveyQ(0), so CurrentSound keeps its value and Next or Back
        ' still stops that item.
        SurveyQ(0).StopPlay()
    End Sub

    ''' <summary>
    ''' Checks the visible page, offers conflict and blank-answer prompts, logs the answer, applies
    ''' skip logic and then builds the next page or ends the survey. Every early Exit Sub leaves the
    ''' user on the same page; btnOK_Click calls back in here after a conflict is resolved.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Dim myQ As Integer
        Dim goodPage As Boolean = False
        Dim i As Integer
        Dim lastPanel As Integer
        Dim newPage As Boolean = False
        ' Clearing bolLoop stops Timer1_Tick from continuing the voice read-through while the page
        ' changes.
        bolLoop = False
        Timer1.Enabled = False
        ' The wait cursor doubles as a busy flag: a second tap while a page is being built returns
        ' at once. The answer-change handlers also ignore events while it is set, so controls
        ' filled in during page building do not overwrite answers.
        If Cursor.Current Is Cursors.WaitCursor Then
            Exit Sub
        End If
        Cursor.Current = Cursors.WaitCursor
        Cursor.Show()
        ' pnlBlank covers the question area so the half-built page is not shown during the
        ' rebuild.
        pnlBlank.Visible = True
        VScrollBar1.SendToBack()
        'Stop Currently playing Media
        If CurrentSound > 0 Then
            SurveyQ(CurrentSound).StopPlay()
            CurrentSound = 0
        End If
        ' bolDeactivateBack is set by loadSurvey or fillPage when a page stops at a change of
        ' administration mode; Back is disabled for that one page and the flag is consumed.
        If bolDeactivateBack Then
            btnBack.Enabled = False
            bolDeactivateBack = False
        Else
            If Not bolBtnBack Then
                btnBack.Enabled = True
            End If
        End If
        ' lastPanel ends positive for the index of the last visible answerable panel, negative
        ' when the last visible panel is a label, section header or matrix header, and 0 when none
        ' is visible; skip logic below runs only when it is positive.
        lastPanel = 0
        For i = 1 To myFactory.MaxPanel
            If myFactory(i).Visible Then
                goodPage = False
                myQ = myFactory(i).Qnum
                'See if Defaulted in Answer
                'Skipped Questions need to be validated
                Select Case SurveyQ(myQ).QType
                    ' Answerable types count as answered when DefaultAnswer is non-empty, which
                    ' covers a skipped answer of "0" as well.
                    Case QType.MultipleChoiceChooseOne, QType.MultipleChoiceChooseMultiple, QType.TrueFalse, QType.List, QType.FillIn
                        If Not SurveyQ(myQ).DefaultAnswer = "" Then
                            goodPage = True
                        End If
                        lastPanel = i
                    Case QType.Label, QType.SectionHeader, QType.MatrixColumnHeader
                        ' Display-only panels are given the answer "1" so they pass the blank
                        ' check and never trigger the unanswered prompt.
                        SurveyQ(myQ).DefaultAnswer = "1"
                        goodPage = True
                        lastPanel = 0 - i
                    Case Else
                End Select
            End If
            'SectionHeader and Labels are excluded from conflicting check
            If Not goodPage Then
                ' Any visible panel without an answer raises the blank prompt after the loop; only
                ' answered panels go on to the conflict check.
                newPage = True
            Else
                ' A true result means the answer conflicts with an earlier one. Setting LogicQ to
                ' -1 afterwards makes EvaluateLogic return False for that question, so the prompt
                ' is not raised again.
                If EvaluateLogic(myQ) Then
                    Cursor.Current = Cursors.Default
                    Cursor.Hide()
                    pnlBlank.Visible = False
                    Select Case MsgBox(SurveyQ(myQ).LogicPrompt & vbNewLine & _
                                    "Do you want to change your earlier answer?", _
                                    vbYesNo, "Conflicting Answers")
                        Case MsgBoxResult.Yes
                            ' ResolveLogic shows the earlier question beside this one and swaps
                            ' Next for OK; btnOK_Click later re-enters this handler.
                            Call ResolveLogic(SurveyQ(myQ).LogicQ, myQ)
                            SurveyQ(myQ).LogicQ = -1
                            Exit Sub
                        Case Else
                            Select Case MsgBox("Do you want to change this answer?", vbYesNo, "Conflicting Answers")
                                Case MsgBoxResult.Yes
                                    ' Leaves the page so the user can edit this answer; LogicQ is
                                    ' untouched, so the check runs again on the next tap.
                                    Exit Sub
                                Case Else
                                    SurveyQ(myQ).LogicQ = -1
                            End Select
                    End Select
                End If
            End If
        Next i
        If newPage Then
            Cursor.Current = Cursors.Default
            Cursor.Hide()
            pnlBlank.Visible = False
            ' Answering No returns to the page; Yes carries on with blanks left as they are.
            Select Case MsgBox("You left at least one Question Unanswered.  Did you mean to?", vbYesNo, "Blank Answer")
                Case MsgBoxResult.No
                    Exit Sub
            End Select
        End If
        'Write QuestionID and Answer to Trace Log
        If bolTraceLog Then
            ' Appends one QID, answer and time line per page; a fill-in logs its text instead of
            ' its flag. Any IOException turns the trace log off for the rest of the session.
            Try
                fsLog = New FileStream(storagePath & "\SEDCATrace.txt", FileMode.Append)
                wLog = New StreamWriter(fsLog)
                wLog.AutoFlush = True
                ' CurrentQuestion already points past the page, so CurrentQuestion - 1 is the last
                ' question loaded onto it.
                If SurveyQ(CurrentQuestion - 1).QType = QType.FillIn Then
                    wLog.WriteLine(SurveyQ(CurrentQuestion - 1).QID & "," & SurveyQ(CurrentQuestion - 1).AnswerText(1) & "," & FormatDateTime(Now, DateFormat.LongTime))
                Else
                    wLog.WriteLine(SurveyQ(CurrentQuestion - 1).QID & "," & SurveyQ(CurrentQuestion - 1).DefaultAnswer & "," & FormatDateTime(Now, DateFormat.LongTime))
                End If
            Catch e1 As IOException
                MsgBox(e1.Message & "/nError writing to TraceLog.  TraceLog Discontinued", MsgBoxStyle.OkOnly)
                bolTraceLog = False
            Finally
                If Not IsNothing(wLog) Then wLog.Close()
            End Try
        End If
        ' Assigning Nothing to the Integer sets it to 0; both resets make ReadQuestion start fresh
        ' on the next page.
        firstquestion = Nothing
        lastquestion = Nothing
        'Skip Logic
        If lastPanel > 0 Then
            ' Val reads the leading number only, so a multi-select answer such as "2|3|" gives 2
            ' and a skipped "0" or a blank gives 0; i then selects the AnswerNext entry used
            ' below.
            If Val(SurveyQ(myFactory(lastPanel).Qnum).DefaultAnswer) = 0 Then
                i = 0
            Else
                i = Val(SurveyQ(myFactory(lastPanel).Qnum).DefaultAnswer)
            End If
            ' Marks every question from CurrentQuestion through AnswerNext(i) with this page and
            ' header, and gives each answerable one the answer "0" with AnswerValue(0) set to
            ' strSkipped. SaveResults exports single-select and true/false questions through
            ' AnswerValue(DefaultAnswer), so these write strSkipped. Example: CurrentQuestion 12
            ' with AnswerNext(2) = 15 skips 12 to 15.
            For myQ = CurrentQuestion To SurveyQ(myFactory(lastPanel).Qnum).AnswerNext(i)
                SurveyQ(myQ).Page = CurrentPage
                SurveyQ(myQ).SectionHeader = SectionHeader
                If SurveyQ(myQ).QType = QType.MultipleChoiceChooseOne Or SurveyQ(myQ).QType = QType.MultipleChoiceChooseMultiple _
                Or SurveyQ(myQ).QType = QType.TrueFalse Or SurveyQ(myQ).QType = QType.List Or _
                                    SurveyQ(myQ).QType = QType.FillIn Then
                    CurrentNumber += 1
                    If myQ >= CurrentQuestion And myQ <= SurveyQ(myFactory(lastPanel).Qnum).AnswerNext(i) Then
                        SurveyQ(myQ).DefaultAnswer = "0"
                        SurveyQ(myQ).AnswerValue(0) = strSkipped
                    End If
                End If
            Next myQ
            If i > 0 Then
                'Jump to question after the answer selected
                If SurveyQ(myFactory(lastPanel).Qnum).QType = QType.MultipleChoiceChooseMultiple Then
                    ' Continues after the skip target: with answer "2|3|" and AnswerNext(2) = 15,
                    ' the next page starts at question 16.
                    CurrentQuestion = SurveyQ(myFactory(lastPanel).Qnum).AnswerNext(Val(SurveyQ(myFactory(lastPanel).Qnum).DefaultAnswer)) + 1
                Else
                    CurrentQuestion = SurveyQ(myFactory(lastPanel).Qnum).AnswerNext(SurveyQ(myFactory(lastPanel).Qnum).DefaultAnswer) + 1
                End If
            ElseIf i = 0 Then
                ' After the For loop myQ is one past AnswerNext(0), so the page starts right after
                ' the skipped block; if AnswerNext(0) is below CurrentQuestion the loop does not
                ' run and myQ stays at CurrentQuestion.
                CurrentQuestion = myQ
            End If
        End If
        ' The pools are reset and the page number advanced before loadSurvey, which stamps that
        ' page number on every question it places.
        Call ResetPanels()
        CurrentPage += 1
        'Pre-Load Next Page if any questions on next page
        If CurrentQuestion <= intQuestions And CurrentQuestion > 0 Then
            ' A section header sound plays first, and ReadQuestion then starts the queue for the
            ' new page.
            Call loadSurvey()
            If Not SurveyQ(SectionHeader).SoundName = "" Then
                SurveyQ(SectionHeader).Play()
                CurrentSound = ReadQuestion(Nothing)
            Else
                CurrentSound = ReadQuestion(Nothing)
            End If
            ' Lets the new page paint before the covering pnlBlank is removed.
            Application.DoEvents()
            Cursor.Current = Cursors.Default
            Cursor.Hide()
            pnlBlank.Visible = False
            Exit Sub
        End If
        ' No questions remain: results are saved and the form then stays locked until the keypad
        ' code is entered.
        pnlSectionHeader.Visible = False
        MsgBox("Thank You for Completing the Survey", MsgBoxStyle.OkOnly)
        bolFileOpen = False
        If SaveResults() Then
            MsgBox("Results Saved", MsgBoxStyle.OkOnly)
        End If
        Cursor.Current = Cursors.Default
        Cursor.Hide()
        pnlBlank.Visible = False
        Application.DoEvents()
        pnlControl.Enabled = False
        strKeycode = ""
        Dim MyKeyPad As New keypad
        MyKeyPad.Left = vCenter - (MyKeyPad.Width \ 2)
        MyKeyPad.Top = hCenter - (MyKeyPad.Height \ 2)
        ' The keypad is shown again and again until strKeycode equals strTargetcode and EnterKey
        ' is set; only then does the application exit.
        Do Until strKeycode = strTargetcode And EnterKey
            MyKeyPad.DialogResult = System.Windows.Forms.DialogResult.Retry
            MyKeyPad.ShowDialog()
            Application.DoEvents()
        Loop
        pnlControl.Enabled = True
        Application.Exit()

    End Sub

    ''' <summary>
    ''' Steps back one page by clearing the Page stamps of the questions on the current and previous
    ''' pages and rebuilding the previous page from its first question.
    ''' </summary>
    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        bolLoop = False
        If Cursor.Current Is Cursors.WaitCursor Then
            Exit Sub
        End If
        ' Page 1 has nothing before it.
        If CurrentPage <= 1 Then Exit Sub
        Cursor.Current = Cursors.WaitCursor
        Cursor.Show()
        pnlBlank.Visible = True
        VScrollBar1.SendToBack()
        'Stop Currently playing Media
        If (CurrentSound > 0) Then
            SurveyQ(CurrentSound).StopPlay()
            CurrentSound = 0
        End If
        ' CurrentQuestion can be one past the last question when the survey ended on this page;
        ' only a real question is logged and unstamped.
        If CurrentQuestion <= intQuestions Then
            'Write QuestionID and Answer to Trace Log
            If bolTraceLog Then
                Try
                    fsLog = New FileStream(storagePath & "\SEDCATrace.txt", FileMode.Append)
                    wLog = New StreamWriter(fsLog)
                    wLog.AutoFlush = True
                    If SurveyQ(CurrentQuestion).QType = QType.FillIn Then
                        wLog.WriteLine(SurveyQ(CurrentQuestion).QID & "," & SurveyQ(CurrentQuestion).AnswerText(1) & "," & FormatDateTime(Now, DateFormat.LongTime))
                    Else
                        wLog.WriteLine(SurveyQ(CurrentQuestion).QID & "," & SurveyQ(CurrentQuestion).DefaultAnswer & "," & FormatDateTime(Now, DateFormat.LongTime))
                    End If
                Catch e1 As IOException
                    MsgBox(e1.Message & "/nError writing to TraceLog.  TraceLog Discontinued", MsgBoxStyle.OkOnly)
                    bolTraceLog = False
                Finally
                    If Not IsNothing(wLog) Then wLog.Close()
                End Try
            End If
            'Cancel Hide Logic on Current Question
            SurveyQ(CurrentQuestion).Page = 0
        End If
        ' Example: page 4 showed questions 20 to 24, so CurrentQuestion is 25. After these
        ' decrements the loop clears 24 down to 15, the questions stamped page 4 or 3, and stops
        ' at 14 on page 2; the increment after the loop leaves 15, the first question of page 3.
        CurrentPage -= 1
        CurrentQuestion -= 1

        Do While SurveyQ(CurrentQuestion).Page >= CurrentPage
            If SurveyQ(CurrentQuestion).QType = QType.MultipleChoiceChooseOne Or SurveyQ(CurrentQuestion).QType = QType.MultipleChoiceChooseMultiple Or _
            SurveyQ(CurrentQuestion).QType = QType.TrueFalse Or SurveyQ(CurrentQuestion).QType = QType.List Or _
                                SurveyQ(CurrentQuestion).QType = QType.FillIn Then
                ' Question numbering is rolled back one for each answerable question unwound.
                CurrentNumber -= 1
            End If
            If SurveyQ(CurrentQuestion).QType = QType.MatrixColumnHeader Then
                ' Matrix headers pushed while building these pages are popped, so
                ' intLastMatrixHeader again refers to the header still in effect, or 0 when none
                ' remains.
                intMatrixStack.Pop()
                If intMatrixStack.Count > 0 Then
                    intLastMatrixHeader = intMatrixStack.Peek
                Else
                    intLastMatrixHeader = 0
                End If
            End If
            'Cancel Hide Logic on Current Question
            SurveyQ(CurrentQuestion).Page = 0
            CurrentQuestion -= 1
        Loop
        CurrentQuestion += 1
        ' Takes up the administration mode of the page being rebuilt.
        bolAdminPage = SurveyQ(CurrentQuestion).AdminPage
        bolDeactivateBack = False
        ' Landing on an ordinary page whose previous question belongs to an admin page disables
        ' Back, so the user cannot step into the admin pages.
        If Not SurveyQ(CurrentQuestion).AdminPage And SurveyQ(CurrentQuestion - 1).AdminPage Then
            btnBack.Enabled = False
        End If
        ' The header strip is rebuilt only when the target page belongs to a different section;
        ' SectionHeader 0 hides it.
        If SurveyQ(CurrentQuestion).SectionHeader <> SectionHeader Then
            'Repaint SectionHeader
            SectionHeader = SurveyQ(CurrentQuestion).SectionHeader
            If SectionHeader > 0 Then
                lblSectionHeader.Text = SurveyQ(SectionHeader).Text
                lblSectionHeader.Height = SurveyQ(SectionHeader).Height
                pnlSectionHeader.Height = lblSectionHeader.Height + 12
                pnlSectionHeader.Visible = True
            Else
                pnlSectionHeader.Height = 0
                pnlSectionHeader.Visible = False
            End If
        End If
        ' Same rebuild sequence as btnNext_Click: reset pools, load the page, then start audio.
        Call ResetPanels()
        Call loadSurvey()
        If Not SurveyQ(SectionHeader).SoundName = "" Then
            SurveyQ(SectionHeader).Play()
            CurrentSound = ReadQuestion(Nothing)
        Else
            CurrentSound = ReadQuestion(Nothing)
        End If
        Application.DoEvents()
        Cursor.Current = Cursors.Default
        Cursor.Hide()
        pnlBlank.Visible = False
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Reads the conflict answer back from the pooled controls whose first slot DisplayQ saved
        ' in lowButton, storing it on the ConflictQ copy in the same encoding the live handlers
        ' use.
        ConflictQ(intConflictQ).DefaultAnswer = ""
        Select Case ConflictQ(intConflictQ).QType
            Case QType.MultipleChoiceChooseOne
                ' A single select stores the 1-based position within its button range: lowButton 5
                ' with button 7 checked gives Str(3), which is " 3" with VB's leading space; Val
                ' reads it back as 3.
                For i As Integer = lowButton To highButton

                    If myFactory.QSingleSelect(i).Checked Then
                        ConflictQ(intConflictQ).DefaultAnswer = Str(i - (lowButton - 1))
                    End If
                Next
            Case QType.TrueFalse
                ' The checks run in True, False, Not Sure order; a later checked button overrides
                ' an earlier one.
                If myFactory.QTF(lowButton).QTrue.Checked Then
                    ConflictQ(intConflictQ).DefaultAnswer = "1"
                End If
                If myFactory.QTF(lowButton).QFalse.Checked Then
                    ConflictQ(intConflictQ).DefaultAnswer = "2"
                End If
                If myFactory.QTF(lowButton).QNotSure.Checked Then
                    ConflictQ(intConflictQ).DefaultAnswer = "3"
                End If
            Case QType.List
                If Len(myFactory.QCombobox(lowButton).Text) > 0 Then
                    ' A list stores SelectedIndex + 1, matching CbxList_SelectedIndexChanged.
                    ConflictQ(intConflictQ).DefaultAnswer = Str(myFactory.QCombobox(lowButton).SelectedIndex + 1)
                End If
        End Select
        ' Puts the normal Next and Back controls back before re-running Next, which checks the
        ' page again.
        myFactory(1).Enabled = True
        btnNext.Visible = True
        If Not bolBtnBack Then btnBack.Enabled = True
        btnOK.Visible = False
        pnlOldQ.Visible = False
        Call ResetPanels()
        Call btnNext_Click(sender, e)

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' A one-shot timer: each tick disables it, ends the double-tap window and, while the
        ' read-through loop is active and the queue has items, plays the next one.
        Timer1.Enabled = False
        DoubleClicked = False
        If bolLoop And voiceQue.Count > 0 Then
            CurrentSound = ReadQuestion(CurrentSound)
        End If
    End Sub

    ''' <summary>
    ''' Lets a checked radio button be unchecked by tapping it again. With CheckedChanged clearing
    ''' Toggle on every change, the tap that checks a button leaves Toggle True, and the next tap on
    ''' the still-checked button unchecks it and clears Toggle.
    ''' </summary>
    Public Sub RadioButton_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim myQRadioButton As QRadioButton = CType(sender, QRadioButton)

        If myQRadioButton.Toggle And myQRadioButton.Checked Then
            myQRadioButton.Checked = False
            myQRadioButton.Toggle = False
        End If
        If myQRadioButton.Checked Then myQRadioButton.Toggle = True
    End Sub

    Public Sub RadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim myQRadioButton As QRadioButton = CType(sender, QRadioButton)
        myQRadioButton.Toggle = False
        If CurrentSound > 0 Then
            ' Any answer change restarts Timer1 when audio is in play, so the read-through
            ' continues after the user responds.
            Timer1.Enabled = True
        End If
        If Cursor.Current Is Cursors.Default Then
            If myQRadioButton.Checked Then
                ' The button's Value is its 1-based answer position as a string; unchecking clears
                ' the answer.
                SurveyQ(CType(myQRadioButton.Parent, QPanel).Qnum).DefaultAnswer = myQRadioButton.Value
            Else
                SurveyQ(CType(myQRadioButton.Parent, QPanel).Qnum).DefaultAnswer = ""
            End If
        End If
    End Sub

    Public Sub CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim myQCheckBox As QCheckBox = CType(sender, QCheckBox)
        Dim myQpanel As QPanel = CType(myQCheckBox.Parent, QPanel)
        Dim mycontrol As Control

        If CurrentSound > 0 Then
            Timer1.Enabled = True
        End If
        If Cursor.Current Is Cursors.Default Then
            ' The whole answer is rebuilt from every checkbox in the panel, each checked box
            ' adding its Value followed by "|". Values "1" and "3" checked give "1|3|", which
            ' LoadMultiSelect and SaveResults search for "n|".
            SurveyQ(myQpanel.Qnum).DefaultAnswer = ""
            For Each mycontrol In myQpanel.Controls
                ' The full type name filters out the answer labels that share the panel.
                If mycontrol.GetType.ToString.CompareTo("BraneNo.QCheckBox") = 0 Then
                    If CType(mycontrol, QCheckBox).Checked Then
                        SurveyQ(myQpanel.Qnum).DefaultAnswer = _
                                        SurveyQ(myQpanel.Qnum).DefaultAnswer & _
                                        CType(mycontrol, QCheckBox).Value & "|"
                    End If
                End If
            Next
        End If
    End Sub

    Public Sub TxtFillin_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If CurrentSound > 0 Then
            Timer1.Enabled = True
        End If
        ' Skipped after a rejected validation so focus can return to the box with the keyboard
        ' still up.
        If Cursor.Current Is Cursors.Default And Not myValidating Then
            FillinGotFocus = False
            InputPanel1.Enabled = False
            VScrollBar1.Value = 0
            'scroll back only if GotFocus scrolled for the keyboard
            If pnlControl.Top > InputPanel1.Bounds.Top Then
                ' Undoes the scroll TxtFillin_GotFocus made for the keyboard; the next line
                ' already reset the offset to 0.
                Call ScrollQ()
            End If
            VScrollBar1.Visible = False
        End If
        myValidating = False
    End Sub

    Public Sub TxtFillin_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim myTextBox As QTextBox = CType(sender, QTextBox)
        Dim myPanel As QPanel = CType(myTextBox.Parent(), QPanel)

        FillinGotFocus = True
        InputPanel1.Enabled = True
        'if keyboard will overlap text box, then scroll
        If pnlControl.Top > InputPanel1.Bounds.Top Then
            ' ScrollQ sizes the scrollbar to the keyboard top, then the offset scrolls this panel
            ' up by its distance from the control bar; if that pushes the question text above the
            ' top, the offset is reduced so the text stays visible.
            Call ScrollQ()
            VScrollBar1.Value = pnlControl.Top - myPanel.Top
            'if title is still off the top of the visible screen
            If myPanel.Top < 0 Then
                VScrollBar1.Value -= (0 - myPanel.Top)
            End If
            Application.DoEvents()
        End If

        myTextBox.SelectAll()
    End Sub

    Public Sub TxtFillin_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Dim myTextBox As QTextBox = CType(sender, QTextBox)
        Dim myPanel As QPanel = CType(myTextBox.Parent(), QPanel)

        If Cursor.Current Is Cursors.Default Then
            ' AnswerValue(0) holds the maximum length, the same value LoadFillin uses as
            ' MaxLength; 0 or blank means this check is skipped.
            If myTextBox.TextLength > Val(SurveyQ(myPanel.Qnum).AnswerValue(0)) And _
            Val(SurveyQ(myPanel.Qnum).AnswerValue(0)) > 0 Then
                MsgBox("Your Answer is too long!")
                e.Cancel = True
                myValidating = True
                myTextBox.SelectAll()
                myTextBox.Focus()
                Exit Sub
            Else
                ' Validation routine. 
                If myTextBox.TextLength > 0 Then
                    ' A fill-in keeps its text in AnswerText(1) and uses DefaultAnswer only as an
                    ' answered flag, "1" or "".
                    SurveyQ(myPanel.Qnum).AnswerText(1) = myTextBox.Text
                    SurveyQ(myPanel.Qnum).DefaultAnswer = "1"
                Else
                    SurveyQ(myPanel.Qnum).AnswerText(1) = ""
                    SurveyQ(myPanel.Qnum).DefaultAnswer = ""
                End If
            End If
        End If
    End Sub

    Public Sub CbxList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim myListBox As QListBox = CType(sender, QListBox)

        If CurrentSound > 0 Then
            Timer1.Enabled = True
        End If
        If Cursor.Current Is Cursors.Default Then
            If myListBox.SelectedIndex > -1 Then
                ' SelectedIndex is 0-based, so the third item stores 3; LoadList subtracts 1 when
                ' restoring it.
                SurveyQ(CType(myListBox.Parent, QPanel).Qnum).DefaultAnswer = myListBox.SelectedIndex + 1
            Else
                SurveyQ(CType(myListBox.Parent, QPanel).Qnum).DefaultAnswer = ""
            End If
        End If
    End Sub

    Public Sub TFButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim myRadioButton As QRadioButton = CType(sender, QRadioButton)

        If CurrentSound > 0 Then
            Timer1.Enabled = True
        End If
        If Cursor.Current Is Cursors.Default Then
            If myRadioButton.Checked Then
                ' True/false buttons sit inside the QTrueFalse control, so the question panel is
                ' two parents up.
                SurveyQ(CType(myRadioButton.Parent.Parent, QPanel).Qnum).DefaultAnswer = myRadioButton.Value
            Else
                SurveyQ(CType(myRadioButton.Parent.Parent, QPanel).Qnum).DefaultAnswer = ""
            End If
        End If
    End Sub

    Private Sub VScrollBar1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VScrollBar1.ValueChanged
        'Position in Visible in Window is at negative Scrollbar Value on Form
        pnlSectionHeader.Top = -VScrollBar1.Value
        ' Panels are restacked on every scroll: the header strip moves to minus the scroll value,
        ' so a value of 48 puts it at -48, and each panel follows directly below the previous one.
        myFactory(1).Top = pnlSectionHeader.Bottom
        For i As Integer = 2 To myFactory.MaxPanel
            myFactory(i).Top = myFactory(i - 1).Bottom
        Next

    End Sub

    Private Sub pnlControl_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlControl.MouseDown
        ' A double tap in the leftmost 24 pixels opens the keypad; the loop repeats until the
        ' entered code matches strTargetcode and EnterKey is set.
        If e.X < 24 And DoubleClicked Then
            Dim myButton As System.Windows.Forms.DialogResult
            Cursor.Current = Cursors.Default
            Cursor.Hide()
            ' EndQ and StartQ are both taken as the last question loaded on the current page.
            Dim EndQ As Integer = CurrentQuestion - 1
            Application.DoEvents()
            Dim MyKeyPad As New keypad
            strKeycode = ""
            MyKeyPad.Left = vCenter - (MyKeyPad.Width \ 2)
            MyKeyPad.Top = hCenter - (MyKeyPad.Height \ 2)
            Do Until strKeycode = strTargetcode And EnterKey
                myButton = MyKeyPad.ShowDialog
            Loop
            ' Retry lays out pages with fillPage, which only assigns positions and page stamps,
            ' then walks back to the first question of the last page built and loads it with
            ' controls. Cancel leaves things as they are; any other result closes the application.
            If myButton = System.Windows.Forms.DialogResult.Retry Then
                Dim StartQ As Integer = CurrentQuestion - 1
                CurrentQuestion = EndQ
                'Fill buttons for intervening Pages
                Do While CurrentQuestion <= StartQ
                    Call ResetPanels()
                    CurrentPage += 1
                    Call fillPage()
                Loop
                ' Walks back from the last question laid out to the first question of its page
                ' so loadSurvey redisplays it whole.
                CurrentQuestion = CurrentQuestion - 1
                ' The walk back stops at the first question stamped with a different page.
                Do While SurveyQ(CurrentQuestion).Page = CurrentPage
                    CurrentQuestion = CurrentQuestion - 1
                Loop
                CurrentQuestion = CurrentQuestion + 1
                Call ResetPanels()
                ' Numbering resumes from the number stored on that question when it was first
                ' loaded.
                CurrentNumber = SurveyQ(CurrentQuestion).QNumber
                Call loadSurvey()
                ' Leaving admin pages for an ordinary one re-enables Back unless it is suppressed
                ' through bolBtnBack.
                If Not SurveyQ(CurrentQuestion - 1).AdminPage Then
                    bolAdminPage = False
                    bolDeactivateBack = False
                    If Not bolBtnBack Then btnBack.Enabled = True
                End If
            ElseIf myButton = System.Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            Else : Application.Exit()
            End If
        End If
    End Sub

    Private Sub pnlControl_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlControl.MouseUp
        ' Opens the double-tap window; Timer1_Tick closes it if no second press arrives first.
        DoubleClicked = True
        Timer1.Enabled = True
    End Sub

    Sub loadSurvey()
        ' HighQ starts at 0 so the audio icons look disabled unless a question with a sound is
        ' placed.
        HighQ = 0
        'Begin compiling Page Panel Array from CurrentQuestion
        lblPage.Text = CurrentPage
        VScrollBar1.Visible = False
        voiceQue.Clear()
        ' Places questions until scrnTop passes the top of the control bar or the questions run
        ' out; assigning scrnMax to scrnTop is how this loop and the Load* helpers end a page.
        Do While scrnTop <= pnlControl.Top And CurrentQuestion <= intQuestions
            'Abort if Question not in Current Page known Administration (Full or Limited)
            If (SurveyQ(CurrentQuestion).AdminPage <> bolAdminPage) Then

                ' A question whose admin flag differs from the page's ends the page and disables
                ' Back for it via bolDeactivateBack.
                bolAdminPage = False
                scrnTop = scrnMax
                bolDeactivateBack = True
                Exit Do
            End If
            Menu = Nothing
            Application.DoEvents()
            ' The page and section stamps are what btnBack_Click uses later to find where this
            ' page starts.
            SurveyQ(CurrentQuestion).Page = CurrentPage
            SurveyQ(CurrentQuestion).SectionHeader = SectionHeader
            CurrentPanel = loadQ(CurrentPanel)
            ' Load* helpers advance CurrentQuestion, so CurrentQuestion - 1 is the question just
            ' placed, and its page-break flag ends the page.
            If SurveyQ(CurrentQuestion - 1).PageBrk Then
                'Load Page Break Panel
                scrnTop = scrnMax
            End If
            'Determine whether Skip Logic causes exit from the Page
            For i As Integer = 1 To SurveyQ(CurrentQuestion - 1).index
                ' If any answer of that question can jump past the next question, the page ends
                ' there so btnNext_Click can apply the jump. Example: CurrentQuestion 9 with
                ' AnswerNext(2) = 15 ends the page after question 8.
                If SurveyQ(CurrentQuestion - 1).AnswerNext(i) > CurrentQuestion Then
                    scrnTop = scrnMax
                End If
            Next
        Loop
        lblPage.BringToFront()
        pnlQuestions.BringToFront()
        pnlSectionHeader.BringToFront()
        pnlControl.BringToFront()
        If Not IsNothing(tempQlabel) Then
            tempQlabel.BringToFront()
        End If
        btnNext.Focus()
    End Sub

    ''' <summary>
    ''' Places the question at CurrentQuestion on panel panelNum and returns the next free panel
    ''' number. A type whose Load* helper rejects it for lack of room leaves CurrentQuestion
    ''' unchanged and sets scrnTop to scrnMax.
    ''' </summary>
    Function loadQ(ByVal panelNum As Integer) As Integer
        Dim tempQpanel As QPanel = Nothing
        Dim tempLabel As HTMLlabel
        ' The displayed number is recorded so DisplayQ and the keypad fast-forward can reuse it
        ' later.
        SurveyQ(CurrentQuestion).QNumber = CurrentNumber
        'Current Display Panel is Question Panel #panelnum
        If SurveyQ(CurrentQuestion).QType <> QType.SectionHeader Then
            ' Each question except a section header gets the next pooled panel; the panel is
            ' queued for audio when the question has a sound.
            tempQpanel = myFactory(panelNum)
            pnlQuestions.Controls.Add(tempQpanel)
            tempQpanel.Qnum = CurrentQuestion
            If SurveyQ(CurrentQuestion).SoundName <> "" Then
                voiceQue.Enqueue(tempQpanel)
                tempQpanel.Sound = SurveyQ(CurrentQuestion).SoundName
            End If
        End If
        Select Case SurveyQ(CurrentQuestion).QType
            Case QType.SectionHeader
                ' A section header is accepted only at the top of a page, when nothing or only the
                ' visible header strip is above it; otherwise the page ends and the header opens
                ' the next one.
                If scrnTop = 0 Or (pnlSectionHeader.Visible And scrnTop = pnlSectionHeader.Height) Then
                    'Start new page
                    Call QuickSave()
                    ' QuickSave runs before the header takes effect, so the snapshot is written at
                    ' the start of each section.
                    SectionHeader = CurrentQuestion
                    lblSectionHeader.Text = SurveyQ(CurrentQuestion).Text
                    lblSectionHeader.Width = vCenter * 2
                    ' The extra 6 pixels of padding are reused below as the gap before the first
                    ' panel.
                    lblSectionHeader.Height = CalcLineSpc(SurveyQ(CurrentQuestion).Height) + 6
                    pnlSectionHeader.Height = lblSectionHeader.Height
                    scrnTop = pnlSectionHeader.Height + 6
                    pnlQuestions.Controls.Add(pnlSectionHeader)
                    CurrentQuestion += 1
                    pnlSectionHeader.Visible = True
                Else
                    scrnTop = scrnMax
                End If
            Case QType.Label
                tempQpanel.Top = scrnTop
                ' An item fits if its bottom stays above the control bar; the first panel on a
                ' page is accepted whatever its height so an oversized item still appears, with
                ' ScrollQ handling the overflow.
                If (pnlControl.Top > scrnTop + SurveyQ(CurrentQuestion).screenHeight) Or panelNum = 1 Then
                    tempLabel = tempQpanel.Qlabel
                    tempLabel.Top = 0
                    tempLabel.Left = 0
                    tempLabel.Width = vCenter * 2
                    tempLabel.Height = SurveyQ(CurrentQuestion).Height + 24
                    tempQpanel.Height = tempLabel.Height + 24
                    tempLabel.Text = Trim(SurveyQ(CurrentQuestion).Text)
                    ' The label is first given a generous height so its text can be laid out, then
                    ' shrunk to the measured layout height passed through CalcLineSpc.
                    tempLabel.Height = CalcLineSpc(tempLabel.LayoutHeight) + 6
                    tempQpanel.Height = tempLabel.Height
                    If SurveyQ(CurrentQuestion).SoundName <> "" Then
                        HighQ = panelNum
                    End If
                    tempQpanel.Visible = True
                    tempLabel.Visible = True
                    tempQpanel.Nlabel.Visible = False
                    CurrentQuestion += 1
                    panelNum += 1
                    scrnTop += (tempQpanel.Height + 6)
                    If scrnTop > pnlControl.Top Then
                        Call ScrollQ()
                    End If
                Else
                    scrnTop = scrnMax
                End If
            Case QType.MultipleChoiceChooseOne
                If panelNum = 1 And SurveyQ(CurrentQuestion).CheckBox Then
                    ' A matrix row that lands first on a page repeats its column header from the
                    ' top of intMatrixStack; LoadMatrixHeader advances panelNum, so a fresh panel
                    ' is fetched for the row.
                    Call LoadMatrixHeader(panelNum, tempQpanel, CInt(intMatrixStack.Peek))
                    tempQpanel = myFactory(panelNum)
                    pnlQuestions.Controls.Add(tempQpanel)
                    tempQpanel.Qnum = CurrentQuestion
                End If
                Call LoadSingleSelect(panelNum, tempQpanel, CurrentQuestion)
            Case QType.MultipleChoiceChooseMultiple
                If panelNum = 1 And SurveyQ(CurrentQuestion).CheckBox Then
                    Call LoadMatrixHeader(panelNum, tempQpanel, CInt(intMatrixStack.Peek))
                    tempQpanel = myFactory(panelNum)
                    pnlQuestions.Controls.Add(tempQpanel)
                    tempQpanel.Qnum = CurrentQuestion
                End If
                Call LoadMultiSelect(panelNum, tempQpanel, CurrentQuestion)
            Case QType.MatrixColumnHeader
                Call LoadMatrixHeader(panelNum, tempQpanel, CurrentQuestion)
            Case QType.TrueFalse
                Call LoadTrueFalse(panelNum, tempQpanel, CurrentQuestion)
            Case QType.List
                Call LoadList(panelNum, tempQpanel, CurrentQuestion)
            Case QType.FillIn
                Call LoadFillin(panelNum, tempQpanel, CurrentQuestion)
        End Select
        ' panelNum has been advanced by the helper only when the question was placed.
        loadQ = panelNum
    End Function

    ''' <summary>
    ''' Dry run of loadSurvey used by the keypad fast-forward: it advances the same counters and
    ''' stamps Page and SectionHeader using stored screenHeight values, creating no visible controls
    ''' apart from temporary text measurements for matrix rows.
    ''' </summary>
    Sub fillPage()
        lblPage.Text = CurrentPage
        'Fill labels till last question or out of room for first non-label question
        Do While scrnTop <= pnlControl.Top And CurrentQuestion <= intQuestions
            If (SurveyQ(CurrentQuestion).AdminPage <> bolAdminPage) Then
                bolAdminPage = False
                scrnTop = scrnMax
                bolDeactivateBack = True
                Exit Do
            End If
            ' Both branches call SetOrientation; only an ordinary page also clears the menu first.
            If bolAdminPage Then
                Call SetOrientation()
            Else
                Call SetOrientation()
                Menu = Nothing
            End If
            SurveyQ(CurrentQuestion).Page = CurrentPage
            SurveyQ(CurrentQuestion).SectionHeader = SectionHeader
            Select Case SurveyQ(CurrentQuestion).QType
                Case QType.SectionHeader
                    'Start new page
                    If scrnTop = 0 Or (pnlSectionHeader.Visible And scrnTop = pnlSectionHeader.Height) Then
                        SectionHeader = CurrentQuestion
                        ' Uses the stored screenHeight rather than measuring the header text as
                        ' loadQ does.
                        pnlSectionHeader.Height = SurveyQ(CurrentQuestion).screenHeight
                        scrnTop = pnlSectionHeader.Height
                        CurrentQuestion += 1
                    Else : scrnTop = scrnMax
                    End If

                Case QType.Label
                    'As you pass panels, Allocate screen Lines until you fill the screen
                    myFactory(CurrentPanel).Top = scrnTop
                    myFactory(CurrentPanel).Height = SurveyQ(CurrentQuestion).screenHeight
                    scrnTop += myFactory(CurrentPanel).Height
                    'If screen > than printing room available & Not on first panel of Page
                    'Else Pass Q to the Next Page
                    If scrnTop <= pnlControl.Top Or CurrentPanel = 1 Then
                        ' CurrentLabel is advanced here only; loadQ does not touch it.
                        CurrentQuestion += 1
                        CurrentPanel += 1
                        CurrentLabel += 1
                    Else : scrnTop = scrnMax
                    End If
                Case QType.MultipleChoiceChooseOne
                    ' A matrix row is sized from its own text measured at 208 pixels wide plus a
                    ' 24-pixel button row, and the first row on a page gets 24 extra pixels above
                    ' it.
                    If intLastMatrixHeader > 0 And SurveyQ(CurrentQuestion).CheckBox Then
                        'Force next matrix row to new line
                        If CurrentPanel = 1 Then scrnTop += 24
                        ' Set up a new panel for the First Row
                        myFactory(CurrentPanel).Top = scrnTop
                        ' The label is created only to measure its height and is not added to any
                        ' container.
                        Dim tempHTML As New HTMLlabel
                        tempHTML.Width = 208
                        tempHTML.Text = SurveyQ(CurrentQuestion).Text
                        'No Label Panel on First Row
                        myFactory(CurrentPanel).Height = tempHTML.Height + 24
                        scrnTop += myFactory(CurrentPanel).Height
                    Else 'And pass singleselects to screen & Create Question Panel
                        myFactory(CurrentPanel).Top = scrnTop
                        myFactory(CurrentPanel).Height = SurveyQ(CurrentQuestion).screenHeight
                        scrnTop += myFactory(CurrentPanel).Height
                    End If
                    ' Besides space, the page's radio buttons are capped: CurrentButton 6 plus a
                    ' 5-answer question gives 11, which exceeds 10 and ends the page.
                    If (scrnTop <= pnlControl.Top Or CurrentPanel = 1) And CurrentButton + SurveyQ(CurrentQuestion).index <= 10 Then
                        CurrentButton += SurveyQ(CurrentQuestion).index
                        CurrentPanel += 1
                        CurrentQuestion += 1
                        CurrentQ += 1
                        CurrentNumber += 1

                    Else
                        scrnTop = scrnMax
                    End If

                Case QType.MultipleChoiceChooseMultiple
                    ' Here any active matrix header, not the question's CheckBox flag, selects the
                    ' row layout.
                    If intLastMatrixHeader > 0 Then
                        If CurrentPanel = 1 Then scrnTop += 24
                        ' Set up a new panel for the First Row
                        myFactory(CurrentPanel).Top = scrnTop
                        Dim tempHTML As New HTMLlabel
                        tempHTML.Width = 208
                        tempHTML.Text = SurveyQ(CurrentQuestion).Text
                        'No Label Panel on First Row
                        myFactory(CurrentPanel).Height = tempHTML.Height + 24
                        scrnTop += myFactory(CurrentPanel).Height
                    Else 'And pass checkboxes to screen
                        myFactory(CurrentPanel).Top = scrnTop
                        myFactory(CurrentPanel).Height = SurveyQ(CurrentQuestion).screenHeight
                        scrnTop += myFactory(CurrentPanel).Height
                    End If
                    If (scrnTop <= pnlControl.Top Or CurrentPanel = 1) And CurrentCheckBox + SurveyQ(CurrentQuestion).index <= 10 Then
                        CurrentCheckBox += SurveyQ(CurrentQuestion).index
                        CurrentPanel += 1
                        CurrentQuestion += 1
                        CurrentQ += 1
                        CurrentNumber += 1
                    Else
                        scrnTop = scrnMax
                    End If

                Case QType.MatrixColumnHeader
                    'Create Column Header Panel & Array
                    myFactory(CurrentPanel).Top = scrnTop
                    myFactory(CurrentPanel).Height = SurveyQ(CurrentQuestion).screenHeight
                    scrnTop += myFactory(CurrentPanel).Height
                    ' No Else is needed: when the header does not fit, the raised scrnTop already
                    ' fails the loop test.
                    If scrnTop <= pnlControl.Top Or CurrentPanel = 1 Then
                        intLastMatrixHeader = CurrentQuestion
                        intMatrixStack.Push(CurrentQuestion)
                        CurrentQuestion += 1
                        CurrentPanel += 1
                        CurrentMatrix += 1
                    End If

                Case QType.TrueFalse
                    'Create True/False Panel Radio Button Arrays
                    myFactory(CurrentPanel).Top = scrnTop
                    myFactory(CurrentPanel).Height = SurveyQ(CurrentQuestion).screenHeight
                    scrnTop += myFactory(CurrentPanel).Height
                    If scrnTop <= pnlControl.Top Or CurrentPanel = 1 Then
                        CurrentQuestion += 1
                        CurrentQ += 1
                        CurrentPanel += 1
                        CurrentNumber += 1
                        CurrentTF += 1
                    Else
                        scrnTop = scrnMax
                    End If

                Case QType.List
                    'Create Combobox Panel Combobox Array 
                    myFactory(CurrentPanel).Top = scrnTop
                    myFactory(CurrentPanel).Height = SurveyQ(CurrentQuestion).screenHeight
                    scrnTop += myFactory(CurrentPanel).Height
                    If scrnTop <= pnlControl.Top Or CurrentPanel = 1 Then
                        CurrentPanel += 1
                        CurrentQuestion += 1
                        CurrentQ += 1
                        CurrentNumber += 1
                        CurrentListBox += 1
                    Else : scrnTop = scrnMax
                    End If

                Case QType.FillIn
                    'Create Fill-In Panel Fill-In Array
                    myFactory(CurrentPanel).Top = scrnTop
                    myFactory(CurrentPanel).Height = SurveyQ(CurrentQuestion).screenHeight
                    scrnTop += myFactory(CurrentPanel).Height
                    If scrnTop <= pnlControl.Top Or CurrentPanel = 1 Then
                        CurrentPanel += 1
                        CurrentQuestion += 1
                        CurrentQ += 1
                        CurrentNumber += 1
                        CurrentFillin += 1
                    Else : scrnTop = scrnMax
                    End If
            End Select
            ' Same page-break and skip-jump tests as loadSurvey.
            If SurveyQ(CurrentQuestion - 1).PageBrk Then
                'Load Page Break Panel
                scrnTop = scrnMax
            End If
            'Determine whether Skip Logic causes exit from the Page
            For i As Integer = 1 To SurveyQ(CurrentQuestion - 1).index
                If SurveyQ(CurrentQuestion - 1).AnswerNext(i) > CurrentQuestion Then
                    scrnTop = scrnMax
                End If
            Next
        Loop
    End Sub

    ''' <summary>
    ''' Appends a timestamp line, a line of QIDs and a line of answers for every answerable question
    ''' in order, plus the same for corrected conflict answers if any. Returns True on success; the
    ''' implicit Boolean default means it returns False when saving fails in main memory.
    ''' </summary>
    Private Function SaveResults() As Boolean
        Dim strAnswers As String
        Dim strQuestions As String
        Dim fsResults As FileStream
        Dim i, j As Integer
        Dim testAnswer As String
        Dim matchValue As String
        Dim wResults As StreamWriter
        Try
            fsResults = New FileStream(storagePath & "\results.txt", FileMode.Append)
            wResults = New StreamWriter(fsResults)
            wResults.AutoFlush = True
            strAnswers = ""
            strQuestions = ""
            For i = 1 To intQuestions
                ' Single select and true/false export AnswerValue indexed by the stored answer,
                ' quoted only if it contains a comma; a skipped "0" reads AnswerValue(0), which
                ' skip logic set to strSkipped.
                If SurveyQ(i).QType = QType.MultipleChoiceChooseOne Or SurveyQ(i).QType = QType.TrueFalse Then
                    If SurveyQ(i).DefaultAnswer = "" Then
                        strAnswers += ","
                    Else
                        If InStr(SurveyQ(i).AnswerValue(SurveyQ(i).DefaultAnswer), ",") > 0 Then
                            strAnswers = strAnswers & "'" & SurveyQ(i).AnswerValue(SurveyQ(i).DefaultAnswer) & "',"
                        Else
                            strAnswers = strAnswers & SurveyQ(i).AnswerValue(SurveyQ(i).DefaultAnswer) & ","
                        End If
                    End If
                    strQuestions = strQuestions & SurveyQ(i).QID & ","
                End If
                If SurveyQ(i).QType = QType.List Then
                    If SurveyQ(i).DefaultAnswer = "" Then
                        strAnswers = strAnswers + ","
                    Else
                        ' A list's skipped "0" is written as strSkipped directly, because 0 is not
                        ' an item index here.
                        If SurveyQ(i).DefaultAnswer = "0" Then
                            strAnswers = strAnswers & strSkipped & ","
                        Else
                            strAnswers = strAnswers & "'" & SurveyQ(i).AnswerValue((Val(SurveyQ(i).DefaultAnswer))) & "',"
                        End If
                    End If
                    strQuestions = strQuestions & SurveyQ(i).QID & ","
                End If
                ' A blank multi-select is written as strSkipped, unlike the other types, which
                ' write an empty field.
                If SurveyQ(i).QType = QType.MultipleChoiceChooseMultiple Then
                    If SurveyQ(i).DefaultAnswer = "" Then
                        strAnswers = strAnswers & strSkipped & ","
                    Else
                        ' The selected values are joined with "|" inside one quoted field: answer
                        ' "1|3|" on a 4-choice question gives 'v1|v3|' with each v taken from
                        ' AnswerValue.
                        strAnswers += "'"
                        For j = 1 To SurveyQ(i).index
                            matchValue = Trim(Str(j)) & "|"
                            testAnswer = SurveyQ(i).DefaultAnswer
                            If InStr(testAnswer, matchValue) Then
                                strAnswers = strAnswers & SurveyQ(i).AnswerValue(j) & "|"
                            End If
                        Next j
                        strAnswers += "',"
                    End If
                    strQuestions = strQuestions & SurveyQ(i).QID & ","
                End If
                ' A blank fill-in exports '' and a skipped one exports strSkipped.
                ' Otherwise the trimmed text is quoted.
                If SurveyQ(i).QType = QType.FillIn Then
                    If SurveyQ(i).DefaultAnswer = "" Then
                        strAnswers += "'',"
                    Else
                        If SurveyQ(i).DefaultAnswer = "0" Then
                            strAnswers = strAnswers & strSkipped & ","
                        Else
                            strAnswers = strAnswers & "'" & Trim(SurveyQ(i).AnswerText(1)) & "',"
                        End If
                    End If
                    strQuestions = strQuestions & SurveyQ(i).QID & ","
                End If
            Next i
            ' Three lines per run: date and time, then QIDs, then answers, each list ending in a
            ' trailing comma.
            wResults.WriteLine(FormatDateTime(Now, DateFormat.ShortDate) & "," & FormatDateTime(Now, DateFormat.LongTime))
            wResults.WriteLine(strQuestions)
            wResults.WriteLine(strAnswers)
            strQuestions = ""
            strAnswers = ""
            ' Conflict copies from ResolveLogic are exported the same way, except that a
            ' multi-select or fill-in copy writes nothing.
            For i = 1 To intConflictQ
                If ConflictQ(i).QType = QType.MultipleChoiceChooseOne Or ConflictQ(i).QType = QType.TrueFalse Then
                    If ConflictQ(i).DefaultAnswer = "" Then
                        strAnswers += ","
                    Else
                        strAnswers = strAnswers & ConflictQ(i).AnswerValue(ConflictQ(i).DefaultAnswer) & ","
                    End If
                    strQuestions = strQuestions & ConflictQ(i).QID & ","
                End If
                If ConflictQ(i).QType = QType.List Then
                    If ConflictQ(i).DefaultAnswer = "" Then
                        strAnswers = strAnswers + ","
                    Else
                        strAnswers = strAnswers & "'" & ConflictQ(i).AnswerValue(Val(ConflictQ(i).DefaultAnswer)) & "',"
                    End If
                    strQuestions = strQuestions & ConflictQ(i).QID & ","
                End If
            Next i
            If Len(strQuestions) > 0 Then
                wResults.WriteLine("*** Corrected Answers ***")
                wResults.WriteLine(strQuestions)
                wResults.WriteLine(strAnswers)
            End If
            wResults.Close()
            ' The QuickSave snapshot is removed once results are stored.
            File.Delete(storagePath & "\temp.tsv")
            Return True
        Catch e1 As IOException
            ' The file is let go before the retry; on a full card its close fails as well.
            Try
                ' The file is let go before the retry; on a full card its close fails as well.
                fsResults.Close()
            Catch
            End Try
            ' The first IOException switches storage to main memory for the rest of the session
            ' and retries; a failure there only reports the error.
            If Not storagePath = "\My Documents" Then
                MsgBox(e1.Message & "/nNot Enough Space.  Results will be saved in PDA Main Memory.", MsgBoxStyle.OkOnly)
                storagePath = "\My Documents"
                Return SaveResults()
            Else
                MsgBox(e1.Message & vbNewLine & "Results could not be saved.", MsgBoxStyle.OkOnly)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Overwrites temp.tsv with a binary snapshot of survey state: file names, then per question
    ''' its QID, answer, Page, SectionHeader, answer count and every answer text and value, then the
    ''' page-building counters. Any reader has to read the same fields in the same order and types.
    ''' </summary>
    Private Sub QuickSave()
        Dim fsTemp As FileStream
        Dim i As Integer
        Dim intAnswer As Integer
        Dim wTemp As BinaryWriter
        Try
            fsTemp = New FileStream(storagePath & "\temp.tsv", FileMode.Create)
            wTemp = New BinaryWriter(fsTemp)
            ' "none" stands in the file when no preload file is set.
            wTemp.Write(SurveyFile)
            If AdminPreloadFile = "" Then
                wTemp.Write("none")
            Else
                wTemp.Write(AdminPreloadFile)
            End If
            wTemp.Write(intQuestions)

            For i = 1 To intQuestions
                wTemp.Write(SurveyQ(i).QID)
                ' An empty answer is written as a single space, so a reader has to map " " back to
                ' "".
                If SurveyQ(i).DefaultAnswer = "" Then
                    wTemp.Write(" ")
                Else
                    wTemp.Write(SurveyQ(i).DefaultAnswer)
                End If
                wTemp.Write(SurveyQ(i).Page)
                wTemp.Write(SurveyQ(i).SectionHeader)
                wTemp.Write(SurveyQ(i).index)
                wTemp.Write(intAnswers(i))
                ' Answer slots run from 0 to index, so index + 1 text and value pairs follow each
                ' question.
                For intAnswer = 0 To SurveyQ(i).index
                    wTemp.Write(SurveyQ(i).AnswerText(intAnswer))
                    wTemp.Write(SurveyQ(i).AnswerValue(intAnswer))
                Next
            Next i
            ' Counter block order: question, number, panel, Q, label, button, page, a fixed 1,
            ' fill-in, list, true/false, section header, checkbox.
            wTemp.Write(CurrentQuestion)
            wTemp.Write(CurrentNumber)
            wTemp.Write(CurrentPanel)
            wTemp.Write(CurrentQ)
            wTemp.Write(CurrentLabel)
            wTemp.Write(CurrentButton)
            wTemp.Write(CurrentPage)
            ' The fixed Integer 1 keeps the later fields at their positions for anything reading
            ' the file.
            wTemp.Write(1) 'CurrentBlank depreciated
            wTemp.Write(CurrentFillin)
            wTemp.Write(CurrentListBox)
            wTemp.Write(CurrentTF)
            wTemp.Write(SectionHeader)
            wTemp.Write(CurrentCheckBox)
            wTemp.Close()
            fsTemp.Close()
        Catch e1 As IOException
            Try
                fsTemp.Close()
            Catch
            End Try
            ' Same main-memory fallback as SaveResults: one retry after switching storagePath,
            ' then a message only.
            If Not storagePath = "\My Documents" Then
                MsgBox(e1.Message & "/nNot Enough Space.  Temp.tsv will be saved in PDA Main Memory.", MsgBoxStyle.OkOnly)
                storagePath = "\My Documents"
                Call QuickSave()
            Else
                MsgBox(e1.Message & vbNewLine & "Temp.tsv could not be saved.", MsgBoxStyle.OkOnly)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Shows the earlier question beside the current one and keeps a copy of the current question,
    ''' which btnOK_Click fills with the corrected answer.
    ''' </summary>
    Private Sub ResolveLogic(ByVal OldQuestion As Integer, ByVal NewQuestion As Integer)
        pnlOldQ.Visible = True
        btnOK.Visible = True
        btnNext.Visible = False
        btnBack.Enabled = False
        ' ConflictQ grows by one per conflict and intConflictQ is the index of the newest entry.
        intConflictQ += 1
        ReDim Preserve ConflictQ(intConflictQ)
        ' The copy is built from the QID and then has all fields copied over, so later edits on
        ' the copy leave SurveyQ intact.
        ConflictQ(intConflictQ) = New Question(SurveyQ(NewQuestion).QID, 0)
        ConflictQ(intConflictQ).SetEqualTo(SurveyQ(NewQuestion))
        ' The + 1 matches EvaluateLogic, which compares against SurveyQ(LogicQ + 1).
        Call DisplayQ(OldQuestion + 1, NewQuestion)
    End Sub

    Sub DisplayQ(ByVal OldQuestion As Integer, ByVal ConflictQuest As Integer)
        Dim tempPanel As QPanel
        Dim tempPanel2 As QPanel = Nothing
        ' Builds both panels in pnlOldQ: the earlier question first, then lblConflictCurrent, then
        ' the current question disabled; both take panels at CurrentQ.
        Call ResetPanels()
        scrnTop = lblConflict.Height
        pnlOldQ.Height = pnlControl.Top
        'Add Labels to Panels
        tempPanel = myFactory(CurrentQ)
        tempPanel.Top = scrnTop
        pnlOldQ.Controls.Add(tempPanel)
        Select Case SurveyQ(OldQuestion).QType
            Case QType.MultipleChoiceChooseMultiple
                ' A matrix row shows its column header first, taken from the top of
                ' intMatrixStack.
                If SurveyQ(OldQuestion).CheckBox Then
                    Call LoadMatrixHeader(CurrentQ, tempPanel, CInt(intMatrixStack.Peek))
                    'Add MatrixHeader to pnlConflict
                    tempPanel.Visible = True
                    scrnTop += tempPanel.Height
                    tempPanel = myFactory(CurrentQ)
                    pnlOldQ.Controls.Add(tempPanel)
                    tempPanel.Top = scrnTop
                End If
                Call LoadMultiSelect(CurrentQ, tempPanel, OldQuestion)

            Case QType.MultipleChoiceChooseOne
                If SurveyQ(OldQuestion).CheckBox Then
                    Call LoadMatrixHeader(CurrentQ, tempPanel, CInt(intMatrixStack.Peek))
                    'Add MatrixHeader to pnlConflict
                    tempPanel.Visible = True
                    scrnTop += tempPanel.Height
                    tempPanel = myFactory(CurrentQ)
                    pnlOldQ.Controls.Add(tempPanel)
                    tempPanel.Top = scrnTop
                End If
                Call LoadSingleSelect(CurrentQ, tempPanel, OldQuestion)
            Case QType.TrueFalse
                Call LoadTrueFalse(CurrentQ, tempPanel, OldQuestion)
                lowButton = CurrentTF
            Case QType.List
                Call LoadList(CurrentQ, tempPanel, OldQuestion)
            Case QType.FillIn
                Call LoadFillin(CurrentQ, tempPanel, OldQuestion)
        End Select
        ' Load* helpers advance CurrentQuestion, which this display-only use must undo.
        CurrentQuestion -= 1
        ' The panel shows the number the question had when first asked rather than the running
        ' CurrentNumber.
        tempPanel.Nlabel.Text = Trim$(Str(SurveyQ(OldQuestion).QNumber)) + ")"
        scrnTop += (tempPanel.Height + 6)
        If scrnTop > pnlControl.Top Then
            Call ScrollQ()
        End If
        'add lblConflict label
        lblConflictCurrent.Top = scrnTop
        ' The current question's panel starts below the heading that separates the two questions.
        scrnTop += lblConflictCurrent.Height
        tempPanel2 = myFactory(CurrentQ)
        tempPanel2.Top = scrnTop
        pnlOldQ.Controls.Add(tempPanel2)
        Select Case SurveyQ(ConflictQuest).QType
            Case QType.MultipleChoiceChooseMultiple
                If SurveyQ(ConflictQuest).CheckBox Then
                    Call LoadMatrixHeader(CurrentQ, tempPanel2, CInt(intMatrixStack.Peek))
                    tempPanel2.Visible = True
                    scrnTop += tempPanel2.Height
                    tempPanel2 = myFactory(CurrentQ)
                    pnlOldQ.Controls.Add(tempPanel2)
                    tempPanel2.Top = scrnTop
                End If
                Call LoadMultiSelect(CurrentQ, tempPanel2, ConflictQuest)

            Case QType.MultipleChoiceChooseOne
                If SurveyQ(ConflictQuest).CheckBox Then
                    Call LoadMatrixHeader(CurrentQ, tempPanel2, CInt(intMatrixStack.Peek))
                    tempPanel2.Visible = True
                    scrnTop += tempPanel2.Height
                    tempPanel2 = myFactory(CurrentQ)
                    pnlOldQ.Controls.Add(tempPanel2)
                    tempPanel2.Top = scrnTop
                End If
                ' btnOK reads the current question back from these slots.
                lowButton = CurrentButton
                Call LoadSingleSelect(CurrentQ, tempPanel2, ConflictQuest)
                highButton = CurrentButton - 1
            Case QType.TrueFalse
                lowButton = CurrentTF
                Call LoadTrueFalse(CurrentQ, tempPanel2, ConflictQuest)
            Case QType.List
                lowButton = CurrentListBox
                Call LoadList(CurrentQ, tempPanel2, ConflictQuest)
            Case QType.FillIn
                Call LoadFillin(CurrentQ, tempPanel2, ConflictQuest)
        End Select
        CurrentQuestion -= 1
        tempPanel2.Nlabel.Text = Trim$(Str(SurveyQ(ConflictQuest).QNumber)) + ")"
        scrnTop += tempPanel2.Height + 24
        If scrnTop > pnlControl.Top Then
            Call ScrollQ()
        End If
        pnlOldQ.Visible = True
        pnlOldQ.BringToFront()
        tempPanel.Visible = True
        tempPanel2.Visible = True
        ' Only the earlier question stays editable; the current one is shown for reference.
        tempPanel2.Enabled = False
    End Sub

    ''' <summary>
    ''' Plays the next item in voiceQue and returns the value callers store in CurrentSound: startQ
    ''' unchanged when the queue is empty, 0 when rotation is back at firstquestion, otherwise
    ''' firstquestion, which Next and Back use to stop playback.
    ''' </summary>
    Friend Function ReadQuestion(ByVal startQ As Integer) As Integer
        Dim mySound As String
        Dim bolRepeated As Boolean
        Dim tempQuestion As Object

        picPause.Invalidate()
        picPlay.Invalidate()
        picVolume.Invalidate()
        ' Repainting the icons first lets them pick up the current HighQ.
        If voiceQue.Count = 0 Then
            ReadQuestion = startQ
            Exit Function
        End If
        bolLoop = True
        ' The previous highlight is put back to the frame colour before the next item is chosen.
        If Not IsNothing(lastquestion) Then
            Select Case lastquestion.GetType.ToString
                Case "BraneNo.QPanel"
                    CType(lastquestion, QPanel).Qlabel.ForeColor = SystemColors.WindowFrame
                Case "BraneNo.QTextLabel"
                    CType(lastquestion, QTextLabel).ForeColor = SystemColors.WindowFrame
            End Select
            lastquestion = voiceQue.Peek
            If lastquestion.GetType.ToString = "BraneNo.QPanel" Then
                ' Reaching the starting panel again means every item has been played once, so the
                ' loop stops.
                If CType(lastquestion, QPanel).Qnum = firstquestion Then
                    ReadQuestion = 0
                    Exit Function
                End If
            End If
        Else
            ' First call since a reset: remember which panel the read-through starts from.
            tempQuestion = voiceQue.Peek
            If tempQuestion.GetType.ToString = "BraneNo.QPanel" Then
                firstquestion = CType(tempQuestion, QPanel).Qnum
            End If
            lastquestion = voiceQue.Peek
        End If
        Select Case lastquestion.GetType.ToString
            Case "BraneNo.QPanel"
                CType(lastquestion, QPanel).Qlabel.ForeColor = Color.Red
                mySound = CType(lastquestion, QPanel).Sound
                ' A question whose answers carry sounds, or a label or section header, continues
                ' to the next item without waiting.
                bolRepeated = CType(lastquestion, QPanel).AnswerSounds
                If SurveyQ(CType(lastquestion, QPanel).Qnum).QType = QType.Label Or _
                SurveyQ(CType(lastquestion, QPanel).Qnum).QType = QType.SectionHeader Then
                    bolRepeated = True
                End If


            Case "BraneNo.QTextLabel"
                CType(lastquestion, QTextLabel).ForeColor = Color.Red
                mySound = CType(lastquestion, QTextLabel).Sound
        End Select
        Application.DoEvents()
        ' With more items and continuing playback, the sound plays without stopping and Timer1
        ' triggers the next item; otherwise playback blocks and the timer is stopped.
        If voiceQue.Count > 1 And bolRepeated Then
            SoundResult = PlayNameNoStop(mySound)
            Timer1.Enabled = True
        Else
            SoundResult = PlayName(mySound)
            Timer1.Enabled = False
        End If
        ' Only a successful play rotates the queue, so a failed item is retried next time.
        If SoundResult > 0 Then
            'Iterate to add Next Question to end of queue
            lastquestion = voiceQue.Dequeue
            voiceQue.Enqueue(lastquestion)
        End If

        ReadQuestion = firstquestion
    End Function

    Private Sub ScrollQ()
        'pnlControl remains at same Top
        'pnlQuestions expands by AnswerByLine and ScrollBar is displayed
        VScrollBar1.Value = 0

        ' The visible height ends at the keyboard top while the soft keyboard is on, otherwise at
        ' the control bar.
        If InputPanel1.Enabled Then
            VScrollBar1.Bounds = New Rectangle(Me.Width - VScrollBar1.Width, 0, 12, InputPanel1.Bounds.Top)
        Else
            VScrollBar1.Bounds = New Rectangle(Me.Width - VScrollBar1.Width, 0, 12, pnlControl.Top)
        End If
        VScrollBar1.LargeChange = VScrollBar1.Bounds.Height
        'and scrolljump to next choice
        VScrollBar1.SmallChange = 24
        ' scrnTop includes the 6-pixel gap after the last panel, which the range leaves out.
        VScrollBar1.Maximum = scrnTop - 6
        ' On the first overflow the controls in each question panel shift left to leave room for
        ' the bar, and the bar is shown.
        If scrnTop > pnlControl.Top Then
            If Not VScrollBar1.Visible Then
                'Adjust View for left margin because of Scroll bar
                For Each mycontrol As Control In pnlQuestions.Controls
                    If mycontrol.GetType.ToString.CompareTo("BraneNo.QPanel") = 0 Then
                        For Each mycontrol2 As Control In mycontrol.Controls
                            If mycontrol2.Left > VScrollBar1.Width Then
                                mycontrol2.Left -= (VScrollBar1.Width - 2)
                            End If
                        Next
                    End If
                Next
                VScrollBar1.Visible = True
            Else
                'Adjust View for left margin because of Scroll bar
                For Each mycontrol As Control In pnlQuestions.Controls
                    ' When the bar is already visible this branch shifts the controls back right
                    ' and hides it.
                    If mycontrol.GetType.ToString.CompareTo("BraneNo.QPanel") = 0 Then
                        For Each mycontrol2 As Control In mycontrol.Controls
                            If mycontrol2.Left > 0 Then
                                mycontrol2.Left += (VScrollBar1.Width - 2)
                            End If
                        Next
                    End If
                Next
                VScrollBar1.Visible = False
            End If
        End If
        ' The question area narrows by the bar's 12-pixel width while the bar is shown.
        If VScrollBar1.Visible Then
            pnlQuestions.Width = (vCenter * 2) - 12
        Else
            pnlQuestions.Width = (vCenter * 2)
        End If
        pnlQuestions.BringToFront()
        pnlControl.BringToFront()
        VScrollBar1.BringToFront()
    End Sub

    ''' <summary>
    ''' Must run before each page is built: the layout restarts under the header strip if it is
    ''' visible, and every pool counter returns to slot 1.
    ''' </summary>
    Private Sub ResetPanels()
        If pnlSectionHeader.Visible Then
            scrnTop = pnlSectionHeader.Height
        Else
            scrnTop = 0
        End If
        ' The factory is cleared before the counters restart, so slots from the previous page can
        ' be handed out again.
        myFactory.ClearGUI()

        CurrentPanel = 1
        CurrentQ = 1
        CurrentLabel = 1
        CurrentFillin = 1
        CurrentListBox = 1
        CurrentMatrix = 1
        CurrentButton = 1
        CurrentCheckBox = 1
        CurrentTF = 1
    End Sub

    ''' <summary>
    ''' Returns True when question q's answer stands in the LogicCompare relation to the answer of
    ''' SurveyQ(LogicQ + 1); btnNext_Click treats True as a conflict.
    ''' </summary>
    Private Function EvaluateLogic(ByVal q As Integer) As Boolean

        ' A negative LogicQ means no check, or one already settled by the user.
        If SurveyQ(q).LogicQ < 0 Then
            EvaluateLogic = False
            Exit Function
        End If
        ' An operator not listed here leaves the function at its False default.
        Select Case SurveyQ(q).LogicCompare
            Case "<"
                If SurveyQ(q).CompareTo(SurveyQ(SurveyQ(q).LogicQ + 1).DefaultAnswer) < 0 Then
                    EvaluateLogic = True
                End If
            Case "<="
                If SurveyQ(q).CompareTo(SurveyQ(SurveyQ(q).LogicQ + 1).DefaultAnswer) <= 0 Then
                    EvaluateLogic = True
                End If
            Case "="
                If SurveyQ(q).CompareTo(SurveyQ(SurveyQ(q).LogicQ + 1).DefaultAnswer) = 0 Then
                    EvaluateLogic = True
                End If
            Case ">="
                If SurveyQ(q).CompareTo(SurveyQ(SurveyQ(q).LogicQ + 1).DefaultAnswer) >= 0 Then
                    EvaluateLogic = True
                End If
            Case ">"
                If SurveyQ(q).CompareTo(SurveyQ(SurveyQ(q).LogicQ + 1).DefaultAnswer) > 0 Then
                    EvaluateLogic = True
                End If
            Case "NOT="
                If SurveyQ(q).CompareTo(SurveyQ(SurveyQ(q).LogicQ + 1).DefaultAnswer) <> 0 Then
                    EvaluateLogic = True
                End If
        End Select
    End Function


    ''' <summary>
    ''' Builds a matrix column-header panel and pushes it on intMatrixStack. panelnum and
    ''' tempQuestion are ByRef: when loadQ passes CurrentQuestion it moves to the next question,
    ''' while a header repeated from intMatrixStack.Peek passes a converted value whose increment is
    ''' discarded.
    ''' </summary>
    Private Sub LoadMatrixHeader(ByRef panelnum As Integer, ByRef tempQpanel As QPanel, ByRef tempQuestion As Integer)
        Dim i As Integer
        Dim tempQlabel As QTextLabel

        tempQpanel.Top = scrnTop
        'Create Column Header Panel & Array
        If (pnlControl.Top > scrnTop + SurveyQ(tempQuestion).screenHeight) Or panelnum = 1 Then
            'Form MatrixHeader Prompt
            Dim tempLabel As HTMLlabel
            tempLabel = tempQpanel.Qlabel
            tempLabel.Text = SurveyQ(tempQuestion).Text
            tempLabel.Height = tempLabel.LayoutHeight + 6
            'Calculate Width and Top & Left position of Column Header Labels
            Dim tempWidth As Integer
            ' Columns share 160 pixels: 4 answers give 40 each.
            tempWidth = 160 \ SurveyQ(tempQuestion).index
            ' The loop writes index + 1 labels, covering AnswerText(0) through AnswerText(index).
            For i = CurrentMatrix To SurveyQ(tempQuestion).index + CurrentMatrix
                tempQlabel = myFactory.QMatrixLabel(i)
                tempQlabel.Top = tempLabel.Height
                ' With CurrentMatrix 1 and 4 answers, labels sit at 40, 80, 120, 160 and 200; the
                ' last four are the columns under which LoadSingleSelect centres its 24-pixel
                ' buttons at 88, 128, 168 and 208.
                tempQlabel.Left = (tempWidth * (i - CurrentMatrix - 1)) + 80
                tempQlabel.Width = tempWidth
                tempQlabel.TextAlign = ContentAlignment.TopCenter
                tempQlabel.Text = SurveyQ(tempQuestion).AnswerText(i - CurrentMatrix)
                tempQpanel.Controls.Add(tempQlabel)
                tempQlabel.Visible = True
            Next
            tempQpanel.Height = 24 + tempLabel.Height
            tempQpanel.Visible = True
            tempLabel.Visible = True
            ' A header repeated at the top of a page is pushed again as well.
            intLastMatrixHeader = tempQuestion
            intMatrixStack.Push(tempQuestion)
            ' i ends one past the last label used, so the next header starts from a fresh slot.
            CurrentMatrix = i
            tempQuestion += 1
            panelnum += 1
            scrnTop += tempQpanel.Height
            If scrnTop > pnlControl.Top Then
                Call ScrollQ()
            End If
        Else : scrnTop = scrnMax
        End If
    End Sub

    ''' <summary>
    ''' Places a single-choice question, either as a matrix row of bare buttons under the active
    ''' header or as a vertical list of buttons with answer labels. Button slots run from
    ''' CurrentButton, and each button's Value is its 1-based answer number.
    ''' </summary>
    Private Sub LoadSingleSelect(ByRef panelnum As Integer, ByRef tempQpanel As QPanel, ByVal tempQuestion As Integer)
        Dim defaultAnswer As Integer
        Dim i As Integer
        Dim tempQbutton As QRadioButton
        Dim tempRow As Integer
        Dim tempQlabel1 As Windows.Forms.Label
        Dim tempAnswerLabel As Windows.Forms.Label
        Dim tempQlabel As HTMLlabel
        Dim tempTop As Integer

        ' The fit test matches loadQ's label case: bottom above the control bar, or first panel on
        ' the page.
        tempQpanel.Top = scrnTop
        'Check whether some or all of Question is Visible in Window
        'or first Q.  It is OK to show first part of a big Q
        'If at least a portion of Q is within Screen and we're not in another Matrix Row
        If (pnlControl.Top > scrnTop + SurveyQ(tempQuestion).screenHeight) Or panelnum = 1 Then
            tempQpanel.Qnum = tempQuestion
            tempQlabel1 = tempQpanel.Nlabel
            tempQlabel = tempQpanel.Qlabel
            If Not bolSupQNum Then
                tempQlabel1.Text = Trim$(Str(CurrentNumber)) & ")"
            End If
            If prtQID Then
                tempQlabel.Text = SurveyQ(tempQuestion).Text & " (" & SurveyQ(tempQuestion).QID & ")"
            Else
                tempQlabel.Text = SurveyQ(tempQuestion).Text
            End If
            tempQlabel.Height = CalcLineSpc(tempQlabel.LayoutHeight) + 6
            ' The stored answer as a number; 0 for a blank or skipped answer.
            defaultAnswer = CType(Val(SurveyQ(tempQuestion).DefaultAnswer), Integer)
            ' Matrix rows are used only while a header is active and the question is marked as a
            ' matrix row through its CheckBox flag.
            If intLastMatrixHeader > 0 And SurveyQ(tempQuestion).CheckBox = True Then
                Dim ButtonWidth As Integer
                ButtonWidth = 160 \ SurveyQ(tempQuestion).index
                'Add as many RadioButtons as possible
                For i = CurrentButton To SurveyQ(tempQuestion).index + CurrentButton - 1
                    tempQbutton = myFactory.QSingleSelect(i)
                    tempQbutton.Top = tempQlabel.Height
                    ' Each button is centred in its column: 4 answers give 40-pixel columns, so
                    ' the first button sits at 80 + 0 + 8 = 88.
                    tempQbutton.Left = (80 + (ButtonWidth * (i - CurrentButton)) + ((ButtonWidth - 24) / 2))
                    tempQbutton.Width = 24
                    tempQbutton.Height = 24
                    tempQbutton.Visible = True
                    tempQpanel.Controls.Add(tempQbutton)
                    ' Checks the button whose position equals the stored answer: CurrentButton 4
                    ' and answer "2" checks slot 5.
                    If Val(SurveyQ(tempQuestion).DefaultAnswer) + CurrentButton = i + 1 Then
                        tempQbutton.Checked = True
                    End If
                    tempQbutton.Value = CType(i - (CurrentButton - 1), String)
                Next i
                tempQpanel.Height = tempQlabel.Height + tempQbutton.Height + 6
            Else
                tempTop = tempQlabel.Height
                ' Example: CurrentButton 4 with 3 answers uses slots 4 to 6 with Values "1" to
                ' "3".
                For i = CurrentButton To SurveyQ(tempQuestion).index + CurrentButton - 1
                    tempRow = i - (CurrentButton - 1)
                    tempQbutton = myFactory.QSingleSelect(i)
                    tempAnswerLabel = myFactory.SingleLabel(i)
                    ' Answer sounds are queued after the question's own panel, and the panel is
                    ' marked so ReadQuestion keeps playing without waiting.
                    If Not SurveyQ(tempQuestion)(tempRow).SoundName = "" Then
                        voiceQue.Enqueue(SurveyQ(tempQuestion)(tempRow).SoundName)
                        tempQpanel.AnswerSounds = True
                    End If
                    tempQbutton.Top = tempTop
                    tempQbutton.Value = CType(tempRow, String)
                    tempQbutton.Visible = True
                    tempAnswerLabel.Text = SurveyQ(tempQuestion).AnswerText(tempRow)
                    tempAnswerLabel.Height = CalcLineSpc(SurveyQ(tempQuestion).AnswerHeight(tempRow)) + 6
                    tempAnswerLabel.Top = tempTop
                    tempAnswerLabel.Visible = True
                    ' Rows stack by each answer label's spaced height, and the panel ends at the
                    ' bottom of the last one.
                    tempTop += tempAnswerLabel.Height
                    tempQpanel.Controls.Add(tempQbutton)
                    tempQpanel.Controls.Add(tempAnswerLabel)
                Next i
                tempQpanel.Height = tempTop
            End If
            'Check Whether User has previously selected this answer
            If defaultAnswer > 0 Then
                ' The stored answer is checked again by slot; RadioButton_CheckedChanged ignores
                ' this because the wait cursor is showing during page building.
                myFactory.QSingleSelect(defaultAnswer + (CurrentButton - 1)).Checked = True
            End If
            tempQlabel.Visible = True
            tempQlabel1.Visible = True
            tempQpanel.Visible = True
            ' i is one past the last slot used, so the next single select starts there.
            CurrentButton = i

            ' HighQ records this panel so the audio icons are drawn enabled.
            If SurveyQ(tempQuestion).SoundName <> "" Then
                HighQ = panelnum
            End If
            panelnum += 1
            CurrentQuestion += 1
            CurrentNumber += 1
            scrnTop += (tempQpanel.Height + 6)

            If scrnTop > pnlControl.Top Then
                Call ScrollQ()
            End If
        Else : scrnTop = scrnMax
        End If
    End Sub

    ''' <summary>
    ''' Multi-choice counterpart of LoadSingleSelect using checkbox slots from CurrentCheckBox; a
    ''' box is checked when the stored answer contains its row number followed by "|".
    ''' </summary>
    Private Sub LoadMultiSelect(ByRef panelnum As Integer, ByRef tempQpanel As QPanel, ByVal tempQuestion As Integer)
        Dim i As Integer
        Dim tempQcheckbox As QCheckBox
        Dim tempRow As Integer
        Dim defaultanswer As Object
        Dim tempQlabel1 As Windows.Forms.Label
        Dim tempAnswerLabel As Windows.Forms.Label
        Dim tempHTML As HTMLlabel
        Dim tempTop As Integer

        tempQpanel.Top = scrnTop
        'Check whether some or all of Question is Visible in Window
        'If at least a portion of Q is within Screen and we're not in another Matrix Row
        If (pnlControl.Top > scrnTop + SurveyQ(tempQuestion).screenHeight) Or panelnum = 1 Then
            tempQlabel1 = tempQpanel.Nlabel
            If Not bolSupQNum Then
                tempQlabel1.Text = Trim$(Str(CurrentNumber)) & ")"
            End If

            tempHTML = tempQpanel.Qlabel
            If prtQID Then
                tempHTML.Text = SurveyQ(tempQuestion).Text & " (" & SurveyQ(tempQuestion).QID & ")"
            Else
                tempHTML.Text = SurveyQ(tempQuestion).Text
            End If
            tempHTML.Height = CalcLineSpc(tempHTML.LayoutHeight) + 6
            ' Kept as the raw "n|" string so InStr can test each row.
            defaultanswer = SurveyQ(tempQuestion).DefaultAnswer
            If intLastMatrixHeader > 0 And SurveyQ(tempQuestion).CheckBox = True Then
                Dim ButtonWidth As Integer
                tempTop = tempHTML.Height
                ButtonWidth = 160 \ SurveyQ(tempQuestion).index
                'Add as many CheckBoxes as possible
                For i = CurrentCheckBox To SurveyQ(tempQuestion).index + CurrentCheckBox - 1
                    tempQcheckbox = myFactory.QMultiSelect(i)
                    tempQpanel.Controls.Add(tempQcheckbox)
                    tempQcheckbox.Top = tempTop
                    tempQcheckbox.Left = (80 + (ButtonWidth * (i - CurrentCheckBox)) + ((ButtonWidth - 24) / 2))
                    tempQcheckbox.Width = 24
                    tempQcheckbox.Height = 24
                    tempQcheckbox.Visible = True
                    ' Row 2 is checked when the answer contains "2|", as in "1|2|".
                    If InStr(defaultanswer, Trim(Str(i - (CurrentCheckBox - 1))) & "|") > 0 Then
                        tempQcheckbox.Checked = True
                    End If
                    tempQcheckbox.Value = CType(i - (CurrentCheckBox - 1), String)
                Next
                tempQpanel.Height = tempHTML.Height + tempQcheckbox.Height + 6
            Else
                tempTop = tempHTML.Height
                For i = CurrentCheckBox To SurveyQ(tempQuestion).index + CurrentCheckBox - 1
                    tempRow = i - (CurrentCheckBox - 1)
                    tempQcheckbox = myFactory.QMultiSelect(i)
                    tempAnswerLabel = myFactory.MultiLabel(i)
                    tempQpanel.Controls.Add(tempQcheckbox)
                    tempQpanel.Controls.Add(tempAnswerLabel)
                    If Not SurveyQ(tempQuestion)(tempRow).SoundName = "" Then
                        voiceQue.Enqueue(SurveyQ(tempQuestion)(tempRow).SoundName)
                        tempQpanel.AnswerSounds = True
                    End If
                    tempAnswerLabel.Text = SurveyQ(tempQuestion).AnswerText(tempRow)
                    tempAnswerLabel.Height = CalcLineSpc(SurveyQ(tempQuestion).AnswerHeight(i - (CurrentCheckBox - 1))) + 6
                    tempAnswerLabel.Top = tempTop
                    tempAnswerLabel.Visible = True
                    tempQcheckbox.Top = tempAnswerLabel.Top
                    tempQcheckbox.Visible = True
                    ' The stored answer is tested per row in the same way as the matrix branch.
                    If InStr(defaultanswer, Trim$(Str(tempRow)) & "|") > 0 Then
                        tempQcheckbox.Checked = True
                    End If
                    ' Str gives the row number with a leading space, so these Values enter the
                    ' rebuilt answer as " 1|"; both InStr and Val still find the number.
                    tempQcheckbox.Value = Str(tempRow)
                    tempQpanel.Height += tempAnswerLabel.Height
                    tempTop = tempTop + tempAnswerLabel.Height
                Next
                ' The running height is replaced by the final stacked height.
                tempQpanel.Height = tempTop
            End If
            tempHTML.Visible = True
            tempQlabel1.Visible = True
            tempQpanel.Visible = True
            ' One past the last checkbox slot used.
            CurrentCheckBox = i
            If SurveyQ(tempQuestion).SoundName <> "" Then
                HighQ = panelnum
            End If
            panelnum += 1
            CurrentQuestion += 1
            CurrentNumber += 1
            scrnTop += (tempQpanel.Height + 6)
            If scrnTop > pnlControl.Top Then
                Call ScrollQ()
            End If
        Else : scrnTop = scrnMax
        End If
    End Sub

    ''' <summary>
    ''' Places a true/false question using one QTrueFalse control from slot CurrentTF; the buttons
    ''' carry the values "1" True, "2" False and "3" Not Sure.
    ''' </summary>
    Private Sub LoadTrueFalse(ByRef panelnum As Integer, ByRef tempQpanel As QPanel, ByVal tempQuestion As Integer)
        Dim anscol As Integer 'answer column
        Dim tempQlabel1 As Windows.Forms.Label
        Dim tempHTML As HTMLlabel
        Dim tempQTF As QTrueFalse

        tempQpanel.Top = scrnTop
        'Check whether some or all of Question is Visible in Window
        'If at least a portion of Q is within Screen and we're not in another Matrix Row
        If (pnlControl.Top > scrnTop + SurveyQ(tempQuestion).screenHeight) Or panelnum = 1 Then
            tempQpanel.Qnum = tempQuestion
            tempQlabel1 = tempQpanel.Nlabel
            If Not bolSupQNum Then
                tempQlabel1.Text = Trim$(Str(CurrentNumber)) & ")"
            End If
            tempHTML = tempQpanel.Qlabel
            If prtQID Then
                tempHTML.Text = SurveyQ(tempQuestion).Text & " (" & SurveyQ(tempQuestion).QID & ")"
            Else
                tempHTML.Text = SurveyQ(tempQuestion).Text
            End If
            tempHTML.Height = CalcLineSpc(tempHTML.LayoutHeight) + 6
            tempQTF = myFactory.QTF(CurrentTF)
            ' The question's CheckBox flag adds the third "Not Sure" choice.
            If SurveyQ(tempQuestion).CheckBox Then
                anscol = 3
                tempQTF.QNotSure.Value = "3"
            Else : anscol = 2
            End If
            tempQpanel.Controls.Add(tempQTF)
            tempQTF.Top = tempHTML.Height
            tempQTF.QTrue.Value = "1"
            tempQTF.QFalse.Value = "2"
            ' A blank answer unchecks all three buttons, since the pooled control may hold an
            ' earlier question's choice.
            If Not SurveyQ(tempQuestion).DefaultAnswer = "" Then
                Select Case SurveyQ(tempQuestion).DefaultAnswer
                    Case "1"
                        tempQTF.QTrue.Checked = True
                    Case "2"
                        tempQTF.QFalse.Checked = True
                    Case "3"
                        tempQTF.QNotSure.Checked = True
                End Select
            Else
                tempQTF.QTrue.Checked = False
                tempQTF.QFalse.Checked = False
                tempQTF.QNotSure.Checked = False
            End If
            ' The panel height is the text plus the whole button control, whether two or three
            ' buttons show.
            tempQpanel.Height = tempHTML.Height + tempQTF.Height
            If anscol = 3 Then
                tempQTF.QNotSure.Visible = True
            Else : tempQTF.QNotSure.Visible = False
            End If
            tempQTF.QTrue.Visible = True
            tempQTF.QFalse.Visible = True
            tempQTF.Visible = True
            tempHTML.Visible = True
            tempQlabel1.Visible = True
            tempQpanel.Visible = True
            If SurveyQ(tempQuestion).SoundName <> "" Then
                HighQ = panelnum
            End If
            CurrentQuestion += 1
            panelnum += 1
            CurrentNumber += 1
            CurrentTF += 1
            scrnTop += (tempQpanel.Height + 6)
            If scrnTop > pnlControl.Top Then
                Call ScrollQ()
            End If
        Else : scrnTop = scrnMax
        End If
    End Sub

    ''' <summary>
    ''' Places a list question as a combobox from slot CurrentListBox, filled with AnswerText(1)
    ''' through AnswerText(index).
    ''' </summary>
    Private Sub LoadList(ByRef panelnum As Integer, ByRef tempQpanel As QPanel, ByVal tempQuestion As Integer)
        Dim j As Integer
        Dim tempQlabel1 As Windows.Forms.Label
        Dim tempHTML As HTMLlabel
        Dim tempQCombobox As QListBox
        tempQpanel.Top = scrnTop
        'Check whether some or all of Question is Visible in Window
        'If at least a portion of Q is within Screen and we're not in another Matrix Row
        If (pnlControl.Top > scrnTop + SurveyQ(tempQuestion).screenHeight) Or panelnum = 1 Then
            tempQlabel1 = tempQpanel.Nlabel
            If Not bolSupQNum Then
                tempQlabel1.Text = Trim$(Str(CurrentNumber)) & ")"
            End If
            tempHTML = tempQpanel.Qlabel
            If prtQID Then
                tempHTML.Text = SurveyQ(tempQuestion).Text & " (" & SurveyQ(tempQuestion).QID & ")"
            Else
                tempHTML.Text = SurveyQ(tempQuestion).Text
            End If
            tempHTML.Height = CalcLineSpc(tempHTML.LayoutHeight) + 6
            tempQCombobox = myFactory.QCombobox(CurrentListBox)
            tempQpanel.Controls.Add(tempQCombobox)
            ' Unlike the other types, the panel height comes straight from the stored
            ' screenHeight.
            tempQpanel.Height = SurveyQ(tempQuestion).screenHeight
            tempQCombobox.Top = tempHTML.Height
            tempQCombobox.Items.Clear()
            ' Items are cleared first because the pooled box may hold a previous question's list.
            For j = 1 To SurveyQ(tempQuestion).index
                tempQCombobox.Items.Add(SurveyQ(tempQuestion).AnswerText(j))
            Next
            If Not SurveyQ(tempQuestion).DefaultAnswer = "" Then
                ' Stored answers are 1-based: "3" selects the third item; a blank shows no
                ' selection.
                tempQCombobox.SelectedIndex = CInt(Val(SurveyQ(tempQuestion).DefaultAnswer) - 1)
            Else
                tempQCombobox.SelectedIndex = -1
            End If
            tempHTML.Visible = True
            tempQlabel1.Visible = True
            tempQCombobox.Visible = True
            tempQpanel.Visible = True
            If SurveyQ(tempQuestion).SoundName <> "" Then
                HighQ = panelnum
            End If
            panelnum += 1
            CurrentQuestion += 1
            CurrentNumber += 1
            CurrentListBox += 1
            scrnTop += (tempQpanel.Height + 6)
            If scrnTop > pnlControl.Top Then
                Call ScrollQ()
            End If
        Else : scrnTop = scrnMax
        End If
    End Sub

    Private Sub LoadFillin(ByRef panelnum As Integer, ByRef tempQpanel As QPanel, ByVal tempQuestion As Integer)
        ' one panel per Question & one textbox per panel
        Dim tempQlabel1 As Windows.Forms.Label
        Dim tempHTML As HTMLlabel
        Dim tempQTextBox As QTextBox

        tempQpanel.Top = scrnTop
        'Check whether some or all of Question is Visible in Window 
        'If at least a portion of Q is within Screen and we're not in another Matrix Row
        If (pnlControl.Top > (scrnTop + SurveyQ(tempQuestion).screenHeight)) Or panelnum = 1 Then
            tempQlabel1 = tempQpanel.Nlabel
            If Not bolSupQNum Then
                tempQlabel1.Text = Trim$(Str(CurrentNumber)) & ")"
            End If
            tempHTML = tempQpanel.Qlabel
            If prtQID Then
                tempHTML.Text = SurveyQ(tempQuestion).Text & " (" & SurveyQ(tempQuestion).QID & ")"
            Else
                tempHTML.Text = SurveyQ(tempQuestion).Text
            End If
            tempHTML.Height = CalcLineSpc(tempHTML.LayoutHeight) + 6
            tempQTextBox = myFactory.QFillin(CurrentFillin)
            tempQpanel.Controls.Add(tempQTextBox)
            tempQTextBox.Top = tempHTML.Height
            ' The stored maximum length comes from AnswerValue(0), the same value
            ' TxtFillin_Validating checks; anything under 1 falls back to 254.
            tempQTextBox.MaxLength = Val(SurveyQ(tempQuestion).AnswerValue(0))
            If tempQTextBox.MaxLength < 1 Then tempQTextBox.MaxLength = 254
            tempQpanel.Height = tempHTML.Height + tempQTextBox.Height + 6
            ' The text is restored from AnswerText(1) only while the answered flag is set.
            If Not SurveyQ(tempQuestion).DefaultAnswer = "" Then
                tempQTextBox.Text = SurveyQ(tempQuestion).AnswerText(1)
            Else
                tempQTextBox.Text = ""
            End If
            tempQpanel.Visible = True
            tempQlabel1.Visible = True
            tempHTML.Visible = True
            tempHTML.BringToFront()
            tempQTextBox.Visible = True
            ' A fresh fill-in starts with no pending rejected validation.
            myValidating = False
            If SurveyQ(tempQuestion).SoundName <> "" Then
                HighQ = panelnum
            End If
            panelnum += 1
            CurrentQuestion += 1
            CurrentNumber += 1
            CurrentFillin += 1
            scrnTop += (tempQpanel.Height + 6)
            If scrnTop > pnlControl.Top Then
                Call ScrollQ()
            End If
        Else : scrnTop = scrnMax
        End If
    End Sub

    ''' <summary>
    ''' Derives the whole layout from screen metrics: vCenter and hCenter are half the working width
    ''' and half the screen height, the control bar sits at the bottom, and the question, blank and
    ''' conflict panels fill the space above it.
    ''' </summary>
    Private Sub SetOrientation()
        vCenter = Screen.PrimaryScreen.WorkingArea.Width \ 2
        ' With a menu shown, its height is taken off before halving.
        If IsNothing(Menu) Then
            hCenter = Screen.PrimaryScreen.Bounds.Bottom \ 2
        Else
            hCenter = (Screen.PrimaryScreen.Bounds.Bottom - SystemInformation.MenuHeight) \ 2
        End If
        pnlControl.Width = vCenter * 2
        ' The control bar sits flush with the bottom of the usable height.
        pnlControl.Top = (hCenter * 2) - pnlControl.Height
        ' Back and Next sit 112 and 60 pixels in from the right edge of the bar.
        btnBack.Left = pnlControl.Width - 112
        btnNext.Left = pnlControl.Width - 60
        pnlBlank.Width = pnlControl.Width
        pnlBlank.Height = pnlControl.Top
        pnlQuestions.Width = pnlControl.Width
        pnlQuestions.Height = pnlControl.Top
        pnlOldQ.Bounds = pnlBlank.Bounds
        pnlSectionHeader.Width = pnlControl.Width
        If Not IsNothing(myFactory) Then
            myFactory.Width = pnlControl.Width
        End If
    End Sub

    ''' <summary>
    ''' With line spacing above 1, converts a pixel height to 16-pixel lines, divides by the spacing
    ''' and adds one line. Example: 100 with spacing 1.5 gives 6 lines, then 4, then 5, so 80
    ''' pixels. A spacing of 1 or less returns the value unchanged.
    ''' </summary>
    Private Function CalcLineSpc(ByVal value As Integer) As Integer
        If myFactory.LineSpacing > 1.0 Then
            value = CInt(Int(value / 16))
            value = CInt(Int(value / myFactory.LineSpacing)) + 1
            Return (value * 16)
        Else : Return value
        End If
    End Function

    Private Sub picVolume_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picVolume.Click
        ' The slider opens only when the page has a question with sound, matching the enabled
        ' icon, and starts from the current system volume.
        If HighQ > 0 Then
            Me.tbrVolume.Value = GetVolume()
            tbrVolume.BringToFront()
            btnVolume.BringToFront()
            tbrVolume.Visible = True
            btnVolume.Visible = True
        End If

    End Sub

    Private Sub tbrVolume_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbrVolume.ValueChanged
        ' Every slider movement is applied to the system volume at once.
        SetVolume(Me.tbrVolume.Value)
    End Sub

    Private Sub btnVolume_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnVolume.Click
        ' Closing also sends both controls behind the page so they cannot take taps.
        tbrVolume.Visible = False
        tbrVolume.SendToBack()
        btnVolume.Visible = False
        btnVolume.SendToBack()
    End Sub

End Class
