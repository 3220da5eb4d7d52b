Public Class SurveyTests

    ''' <summary>
    ''' Holds one question of each answerable kind plus a closing label. A fill-in's AnswerValue(0)
    ''' is its length limit, as AFillinLongerThanItsLimitIsRefused shows with 5.
    ''' </summary>
    Private Shared Function EveryKind() As SurveyBuilder
        Dim svy As New SurveyBuilder()
        svy.Add("FRUIT", QType.MultipleChoiceChooseOne, "Do you like fruit?", "Yes", "No")
        svy.Add("KINDS", QType.MultipleChoiceChooseMultiple, "Which do you eat?", "Apples", "Pears", "Plums")
        ' SKY is TrueFalse yet gets three answers. Choice finds its buttons inside the QTrueFalse
        ' control rather than directly on the panel.
        svy.Add("SKY", QType.TrueFalse, "The sky is blue.", "True", "False", "Not sure")
        svy.Add("COLOUR", QType.List, "Pick a colour", "Red", "Green", "Blue")
        svy.Add("NAME", QType.FillIn, "Your name?").AnswerValue(0) = "10"
        svy.Add("BYE", QType.Label, "Thank you.")
        Return svy
    End Function

    <Fact>
    Public Sub EveryKindOfAnswerIsKeptThroughBackAndReachesTheResults()
        Ui.Run(Sub()
                   Dim run As New Interview()
                   run.Begin(EveryKind())
                   For q As Integer = 1 To 4
                       ' The first four questions share page one, and every visible control on
                       ' them must end between x 1 and 240, so nothing runs past the right edge.
                       Assert.All(run.Panel(q).Controls.OfType(Of Control)().Where(Function(c) c.Visible), Sub(c) Assert.InRange(c.Right, 1, 240))
                   Next
                   run.Choose(1, "1")
                   run.Choose(2, "1", "3")
                   run.Choose(3, "2")
                   run.Control(Of QListBox)(4).SelectedIndex = 2
                   run.NextPage()
                   run.Fill(5, "Ann")
                   ' Back must rebuild page one from the stored answers, checked one by one below,
                   ' including Pears, which was left unchecked.
                   run.BackPage()
                   Assert.True(CType(run.Choice(1, "1"), RadioButton).Checked)
                   Assert.True(CType(run.Choice(2, "3"), CheckBox).Checked)
                   Assert.False(CType(run.Choice(2, "2"), CheckBox).Checked)
                   Assert.True(CType(run.Choice(3, "2"), RadioButton).Checked)
                   Assert.Equal(2, run.Control(Of QListBox)(4).SelectedIndex)
                   run.NextPage()
                   Assert.Equal("Ann", run.Control(Of QTextBox)(5).Text)
                   ' This Next ends the survey, so the results are written and "Results Saved" is
                   ' the last message shown.
                   run.NextPage()
                   Assert.Equal("Results Saved", Ui.Messages(Ui.Messages.Count - 1))
                   Assert.Equal("FRUIT,KINDS,SKY,COLOUR,NAME,", run.Results()(1))
                   ' Choose-multiple values are quoted and joined with |, with a trailing |. List
                   ' and fill-in values are quoted, while choose-one and true/false values are
                   ' bare. BYE exports nothing on either line.
                   Assert.Equal("1,'1|3|',2,'3','Ann',", run.Results()(2))
               End Sub)
    End Sub

    <Fact>
    Public Sub AFillinLongerThanItsLimitIsRefused()
        Ui.Run(Sub()
                   Dim run As New Interview()
                   Dim svy As New SurveyBuilder()
                   svy.Add("NAME", QType.FillIn, "Your name?").AnswerValue(0) = "5"
                   svy.Add("BYE", QType.Label, "Thank you.")
                   run.Begin(svy)
                   ' AnswerValue(0) of 5 becomes MaxLength. Setting Text from code is not cut by
                   ' MaxLength, so it is the check on leaving the box that refuses Annabelle.
                   Assert.Equal(5, run.Control(Of QTextBox)(1).MaxLength)
                   run.Fill(1, "Annabelle")
                   Assert.Equal("Your Answer is too long!", Ui.Messages.Single())
                   ' The refused text is not stored as the question's answer.
                   Assert.Equal("", SurveyQ(1).DefaultAnswer)
               End Sub)
    End Sub

    <Fact>
    Public Sub AnUnansweredPageAsksAndNoStaysOnIt()
        Ui.Run(Sub()
                   Dim run As New Interview()
                   Dim svy As New SurveyBuilder()
                   svy.Add("FRUIT", QType.MultipleChoiceChooseOne, "Do you like fruit?", "Yes", "No").PageBrk = True
                   svy.Add("BYE", QType.Label, "Thank you.")
                   run.Begin(svy)
                   ' Ui.Answers supplies the reply to the question asked when Next is pressed with
                   ' nothing chosen. No keeps the page, and Yes moves on.
                   Ui.Answers.Enqueue("No")
                   run.NextPage()
                   Assert.True(run.Shown(1))
                   Ui.Answers.Enqueue("Yes")
                   run.NextPage()
                   Assert.True(run.Shown(2))
                   run.NextPage()
                   Assert.Equal(",", run.Results()(2))
               End Sub)
    End Sub

    <Fact>
    Public Sub SkipLogicJumpsAndExportsTheSkippedValue()
        Ui.Run(Sub()
                   Dim run As New Interview()
                   Dim svy As New SurveyBuilder()
                   ' AnswerNext(1) = 3 sends answer No past PETNAME and DOG straight to BYE, which
                   ' Shown checks as question 4. So the target counts questions from 0.
                   svy.Add("PETS", QType.MultipleChoiceChooseOne, "Do you have pets?", "No", "Yes").AnswerNext(1) = 3
                   svy.Add("PETNAME", QType.FillIn, "Your pet's name?")
                   svy.Add("DOG", QType.MultipleChoiceChooseOne, "Is it a dog?", "Yes", "No")
                   svy.Add("BYE", QType.Label, "Thank you.")
                   run.Begin(svy)
                   ' PETNAME must not share page one with PETS, whose answer decides whether
                   ' PETNAME is asked at all.
                   Assert.False(run.Shown(2))
                   run.Choose(1, "1")
                   run.NextPage()
                   Assert.True(run.Shown(4))
                   run.NextPage()
                   ' Both jumped questions export -9, the skipped value from the fourth line of
                   ' the SEDCA.ini that Interview writes.
                   Assert.Equal("1,-9,-9,", run.Results()(2))
               End Sub)
    End Sub

    <Fact>
    Public Sub PagesLayTwoChoicesTwoGridsAndAFillinInPlace()
        Ui.Run(Sub()
                   Dim run As New Interview()
                   Dim svy As New SurveyBuilder()
                   svy.Add("FOOD", QType.MultipleChoiceChooseOne, "Food?", "Good", "Bad")
                   svy.Add("DRINK", QType.MultipleChoiceChooseOne, "Drink?", "Good", "Bad")
                   svy.Add("NAME", QType.FillIn, "Your name?")
                   svy.Add("END1", QType.Label, "Next, two grids.").PageBrk = True
                   svy.Add("RATE", QType.MatrixColumnHeader, "Rate these", "Good", "Fair", "Poor")
                   svy.Add("TEA", QType.MultipleChoiceChooseOne, "Tea", "Good", "Fair", "Poor").CheckBox = True
                   svy.Add("RANK", QType.MatrixColumnHeader, "Rank those", "High", "Low")
                   svy.Add("MILK", QType.MultipleChoiceChooseOne, "Milk", "High", "Low").CheckBox = True
                   svy.Add("BYE", QType.Label, "Thank you.")
                   run.Begin(svy)
                   Assert.True(run.Shown(2))
                   ' Panels on a page sit 6 pixels apart, and page one, which runs through END1,
                   ' fits without the scroll bar.
                   Assert.Equal(run.Panel(3).Bottom + 6, run.Panel(4).Top)
                   Assert.False(run.Survey.VScrollBar1.Visible)
                   run.Choose(1, "1")
                   run.Choose(2, "2")
                   run.Fill(3, "Ann")
                   run.NextPage()
                   Assert.Equal("Rate these", run.Panel(5).Qlabel.Text)
                   Assert.Equal("Rank those", run.Panel(7).Qlabel.Text)
                   ' The second grid's column labels are read left to right. The leftmost is
                   ' empty, then come RANK's answers, High and Low, not RATE's.
                   Dim columns = From c In run.Panel(7).Controls.OfType(Of QTextLabel)() Where c.Visible Order By c.Left Select c.Text
                   Assert.Equal(New String() {"", "High", "Low"}, columns)
                   run.Choose(6, "3")
                   run.Choose(8, "2")
                   run.NextPage()
                   run.NextPage()
                   ' The values are FOOD 1, DRINK 2, NAME 'Ann', TEA 3 and MILK 2. The labels and
                   ' grid headers export nothing.
                   Assert.Equal("1,2,'Ann',3,2,", run.Results()(2))
               End Sub)
    End Sub

    <Fact>
    Public Sub AConflictOnTheLastPageIsResolvedAndCorrected()
        Ui.Run(Sub()
                   Dim run As New Interview()
                   Dim svy As New SurveyBuilder()
                   svy.Add("AGE", QType.MultipleChoiceChooseOne, "Age group?", "Child", "Adult", "Senior").PageBrk = True
                   svy.Add("PETS", QType.MultipleChoiceChooseOne, "Do you have pets?", "Yes", "No")
                   Dim drive As Question = svy.Add("DRIVE", QType.MultipleChoiceChooseOne, "Do you drive?", "Yes", "No")
                   ' LogicQ 0 points at AGE, counted from 0 as AnswerNext targets are. Because
                   ' LogicQ is not negative, Write adds this rule to the survey file's logic
                   ' block.
                   drive.LogicQ = 0
                   drive.LogicCompare = "="
                   drive.LogicPrompt = "Children do not drive."
                   run.Begin(svy)
                   run.Choose(1, "1")
                   run.NextPage()
                   run.Choose(2, "2")
                   run.Choose(3, "1")
                   ' Yes answers the conflict prompt. The conflict screen then shows AGE again
                   ' beside DRIVE, and DRIVE's panel is disabled.
                   Ui.Answers.Enqueue("Yes")
                   run.NextPage()
                   Assert.Equal("Children do not drive." & vbNewLine & "Do you want to change your earlier answer?", Ui.Messages.Single())
                   Assert.True(CType(run.Choice(1, "1"), RadioButton).Checked)
                   Assert.True(CType(run.Choice(3, "1"), RadioButton).Checked)
                   Assert.False(run.Panel(3).Enabled)
                   run.Choose(1, "2")
                   ' OK saves the results with AGE corrected to 2. DRIVE is then written again
                   ' under a Corrected Answers heading, with its QID line and its value line.
                   run.Survey.btnOK.PerformClick()
                   Dim results() As String = run.Results()
                   Assert.Equal("2,2,1,", results(2))
                   Assert.Equal(New String() {"*** Corrected Answers ***", "DRIVE,", "1,"}, results.Skip(3))
               End Sub)
    End Sub

    <Fact>
    Public Sub QuestionsWithSoundAreReadAloudAndTheVolumeSet()
        Ui.Run(Sub()
                   Dim run As New Interview()
                   Dim svy As New SurveyBuilder()
                   svy.Add("FRUIT", QType.MultipleChoiceChooseOne, "Do you like fruit?", "Yes", "No").SoundName = "fruit.wav"
                   svy.Add("BYE", QType.Label, "Thank you.").PageBrk = True
                   svy.Add("END", QType.Label, "The end.")
                   File.WriteAllBytes(run.PathOf("fruit.wav"), New Byte(43) {})
                   run.Begin(svy)
                   ' A question with a sound shows its text in red.
                   Assert.Equal(Color.Red, run.Panel(1).Qlabel.ForeColor)
                   Interview.Tap(run.Survey.picVolume, "OnClick", EventArgs.Empty)
                   Assert.True(run.Survey.tbrVolume.Visible, "slider")
                   ' The 32768 set on the slider must reach Sound.GetVolume unchanged.
                   run.Survey.tbrVolume.Value = 32768
                   Assert.Equal(32768, Sound.GetVolume())
                   ' After Pause, one Next must still leave page one (FRUIT and BYE) and show END.
                   Interview.Tap(run.Survey.picPause, "OnClick", EventArgs.Empty)
                   run.Choose(1, "1")
                   run.NextPage()
                   Assert.True(run.Shown(3))
               End Sub)
    End Sub

    <Fact>
    Public Sub TheAdminJumpShowsTheLastQuestionsPage()
        Ui.Run(Sub()
                   Dim run As New Interview()
                   Dim svy As New SurveyBuilder()
                   svy.Add("ONE", QType.Label, "Page one.")
                   svy.Add("TWO", QType.Label, "Still page one.").PageBrk = True
                   svy.Add("THREE", QType.Label, "Page two.")
                   svy.Add("FOUR", QType.Label, "Still page two.").PageBrk = True
                   svy.Add("FIVE", QType.Label, "Page three.")
                   svy.Add("SIX", QType.Label, "The last question.")
                   run.Begin(svy)
                   ' Ui.JumpTo is the QID given to the jump prompt.
                   Ui.JumpTo = "SIX"
                   ' The gesture on pnlControl is mouse up and then mouse down, in that order,
                   ' raised through the protected handlers. It must open the jump and show the
                   ' page holding SIX.
                   Interview.Tap(run.Survey.pnlControl, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
                   Interview.Tap(run.Survey.pnlControl, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
                   Assert.True(run.Shown(6))
               End Sub)
    End Sub

    <Fact>
    Public Sub BackToThePageBeforeASectionShowsNoHeader()
        Ui.Run(Sub()
                   Dim run As New Interview()
                   Dim svy As New SurveyBuilder()
                   svy.Add("FRUIT", QType.MultipleChoiceChooseOne, "Do you like fruit?", "Yes", "No").PageBrk = True
                   svy.Add("PART2", QType.SectionHeader, "Drinks")
                   svy.Add("TEA", QType.MultipleChoiceChooseOne, "Do you like tea?", "Yes", "No")
                   run.Begin(svy)
                   run.Choose(1, "1")
                   run.NextPage()
                   ' Page two begins with a section header, which shows in pnlSectionHeader.
                   Assert.True(run.Survey.pnlSectionHeader.Visible)
                   run.BackPage()
                   Assert.False(run.Survey.pnlSectionHeader.Visible)
                   ' Back to page one hides the header panel, and question 1 returns to the top of
                   ' its host.
                   Assert.Equal(0, run.Panel(1).Top)
               End Sub)
    End Sub

    <Fact>
    Public Sub ResultsThatCannotBeSavedInMainMemoryAreReported()
        Ui.Run(Sub()
                   Dim run As New Interview()
                   ' The ini is rewritten so that its second line names a folder that was never
                   ' created. storagePath then falls back to \My Documents.
                   File.WriteAllLines(Interview.IniPath, New String() {"9999", run.PathOf("gone"), run.Folder, "-9", "False", "False"})
                   Dim svy As New SurveyBuilder()
                   svy.Add("FRUIT", QType.MultipleChoiceChooseOne, "Do you like fruit?", "Yes", "No")
                   run.Begin(svy)
                   Assert.Equal("\My Documents", storagePath)
                   run.Choose(1, "1")
                   run.NextPage()
                   ' Saving the results fails, and the last message ends with the failure text.
                   Assert.EndsWith("Results could not be saved.", Ui.Messages.Last())
               End Sub)
    End Sub

End Class
