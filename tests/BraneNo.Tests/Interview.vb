''' <summary>
''' One run of the program as an interviewer starts it: SEDCA.ini beside BraneNo.exe names a
''' fresh folder for results and sounds, the shared state is as a new process has it, and the
''' helpers answer pages as the respondent would, through the controls on the screen.
''' </summary>
Public Class Interview
    Public ReadOnly Folder As String
    Public Main As frmMain

    Public Shared ReadOnly Property IniPath() As String
        Get
            Return Path.Combine(Path.GetDirectoryName(GetType(frmMain).Assembly.Location), "SEDCA.ini")
        End Get
    End Property

    Public Sub New()
        Folder = Path.Combine(Path.GetTempPath(), "braneno-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        File.WriteAllLines(IniPath, New String() {"9999", Folder, Folder, "-9", "False", "False"})
        bolAdminPage = True
        bolFileOpen = False : bolTraceLog = False : bolDeactivateBack = False : bolSupQNum = False
        SurveyFile = Nothing : AdminPreloadFile = Nothing : CurrentQuestion = 0
        ConflictQ = Nothing : intConflictQ = 0 : bolLoop = False
        strKeycode = "" : EnterKey = False : prtQID = False
        SectionHeader = 0 : HighQ = 0 : CurrentSound = 0
        intLastMatrixHeader = 0 : intMatrixStack = Nothing
        Ui.Codes.Clear() : Ui.Answers.Clear() : Ui.Files.Clear() : Ui.Messages.Clear()
        Ui.JumpTo = Nothing : Ui.FileDialog = Nothing
    End Sub

    Public ReadOnly Property Survey() As frmSurveyClass
        Get
            Return Main.frmSurvey
        End Get
    End Property

    Public Function PathOf(ByVal name As String) As String
        Return Path.Combine(Folder, name)
    End Function

    Public Sub Start()
        Main = New frmMain()
        Ui.FileDialog = Main.OpenFileDialog1
    End Sub

    Public Sub Open(ByVal svy As SurveyBuilder)
        svy.Write(PathOf("test.svy"))
        Ui.Files.Enqueue(PathOf("test.svy"))
        Main.mnuFileOpenSurvey.PerformClick()
    End Sub

    ''' <summary>Unlocks, opens the survey and starts it.</summary>
    Public Sub Begin(ByVal svy As SurveyBuilder)
        Start()
        Open(svy)
        Main.btnStart.PerformClick()
    End Sub

    ''' <summary>The shown panel of question q, on the page or on the conflict screen.</summary>
    Public Function Panel(ByVal q As Integer) As QPanel
        For Each host As Control In New Control() {Survey.pnlQuestions, Survey.pnlOldQ}
            For Each c As Control In host.Controls
                If TypeOf c Is QPanel AndAlso c.Visible AndAlso CType(c, QPanel).Qnum = q Then Return CType(c, QPanel)
            Next
        Next
        Throw New Xunit.Sdk.XunitException("question " & q & " is not on the screen")
    End Function

    Public Function Shown(ByVal q As Integer) As Boolean
        Try
            Return Panel(q) IsNot Nothing
        Catch ex As Xunit.Sdk.XunitException
            Return False
        End Try
    End Function

    ''' <summary>The radio button or check box of question q whose value is v, true/false ones included.</summary>
    Public Function Choice(ByVal q As Integer, ByVal v As String) As ButtonBase
        For Each c As Control In Panel(q).Controls
            If TypeOf c Is QTrueFalse Then
                For Each b As QRadioButton In c.Controls
                    If b.Visible AndAlso b.Value = v Then Return b
                Next
            ElseIf TypeOf c Is QRadioButton AndAlso c.Visible AndAlso Trim(CType(c, QRadioButton).Value) = v Then
                Return CType(c, ButtonBase)
            ElseIf TypeOf c Is QCheckBox AndAlso c.Visible AndAlso Trim(CType(c, QCheckBox).Value) = v Then
                Return CType(c, ButtonBase)
            End If
        Next
        Throw New Xunit.Sdk.XunitException("question " & q & " has no choice " & v)
    End Function

    Public Sub Choose(ByVal q As Integer, ByVal ParamArray values() As String)
        For Each v As String In values
            Dim b As ButtonBase = Choice(q, v)
            If TypeOf b Is RadioButton Then
                CType(b, RadioButton).PerformClick()
            Else
                CType(b, CheckBox).Checked = Not CType(b, CheckBox).Checked
            End If
        Next
    End Sub

    Public Function Control(Of T As Control)(ByVal q As Integer) As T
        For Each c As Control In Panel(q).Controls
            If TypeOf c Is T AndAlso c.Visible Then Return CType(c, T)
        Next
        Throw New Xunit.Sdk.XunitException("question " & q & " has no " & GetType(T).Name)
    End Function

    ''' <summary>Types into the fill-in, then taps Next's way out of it, which validates it.</summary>
    Public Sub Fill(ByVal q As Integer, ByVal text As String)
        Dim box As QTextBox = Control(Of QTextBox)(q)
        box.Focus()
        box.Text = text
        Survey.btnNext.Focus()
    End Sub

    Public Sub NextPage()
        Survey.btnNext.PerformClick()
    End Sub

    Public Sub BackPage()
        Survey.btnBack.PerformClick()
    End Sub

    ''' <summary>Raises a control's own event, such as OnClick, as a tap on it would.</summary>
    Public Shared Sub Tap(ByVal target As Control, ByVal onEvent As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(onEvent, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(target, New Object() {e})
    End Sub

    Public Function Results() As String()
        Return File.ReadAllLines(PathOf("results.txt"))
    End Function
End Class
