''' <summary>
''' Runs the start-up screen of a handheld survey application. The constructor lays out the screen,
''' reads a six-line settings file and shows a modal keypad over and over until the entered code
''' matches the target code. After that, menu handlers load a binary survey into the shared SurveyQ
''' and intAnswers arrays and reset the Current* counters. The operator can then add preloaded admin
''' answers or restore a saved session from temp.tsv, and Start or resume hands control to
''' frmSurvey, which reads the same globals. A survey must be opened first, because preload, resume
''' and Start all index SurveyQ; the options panel writes its settings back to the same ini file.
''' </summary>
Public Class frmMain

    ''' <summary>
    ''' Created in the constructor only after the keypad loop has been passed; the Start and resume
    ''' handlers show it and call loadSurvey.
    ''' </summary>
    Friend WithEvents frmSurvey As frmSurveyClass
    ''' <summary>
    ''' Its Hwnd is what the record key is registered to, so the window is held in a field for the
    ''' form's lifetime.
    ''' </summary>
    Private messageWindow As PDAutils.myMessageWindow

    ''' <summary>
    ''' Order matters: Menu is assigned before SetOrientation so the layout subtracts the menu
    ''' height, and the form is shown before the modal keypad runs.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call

        'Set the menu box
        Menu = MainMenu1
        'Resize form to rotate form

        SetOrientation()
        'Maximize the form

        Me.WindowState = FormWindowState.Maximized
        ' Showing and refreshing here paints the main form behind the keypad dialog that opens
        ' further down.
        Show()
        Refresh()
        'Instantiate new message handler to trap keys from record button

        messageWindow = New PDAutils.myMessageWindow(Me)
        'Register the messagehandler created above

        PDAutils.RegisterHKeys.RegisterRecordKey(messageWindow.Hwnd)
        'Instantiate a new keypad

        Dim myKeypad As New keypad()
        ' Declared outside the Try so the Finally block can close it on every path.
        Dim reader As System.IO.StreamReader

        'Initialize global values for keycode, storage path, and wav path
        strTargetcode = "9999"
        ' These defaults, together with the target code set just above, stay in force when the ini
        ' file does not exist; null paths get the My Documents fallback after the keypad loop.
        strKeycode = ""
        storagePath = Nothing
        WavPath = Nothing
        Me.txtSkippedVal.Text = ""

        bolBtnBack = True
        'Get current directory, assume ini is there 

        appPath = System.IO.Path.GetDirectoryName( _
            System.Reflection.Assembly.GetExecutingAssembly().Location _
            ) & "\SEDCA.ini"
        'Read initialization file

        If System.IO.File.Exists(appPath) Then
            ' The ini holds one value per line, in a fixed order: target code, storage path, wav
            ' path, skipped value, back-button flag, suppress-number flag. A line missing at the
            ' end reads as Nothing, and Nothing never compares equal to "True", so a missing flag
            ' becomes False.
            Try
                Dim fs As New System.IO.FileStream(appPath, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                reader = New System.IO.StreamReader(fs)
                strTargetcode = reader.ReadLine()
                storagePath = reader.ReadLine()
                WavPath = reader.ReadLine()
                strSkipped = reader.ReadLine()
                Dim btnStr As String = reader.ReadLine()
                ' The compare ignores case, so "true" or "TRUE" both give True and anything else
                ' gives False; this matches the "True"/"False" text that btnSaveOptions writes.
                If String.Compare(btnStr, "True", True) = 0 Then
                    bolBtnBack = True
                Else
                    bolBtnBack = False
                End If
                btnStr = reader.ReadLine()
                If String.Compare(btnStr, "True", True) = 0 Then
                    bolSupQNum = True
                Else
                    bolSupQNum = False
                End If
            Catch e As System.InvalidCastException
                'Invalid Casts indicate corrupted, or non-existing Ini
                'Set Defaults
                strSkipped = ""
                bolBtnBack = True
                bolSupQNum = False
            Catch e As System.IO.EndOfStreamException
                'When running in the emulator, the last two contents are not present
                'Set their defaults
                bolBtnBack = True
                bolSupQNum = False
            Catch ex As Exception
                'Catch any all other exceptions
                strTargetcode = "9999"
                storagePath = Nothing
                WavPath = Nothing
                strSkipped = ""
                bolBtnBack = True
                bolSupQNum = False
            Finally
                ' The checkboxes mirror the flags whether they were read or defaulted, but only
                ' when the ini exists; otherwise they keep their designer state.
                If Not IsNothing(reader) Then reader.Close()
                cbxBackEnabled.Checked = bolBtnBack
                cbxSuppressNum.Checked = bolSupQNum
            End Try
        End If
        ' vCenter is half the screen width and hCenter half the usable height, both computed in
        ' SetOrientation. For example, a 240-wide area and a 200-wide keypad give Left = 120 - 100
        ' = 20; the +24 moves the keypad down.
        myKeypad.Left = vCenter - (myKeypad.Width \ 2)
        myKeypad.Top = hCenter - (myKeypad.Height \ 2) + 24
        'Initialize Question Counter to 0

        CurrentQuestion = 0
        'Initialize Screen Width to length of wide screen

        scrnMax = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Bottom + 1

        Me.Menu = MainMenu1

        ' Nothing in this loop changes strKeycode or EnterKey. It ends only when code that runs
        ' during ShowDialog makes the entered code equal the target and sets EnterKey.
        Do While ((strKeycode <> strTargetcode) Or (Not EnterKey))
            ' Reset before every showing so each pass starts from the same dialog result.
            myKeypad.DialogResult = Windows.Forms.DialogResult.Retry
            myKeypad.ShowDialog()
        Loop

        'Controller code
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Cursor.Show()

        frmSurvey = New frmSurveyClass()

        'If we do not have a storage path, or existing directory, assume current directory
        'This avoids the emulator crashing when attempting to access invalid resources

        If storagePath Is Nothing Or Not System.IO.Directory.Exists(storagePath) Then
            ' Or evaluates both sides, and Directory.Exists returns False for Nothing. So a null
            ' path and a nonexistent directory both fall back to My Documents.
            storagePath = "\My Documents"
        End If

        'If we don't have a Wav Path
        If WavPath Is Nothing Or Not System.IO.Directory.Exists(WavPath) Then

            'assume the same locations as the data
            WavPath = "\My Documents"
        End If
        System.Windows.Forms.Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Runs the message loop on a new frmMain. When it returns, the trace writer is closed only if
    ''' tracing is still on and a writer was ever created.
    ''' </summary>
    Public Shared Sub Main()
        Application.Run(New frmMain())
        If bolTraceLog And Not IsNothing(wLog) Then
            wLog.Close()

        End If

    End Sub

    ''' <summary>
    ''' Starts a survey from question 1. Both question panels are shown while loading, and the
    ''' Finally block always leaves the question panel up and reads question 0, even after an
    ''' exception.
    ''' </summary>
    Private Sub btnStart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStart.Click
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Try
            ' The admin-page state comes from question 1, so a survey that opens with admin
            ' questions starts in admin mode.
            bolAdminPage = SurveyQ(1).AdminPage
            CurrentQuestion = 1
            ' A fresh stack for each start keeps matrix state from a previous run from carrying
            ' over.
            intMatrixStack = New Stack()

            frmSurvey.Show()
            frmSurvey.WindowState = FormWindowState.Maximized
            frmSurvey.Refresh()
            ' Lets the maximized form paint before the slower loadSurvey call.
            System.Windows.Forms.Application.DoEvents()

            frmSurvey.pnlBlank.Visible = True
            frmSurvey.pnlQuestions.Visible = True
            frmSurvey.pnlControl.BringToFront()
            ' No section header is shown at a fresh start, so questions begin at the top; resume
            ' instead offsets by the header panel height.
            scrnTop = 0
            frmSurvey.loadSurvey()
            If bolTraceLog Then
                'Make sure we can write to log
                Try
                    ' Append mode keeps every session in one file in the storage directory, each
                    ' marked by a header line with the short date.
                    fsLog = New System.IO.FileStream(storagePath & "\SEDCATrace.txt", System.IO.FileMode.Append)
                    wLog = New System.IO.StreamWriter(fsLog)
                    wLog.AutoFlush = True
                    wLog.WriteLine("****New Session " & FormatDateTime(Now, DateFormat.ShortDate) & "****")
                Catch ex As System.IO.IOException
                    MsgBox(ex.Message & "/nError writing to TraceLog.  TraceLog Discontinued")
                    bolTraceLog = False
                Finally
                    If Not IsNothing(wLog) Then wLog.Close()
                End Try
            End If
        Catch ex As MemberAccessException
            ' Shown when a MemberAccessException escapes the start sequence; tracing is then
            ' switched off for the rest of the run.
            MsgBox("Insufficient Space for Trace Log")
            bolTraceLog = False
        Finally
            frmSurvey.pnlQuestions.Visible = True
            frmSurvey.pnlBlank.Visible = False
            Cursor.Current = Windows.Forms.Cursors.Default
            frmSurvey.pnlControl.BringToFront()
            Application.DoEvents()
            ' The value returned by frmSurvey.ReadQuestion(0) is kept in CurrentSound.
            CurrentSound = frmSurvey.ReadQuestion(0)
        End Try

    End Sub

    ''' <summary>
    ''' Only sets the flag and its label; the flag is checked later when Start or resume opens the
    ''' trace file.
    ''' </summary>
    Private Sub cbxTraceLog_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxTraceLog.CheckStateChanged
        If cbxTraceLog.Checked = True Then
            lblTraceLog.Visible = True
            lblTraceLog.Text = "TraceLog: SEDCATrace.txt"
            bolTraceLog = True
        Else
            lblTraceLog.Visible = False
            lblTraceLog.Text = "TraceLog:"
            bolTraceLog = False
        End If
    End Sub

    ''' <summary>
    ''' Reads a binary survey with BinaryReader in this order: version string, title, question
    ''' count, one record per question, then logic records until the end of the stream. It fills
    ''' SurveyQ, resets every Current* counter and enables the Start, preload and resume menus.
    ''' </summary>
    Private Sub mnuFileOpenSurvey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileOpenSurvey.Click
        'Initialize variables

        OpenFileDialog1.Filter = "SEDCA Survey files (*.svy)|*.svy|All files (*.*)|*.*"

        OpenFileDialog1.FilterIndex = 1
        Dim splitname() As String, surveyVersion As Double
        Dim intAnswer As Integer, index As Integer
        Dim Result As DialogResult = OpenFileDialog1.ShowDialog()
        If Result = System.Windows.Forms.DialogResult.OK Then
            Cursor.Current = Cursors.WaitCursor

            Cursor.Show()
            bolFileOpen = True
            SurveyFile = OpenFileDialog1.FileName
            splitname = Split(SurveyFile, "\")
            lblSurvey.Text = "Survey Loaded:  " & UCase(splitname(UBound(splitname)))
            lblSurvey.Visible = True
            Dim fsSurvey As New System.IO.FileStream(SurveyFile, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim BinaryReader As New System.IO.BinaryReader(fsSurvey)
            Dim strVersion As String, ver() As String, temp As String

            strVersion = BinaryReader.ReadString
            ver = Split(strVersion, ".")
            ' The second and third dot-separated parts form the number. For example, "x.1.07"
            ' gives 1.07, which is compared against 1.07 and 1.6 below.
            surveyVersion = Double.Parse(ver(1) & "." & ver(2), System.Globalization.CultureInfo.InvariantCulture)
            SurveyTitle = BinaryReader.ReadString
            ' When the title contains a ¦ separator, the text after the last ¦ is converted to the
            ' Boolean prtQID.
            splitname = Split(SurveyTitle, "¦")
            If UBound(splitname) > 0 Then
                prtQID = CBool(splitname(UBound(splitname)))
            End If

            intQuestions = BinaryReader.ReadInt32
            ' ReDim takes an upper bound, so both arrays have intQuestions + 1 slots; slot 0 is an
            ' admin placeholder and slots 1..intQuestions hold real questions.
            ReDim SurveyQ(intQuestions)
            ReDim intAnswers(intQuestions)

            SurveyQ(0) = New Question(temp, 0)
            SurveyQ(0).AdminPage = True
            For index = 1 To intQuestions
                temp = BinaryReader.ReadString
                SurveyQ(index) = New Question(temp, index)
                SurveyQ(index).Text = BinaryReader.ReadString
                SurveyQ(index).SoundName = BinaryReader.ReadString
                If SurveyQ(index).SoundName <> "" Then
                    SurveyQ(index).SoundName = WavPath & "\" & SurveyQ(index).SoundName
                End If
                ' Files older than 1.07 store the type as text, either a full name or a
                ' three-letter code. Text that matches no case leaves QType at its existing value.
                If surveyVersion < 1.07 Then
                    temp = BinaryReader.ReadString
                    Select Case temp

                        Case "Section Header", "HDR"
                            SurveyQ(index).QType = QType.SectionHeader
                        Case "Label", "LBL"
                            SurveyQ(index).QType = QType.Label
                        Case "Multiple Choice (Choose One)", "MC1"
                            SurveyQ(index).QType = QType.MultipleChoiceChooseOne
                        Case "Multiple Choice (Choose Multiple)", "MCM"
                            SurveyQ(index).QType = QType.MultipleChoiceChooseMultiple
                        Case "Matrix Column Header", "MTX"
                            SurveyQ(index).QType = QType.MatrixColumnHeader
                        Case "True/False", "TF"
                            SurveyQ(index).QType = QType.TrueFalse
                        Case "List", "LST"
                            SurveyQ(index).QType = QType.List
                        Case "Fill-In", "FLN"
                            SurveyQ(index).QType = QType.FillIn
                    End Select
                Else
                    SurveyQ(index).QType = BinaryReader.ReadInt32
                End If
                SurveyQ(index).CheckBox = BinaryReader.ReadBoolean
                SurveyQ(index).AdminPage = BinaryReader.ReadBoolean
                SurveyQ(index).PageBrk = BinaryReader.ReadBoolean
                SurveyQ(index).Height = BinaryReader.ReadInt32
                ' A stored height of 0 becomes 16.
                If SurveyQ(index).Height = 0 Then SurveyQ(index).Height = 16
                ' Only files above version 1.6 carry a default answer field; for older files the
                ' reader must skip it to stay aligned.
                If surveyVersion > 1.6 Then SurveyQ(index).DefaultAnswer = BinaryReader.ReadString
                ' The stored index is the highest answer slot, so the loop reads index + 1 answer
                ' records; for example, index 3 reads slots 0 to 3. intAnswers keeps a copy of
                ' this value.
                SurveyQ(index).index = BinaryReader.ReadInt32
                intAnswers(index) = SurveyQ(index).index
                SurveyQ(index).Page = 0
                SurveyQ(index).SectionHeader = 0
                For intAnswer = 0 To SurveyQ(index).index
                    SurveyQ(index).AnswerText(intAnswer) = BinaryReader.ReadString
                    SurveyQ(index).AnswerNext(intAnswer) = BinaryReader.ReadInt32
                    SurveyQ(index).AnswerValue(intAnswer) = BinaryReader.ReadString
                    SurveyQ(index).AnswerHeight(intAnswer) = BinaryReader.ReadInt32
                    ' An answer that jumps forward past this question forces a page break after
                    ' it.
                    If Val(SurveyQ(index).AnswerNext(intAnswer)) > index Then
                        SurveyQ(index).PageBrk = True
                    End If
                Next intAnswer
                ' When the admin block ends, the page break after the last admin question is
                ' cleared. For question 1 this applies to the slot-0 placeholder, which is always
                ' an admin page.
                If SurveyQ(index - 1).AdminPage And Not SurveyQ(index).AdminPage Then
                    SurveyQ(index - 1).PageBrk = False
                End If
            Next index

            ' Every answer of the last question gets -1 as its next target.
            For intAnswer = 0 To SurveyQ(intQuestions).index
                SurveyQ(intQuestions).AnswerNext(intAnswer) = -1
            Next intAnswer

            ' After the For loop, index equals intQuestions + 1, so this loop starts. Each logic
            ' record gives a question number and that question's four logic fields, and running
            ' out of data sets index to -1 to stop.
            Do While index >= 0
                Try
                    index = BinaryReader.ReadInt32
                    SurveyQ(index).LogicQ = BinaryReader.ReadInt32
                    SurveyQ(index).LogicCompare = BinaryReader.ReadString
                    SurveyQ(index).LogicConst = BinaryReader.ReadString
                    SurveyQ(index).LogicPrompt = BinaryReader.ReadString
                Catch ex As System.IO.EndOfStreamException
                    index = -1
                End Try
            Loop

            BinaryReader.Close()
            fsSurvey.Close()
            ' Counters restart at the beginning; CurrentQuestion 0 is the placeholder slot until
            ' Start sets it to 1.
            CurrentPanel = 1
            CurrentPage = 1
            CurrentQuestion = 0
            CurrentNumber = 1
            CurrentQ = 1
            CurrentLabel = 1
            CurrentMatrix = 1
            CurrentFillin = 1
            CurrentListBox = 1
            CurrentButton = 1
            CurrentCheckBox = 1
            CurrentTF = 1
            btnStart.Enabled = True
            mnuFileOpenPreload.Enabled = True
            'If temp.tsv exists then allow it to be read
            If System.IO.File.Exists(storagePath & "\temp.tsv") Then
                mnuFileOpenIncomplete.Enabled = True
            End If
            pnlProg.Visible = True
            pnlSplash.Visible = False
            Cursor.Current = Cursors.Default

        End If

    End Sub

    ''' <summary>
    ''' Restores a saved session from temp.tsv over the loaded survey. The file must name the same
    ''' survey path and question count, then supply per-question state and the counters.
    ''' </summary>
    Private Sub mnuFileOpenIncomplete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileOpenIncomplete.Click

        Dim index As Integer, intAnswer As Integer, fsTemp As System.IO.FileStream
        Dim temp As String, BinaryReader As System.IO.BinaryReader

        Try

            ' A truncated file raises EndOfStreamException, which is an IOException, so it reaches
            ' the error message below.
            fsTemp = New System.IO.FileStream(storagePath & "\temp.tsv", System.IO.FileMode.Open, System.IO.FileAccess.Read)
            BinaryReader = New System.IO.BinaryReader(fsTemp)
            Cursor.Current = Cursors.WaitCursor
            temp = BinaryReader.ReadString
            ' The first string must equal the full path of the survey currently open; the second
            ' string is read and ignored.
            If temp <> SurveyFile Then
                MsgBox("Temp file not for this Survey")
                Return
            End If
            temp = BinaryReader.ReadString
            index = BinaryReader.ReadInt32
            If index <> intQuestions Then
                MsgBox("Temp file not for this Survey")
                Return
            End If
            For index = 1 To intQuestions
                temp = BinaryReader.ReadString
                SurveyQ(index).DefaultAnswer = BinaryReader.ReadString
                ' A single space read back here means an empty answer; the same rule applies to
                ' answer text and values below.
                If SurveyQ(index).DefaultAnswer = " " Then
                    SurveyQ(index).DefaultAnswer = ""
                End If

                SurveyQ(index).Page = BinaryReader.ReadInt32
                SurveyQ(index).SectionHeader = BinaryReader.ReadInt32
                ' The answer loop below uses this saved index, not the one from the survey file,
                ' so the saved record count decides how many pairs are read.
                SurveyQ(index).index = BinaryReader.ReadInt32
                intAnswers(index) = BinaryReader.ReadInt32

                For intAnswer = 0 To SurveyQ(index).index
                    SurveyQ(index).AnswerText(intAnswer) = BinaryReader.ReadString
                    If SurveyQ(index).AnswerText(intAnswer) = " " Then
                        SurveyQ(index).AnswerText(intAnswer) = ""
                    End If

                    SurveyQ(index).AnswerValue(intAnswer) = BinaryReader.ReadString
                    If SurveyQ(index).AnswerValue(intAnswer) = " " Then
                        SurveyQ(index).AnswerValue(intAnswer) = ""
                    End If

                Next intAnswer
            Next index

            ' The counters are read in exactly this sequence, with SectionHeader in between and
            ' CurrentCheckBox last, and the file must supply them in this order.
            CurrentQuestion = BinaryReader.ReadInt32
            CurrentNumber = BinaryReader.ReadInt32
            CurrentPanel = BinaryReader.ReadInt32
            CurrentQ = BinaryReader.ReadInt32
            CurrentLabel = BinaryReader.ReadInt32
            CurrentButton = BinaryReader.ReadInt32
            CurrentPage = BinaryReader.ReadInt32
            CurrentMatrix = BinaryReader.ReadInt32
            CurrentFillin = BinaryReader.ReadInt32
            CurrentListBox = BinaryReader.ReadInt32
            CurrentTF = BinaryReader.ReadInt32
            SectionHeader = BinaryReader.ReadInt32
            bolAdminPage = False
            CurrentCheckBox = BinaryReader.ReadInt32
            intMatrixStack = New Stack()
            BinaryReader.Close()
            fsTemp.Close()

            ' A saved section header means CurrentQuestion points at the header. Its text fills
            ' the header panel, scrnTop is pushed down by the panel height (a 32-high label gives
            ' 44), and the counter steps past the header.
            If SectionHeader > 0 Then
                frmSurvey.lblSectionHeader.Text = SurveyQ(CurrentQuestion).Text
                frmSurvey.lblSectionHeader.Height = SurveyQ(CurrentQuestion).Height
                frmSurvey.pnlSectionHeader.Height = frmSurvey.lblSectionHeader.Height + 12
                scrnTop = frmSurvey.pnlSectionHeader.Height
                frmSurvey.pnlSectionHeader.Visible = True
                CurrentQuestion = CurrentQuestion + 1
            Else
                frmSurvey.pnlSectionHeader.Height = 0
                scrnTop = 0
            End If

            ' The back button is enabled only past question 1 and only when the option allows it.
            If CurrentQuestion > 1 And bolBtnBack Then
                frmSurvey.btnBack.Enabled = True
            End If
            frmSurvey.Show()
            frmSurvey.loadSurvey()
            frmSurvey.WindowState = FormWindowState.Maximized
            If bolTraceLog Then
                Try
                    fsLog = New System.IO.FileStream(storagePath & "\SEDCATrace.txt", System.IO.FileMode.Append)
                    wLog = New System.IO.StreamWriter(fsLog)
                    wLog.AutoFlush = True
                    wLog.WriteLine("****New Session " & FormatDateTime(Now, DateFormat.ShortDate) & "****")
                Catch ex As System.IO.IOException
                    MsgBox(ex.Message & "/nError writing to TraceLog.  TraceLog Discontinued")
                    bolTraceLog = False
                Finally
                    If Not IsNothing(wLog) Then wLog.Close()
                End Try
            End If
        Catch ex As System.IO.IOException
            MsgBox("Error Reading Temp File.")
        Finally
            ' Runs on every path, including the early returns after a mismatch, so the temp file
            ' is always released.
            If Not IsNothing(fsTemp) Then fsTemp.Close()
        End Try
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Reads admin answers from a preload file for consecutive admin-page questions starting at 1,
    ''' and stops at the first non-admin question. Choice, true/false and list questions read a
    ''' skipped string and a default answer. Fill-in questions read a skipped string and an answer
    ''' text; other types read nothing.
    ''' </summary>
    Private Sub mnuFileOpenPreload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileOpenPreload.Click
        Dim index As Integer
        Dim splitname() As String, temp As String
        Dim result As System.Windows.Forms.DialogResult

        OpenFileDialog1.Filter = "SEDCA preload files (*.adm)|*.adm|All files (*.*)|*.*"
        OpenFileDialog1.FilterIndex = 1
        result = OpenFileDialog1.ShowDialog()

        If result = DialogResult.OK Then
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            bolFileOpen = True
            AdminPreloadFile = OpenFileDialog1.FileName
            splitname = Split(AdminPreloadFile, "\")
            lblPreload.Text = "Preload Loaded:  " & UCase(splitname(UBound(splitname)))
            lblPreload.Visible = True
            Dim fs As New System.IO.FileStream(AdminPreloadFile, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim BinaryReader As New System.IO.BinaryReader(fs)

            Try
                index = 1
                Do While SurveyQ(index).AdminPage
                    If SurveyQ(index).QType = QType.MultipleChoiceChooseOne Or SurveyQ(index).QType = QType.MultipleChoiceChooseMultiple Or SurveyQ(index).QType = QType.TrueFalse Or SurveyQ(index).QType = QType.List Then
                        temp = BinaryReader.ReadString
                        SurveyQ(index).DefaultAnswer = BinaryReader.ReadString
                    ElseIf SurveyQ(index).QType = QType.FillIn Then
                        temp = BinaryReader.ReadString
                        ' A fill-in's default is set to "1", and the text from the file is stored
                        ' in answer slot 1.
                        SurveyQ(index).DefaultAnswer = "1"
                        SurveyQ(index).AnswerText(1) = BinaryReader.ReadString
                    End If
                    index = index + 1
                Loop
            Catch ex As System.IO.EndOfStreamException
                'The preload ends before the admin page does; the answers read so far stay
                MsgBox("Error Reading Preload File.")
            Finally
                BinaryReader.Close()
                fs.Close()
            End Try
        End If
        System.Windows.Forms.Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Clearing the flag first makes the check in Main skip closing the trace writer.
    ''' </summary>
    Private Sub mnuFileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click
        bolTraceLog = False
        Application.Exit()

    End Sub

    ''' <summary>
    ''' The button number is not used; every call just beeps.
    ''' </summary>
    Public Sub ButtonPressed(ByVal button As Integer)
        Beep()
    End Sub

    ''' <summary>
    ''' Lays out the splash, program and options panels from the screen's working area, and runs
    ''' again on every resize. With a menu, hCenter removes the menu height; for example, a 294-high
    ''' area and a 26-high menu give (294 - 26) \ 2 = 134.
    ''' </summary>
    Private Sub SetOrientation()
        vCenter = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width \ 2
        If IsNothing(Me.Menu) Then
            hCenter = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height \ 2
        Else
            hCenter = (System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height - System.Windows.Forms.SystemInformation.MenuHeight) \ 2
        End If

        pnlSplash.Height = hCenter * 2
        pnlSplash.Width = vCenter * 2
        pnlTitle.Left = vCenter - (pnlTitle.Width \ 2)
        lblVersion.Text = "Version: " & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString

        ' If centering pushes the title's bottom below the vertical center, the title is pinned to
        ' the top.
        If pnlTitle.Bottom > hCenter Then
            pnlTitle.Top = 0
        Else
            pnlTitle.Top = 16
        End If
        lblCompany.Text = "Bluefield Studio"
        lblCompany.Top = pnlSplash.Height - 50
        lblCopyright.Top = pnlSplash.Height - 26
        lblCopyright.Text = "Copyright © 2005 All Rights Reserved"
        pbxLogo.Left = pnlSplash.Width - (pbxLogo.Width + 2)
        pbxLogo.Top = pnlSplash.Height - (pbxLogo.Height + 2)

        pnlProg.Height = hCenter * 2
        pnlProg.Left = vCenter - (pnlProg.Width \ 2)

        ' The Start button sits one quarter of the panel height above its bottom; hCenter 134
        ' gives 268 - 67 = 201.
        btnStart.Top = pnlProg.Height - (hCenter \ 2)

        ' The options panel fills the working height minus the menu.
        pnlOptions.Height = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height - System.Windows.Forms.SystemInformation.MenuHeight
        pnlOptions.Left = vCenter - (pnlOptions.Width \ 2)
        btnSaveOptions.Top = pnlOptions.Height - (btnSaveOptions.Height + 12)

    End Sub

    ''' <summary>
    ''' Re-lays out the panels whenever the form changes size.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        SetOrientation()

    End Sub

    ''' <summary>
    ''' A directory is accepted only if it exists; otherwise the previous path stays. The ini is
    ''' rewritten only when it already exists, in the same six-line order the constructor reads.
    ''' </summary>
    Private Sub btnSaveOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveOptions.Click
        'Never Validated txtKeycodeVal, so always gets set
        strTargetcode = txtKeycodeVal.Text

        If System.IO.Directory.Exists(Me.txtResultsDir.Text) Then storagePath = txtResultsDir.Text

        If System.IO.Directory.Exists(Me.txtSoundsDir.Text) Then WavPath = Me.txtSoundsDir.Text

        strSkipped = txtSkippedVal.Text
        bolBtnBack = cbxBackEnabled.Checked
        bolSupQNum = cbxSuppressNum.Checked
        pnlOptions.Visible = False
        appPath = System.IO.Path.GetDirectoryName( _
                    System.Reflection.Assembly.GetExecutingAssembly().Location _
                    ) & "\SEDCA.ini"
        Dim fs As System.IO.FileStream
        Dim writer As System.IO.StreamWriter
        If System.IO.File.Exists(appPath) Then
            Try
                fs = New System.IO.FileStream(appPath, System.IO.FileMode.Open, System.IO.FileAccess.Write)
                writer = New System.IO.StreamWriter(fs)

                writer.WriteLine(strTargetcode)
                writer.WriteLine(storagePath)
                writer.WriteLine(WavPath)
                writer.WriteLine(strSkipped)
                writer.WriteLine(bolBtnBack.ToString)
                writer.WriteLine(bolSupQNum.ToString)
            Catch ex As Exception
                MsgBox(ex.Message & vbNewLine & "Error writing SEDCA.ini.  Options not saved.")
            Finally
                ' Closing the writer flushes its buffer and closes the underlying file stream.
                If Not IsNothing(writer) Then writer.Close()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Fills the editors from the current globals, so Save writes back unchanged values unless the
    ''' user edits them.
    ''' </summary>
    Private Sub mnuToolsOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsOptions.Click
        'Set display values to current values
        txtKeycodeVal.Text = strTargetcode
        txtResultsDir.Text = storagePath
        txtSoundsDir.Text = WavPath
        txtSkippedVal.Text = strSkipped
        cbxBackEnabled.Checked = bolBtnBack
        pnlOptions.Visible = True
        pnlOptions.BringToFront()

    End Sub

    ''' <summary>
    ''' Setting Cancel keeps focus in the box until an existing directory is entered.
    ''' </summary>
    Private Sub txtResultsDir_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtResultsDir.Validating
        If Not System.IO.Directory.Exists(txtResultsDir.Text) Then
            MsgBox(txtResultsDir.Text & " does not Exist.  Try Again")
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Same rule for the sounds directory: focus stays until the path exists.
    ''' </summary>
    Private Sub txtSoundsDir_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtSoundsDir.Validating
        If Not System.IO.Directory.Exists(txtSoundsDir.Text) Then
            MsgBox(txtSoundsDir.Text & " does not Exist.  Try Again")
            e.Cancel = True
        End If

    End Sub
End Class
