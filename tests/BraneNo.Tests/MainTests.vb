''' <summary>
''' Drives frmMain through whole interviewer sessions. Each test runs on a fresh Interview with its
''' own results folder and SEDCA.ini. The tests cover start-up with the keycode, exit, opening
''' survey, preload and incomplete files, editing options, the trace log and a resumed grid page.
''' Dialogs and file pickers take their replies from the Ui queues, which Interview empties. So each
''' test enqueues a file or code before the click that reads it, then checks Ui.Messages for what
''' the program reported. The last tests lock or cut short a file and check that the failure is
''' reported and the program carries on.
''' </summary>
Public Class MainTests

    ''' <summary>A fill-in and a choose-one on the admin page, then the respondent's page.</summary>
    Private Shared Function AdminPage() As SurveyBuilder
        Dim svy As New SurveyBuilder()
        svy.Add("ID", QType.FillIn, "Interviewer ID").AdminPage = True
        svy.Add("SITE", QType.MultipleChoiceChooseOne, "Site", "North", "South").AdminPage = True
        svy.Add("FRUIT", QType.MultipleChoiceChooseOne, "Do you like fruit?", "Yes", "No")
        Return svy
    End Function

    <Fact>
    Public Sub KeycodeUnlocksTheMainWindowWithItsLogo()
        Ui.Run(Sub()
                   Dim run As New Interview()
                   ' strKeycode is expected to hold 9999, the first line Interview wrote to
                   ' SEDCA.ini, and not the queued 1234.
                   Ui.Codes.Enqueue("1234")
                   run.Start()
                   Assert.True(run.Main.Visible)
                   Assert.Equal("9999", strKeycode)
                   Assert.Equal(New Size(78, 78), run.Main.pbxLogo.Image.Size)
               End Sub)
    End Sub

    <Fact>
    Public Sub FileExitRightAfterTheKeycodeEndsTheProgram()
        Ui.Run(Sub()
                   Dim run As New Interview()
                   run.Start()
                   run.Main.mnuFileExit.PerformClick()
                   ' No message is expected, so exiting before any survey is open must neither
                   ' prompt nor report anything.
                   Assert.Empty(Ui.Messages)
                   Assert.DoesNotContain(run.Main, Application.OpenForms.Cast(Of Form)())
               End Sub)
    End Sub

    <Fact>
    Public Sub OpeningASurveyLoadsItAndOffersIncompleteOnlyWithATempFile()
        Ui.Run(Sub()
                   Dim run As New Interview()
                   Dim svy As New SurveyBuilder()
                   svy.Add("FRUIT", QType.MultipleChoiceChooseOne, "Do you like fruit?", "Yes", "No")
                   svy.Add("NAME", QType.FillIn, "Your name?")
                   run.Start()
                   run.Open(svy)
                   ' lblSurvey shows the path in capitals, so the check matches TEST.SVY even
                   ' though the file is test.svy.
                   Assert.EndsWith("TEST.SVY", run.Main.lblSurvey.Text)
                   Assert.True(run.Main.btnStart.Enabled)
                   Assert.False(run.Main.mnuFileOpenIncomplete.Enabled)
                   ' The loaded survey is read back through the shared SurveyQ array, indexed from
                   ' 1. For the last question, its first answer's next is expected to be -1 after
                   ' loading.
                   Assert.Equal(2, intQuestions)
                   Assert.Equal("Your name?", SurveyQ(2).Text)
                   Assert.Equal(-1, SurveyQ(2).AnswerNext(1))
                   ' An empty temp.tsv in the results folder is enough to enable Open Incomplete.
                   ' The survey is opened again so that the menu state is set afresh.
                   File.WriteAllText(run.PathOf("temp.tsv"), "")
                   run.Open(svy)
                   Assert.True(run.Main.mnuFileOpenIncomplete.Enabled)
               End Sub)
    End Sub

    <Fact>
    Public Sub OptionsShowTheIniAndSaveTheEditedValuesBackToIt()
        Ui.Run(Sub()
                   Dim run As New Interview()
                   run.Start()
                   run.Main.mnuToolsOptions.PerformClick()
                   Assert.Equal("9999", run.Main.txtKeycodeVal.Text)
                   Assert.Equal(run.Folder, run.Main.txtResultsDir.Text)
                   Assert.Equal("-9", run.Main.txtSkippedVal.Text)
                   run.Main.txtKeycodeVal.Text = "1357"
                   run.Main.txtSkippedVal.Text = "-7"
                   run.Main.cbxSuppressNum.Checked = True
                   run.Main.btnSaveOptions.PerformClick()
                   ' Only the first six lines are compared: the keycode, the folder twice, the
                   ' skipped value and two flags. The last flag is now True because cbxSuppressNum
                   ' was checked.
                   Assert.Equal(New String() {"1357", run.Folder, run.Folder, "-7", "False", "True"}, File.ReadAllLines(Interview.IniPath).Take(6))
                   ' The saved skipped value takes effect at once in the shared strSkipped,
                   ' without a restart.
                   Assert.Equal("-7", strSkipped)
               End Sub)
    End Sub

    <Fact>
    Public Sub PreloadAnswersTheAdminPage()
        Ui.Run(Sub()
                   Dim run As New Interview()
                   Dim svy As SurveyBuilder = AdminPage()
                   run.Start()
                   run.Open(svy)
                   ' Preload values follow admin-page order. ID42 fills the ID fill-in, and 2 goes
                   ' to SITE, which checks its second answer, South.
                   SurveyBuilder.WritePreload(run.PathOf("test.adm"), svy, "ID42", "2")
                   Ui.Files.Enqueue(run.PathOf("test.adm"))
                   run.Main.mnuFileOpenPreload.PerformClick()
                   Assert.EndsWith("TEST.ADM", run.Main.lblPreload.Text)
                   run.Main.btnStart.PerformClick()
                   Assert.Equal("ID42", run.Control(Of QTextBox)(1).Text)
                   Assert.True(CType(run.Choice(2, "2"), RadioButton).Checked)
                   Assert.False(run.Shown(3))
               End Sub)
    End Sub

    <Fact>
    Public Sub LeavingAFillinKeepsAnAdminPageInPlace()
        Ui.Run(Sub()
                   Dim run As New Interview()
                   run.Begin(AdminPage())
                   ' The query is lazy and is enumerated once before Fill and again after. Both
                   ' lists therefore read the live Left of the same visible controls of questions
                   ' 1 and 2.
                   Dim labels = From q In {1, 2} From c In run.Panel(q).Controls.OfType(Of Control)() Where c.Visible Select c
                   Dim lefts = labels.Select(Function(c) c.Left).ToList()
                   run.Fill(1, "ID42")
                   Assert.Equal(lefts, labels.Select(Function(c) c.Left))
                   ' Leaving the fill-in must also not bring up the vertical scroll bar.
                   Assert.False(run.Survey.VScrollBar1.Visible)
               End Sub)
    End Sub

    <Fact>
    Public Sub TraceLogHoldsTheSessionAndEachPagesAnswer()
        Ui.Run(Sub()
                   Dim run As New Interview()
                   Dim svy As New SurveyBuilder()
                   svy.Add("FRUIT", QType.MultipleChoiceChooseOne, "Do you like fruit?", "Yes", "No").PageBrk = True
                   svy.Add("BYE", QType.Label, "Thank you.")
                   run.Start()
                   ' Tap raises the protected OnClick by reflection, so the box's click handler
                   ' runs as on a real tap. The trace file is named before any survey is opened.
                   Interview.Tap(run.Main.cbxTraceLog, "OnClick", EventArgs.Empty)
                   Assert.Equal("TraceLog: SEDCATrace.txt", run.Main.lblTraceLog.Text)
                   run.Open(svy)
                   run.Main.btnStart.PerformClick()
                   run.Choose(1, "2")
                   run.NextPage()
                   Dim log() As String = File.ReadAllLines(run.PathOf("SEDCATrace.txt"))
                   Assert.StartsWith("****New Session ", log(0))
                   Assert.StartsWith("FRUIT,2,", log(1))
               End Sub)
    End Sub

    <Fact>
    Public Sub IncompleteResumesAtAPageWithAGrid()
        Ui.Run(Sub()
                   Dim run As New Interview()
                   Dim svy As New SurveyBuilder()
                   svy.Add("FRUIT", QType.MultipleChoiceChooseOne, "Do you like fruit?", "Yes", "No").PageBrk = True
                   ' WriteResume stores DefaultAnswer as question 1's saved answer. So FRUIT
                   ' reaches the results as 2 without its page ever being shown.
                   svy.Questions(0).DefaultAnswer = "2"
                   svy.Add("PART2", QType.SectionHeader, "Drinks")
                   svy.Add("RATE", QType.MatrixColumnHeader, "Rate these", "Good", "Poor")
                   svy.Add("TEA", QType.MultipleChoiceChooseOne, "Tea", "Good", "Poor").CheckBox = True
                   svy.Add("COFFEE", QType.MultipleChoiceChooseOne, "Coffee", "Good", "Poor").CheckBox = True
                   run.Start()
                   ' The resume file says to continue at question 2 on page 2. Only question 1 is
                   ' flagged as answered, and the resumed page holds the section header and the
                   ' RATE grid.
                   svy.WriteResume(run.PathOf("temp.tsv"), run.PathOf("test.svy"), 2, 2)
                   run.Open(svy)
                   run.Main.mnuFileOpenIncomplete.PerformClick()
                   Assert.Equal("Rate these", run.Panel(3).Qlabel.Text)
                   run.Choose(4, "1")
                   run.Choose(5, "2")
                   run.NextPage()
                   Assert.Equal("2,1,2,", run.Results()(2))
               End Sub)
    End Sub

    <Fact>
    Public Sub ALockedIniStartsWithTheDefaultsAndSavingToItIsReported()
        Ui.Run(Sub()
                   Dim run As New Interview()
                   ' FileShare.None denies the program any access to the ini while the lock is
                   ' held. Startup then falls back to the default storage path, and saving options
                   ' fails.
                   Using lock As New FileStream(Interview.IniPath, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                       run.Start()
                       Assert.True(run.Main.Visible)
                       Assert.Equal("\My Documents", storagePath)
                       run.Main.mnuToolsOptions.PerformClick()
                       run.Main.btnSaveOptions.PerformClick()
                   End Using
                   ' Single also proves that the locked start and the failed save produced exactly
                   ' one message between them.
                   Assert.EndsWith("Error writing SEDCA.ini.  Options not saved.", Ui.Messages.Single())
               End Sub)
    End Sub

    <Fact>
    Public Sub AShortPreloadIsReportedAndItsFileLetGo()
        Ui.Run(Sub()
                   Dim run As New Interview()
                   run.Start()
                   run.Open(AdminPage())
                   ' BinaryWriter writes length-prefixed strings, the same way WritePreload does.
                   ' Only the ID pair is written, so the file ends before SITE's pair.
                   Using w As New BinaryWriter(File.Create(run.PathOf("test.adm")))
                       w.Write("ID")
                       w.Write("ID42")
                   End Using
                   Ui.Files.Enqueue(run.PathOf("test.adm"))
                   run.Main.mnuFileOpenPreload.PerformClick()
                   Assert.Equal("Error Reading Preload File.", Ui.Messages.Single())
                   ' Opening with FileShare.None succeeds only if the program closed the file
                   ' after its failed read; otherwise this line throws and the test fails.
                   File.Open(run.PathOf("test.adm"), FileMode.Open, FileAccess.ReadWrite, FileShare.None).Close()
                   run.Main.btnStart.PerformClick()
                   ' The pair read before the failure is kept, so ID still shows ID42.
                   Assert.Equal("ID42", run.Control(Of QTextBox)(1).Text)
               End Sub)
    End Sub

End Class
