''' <summary>
''' Runs a test on a thread of its own, as the program's Sub Main would, and answers the
''' program's modal dialogs as a person would: the keypad with the next of Codes (else Keycode),
''' its admin page with JumpTo (Cancel when Nothing), each message box with the next of Answers
''' (else OK) and the file dialog with the next of Files. Message texts are kept in Messages.
''' </summary>
Public Class Ui
    ''' <summary>
    ''' Code typed into the keypad whenever Codes is empty.
    ''' </summary>
    Public Shared Keycode As String = "9999"
    Public Shared Codes As New Queue(Of String)
    Public Shared JumpTo As String
    Public Shared Answers As New Queue(Of String)
    Public Shared Files As New Queue(Of String)
    Public Shared Messages As New List(Of String)
    ''' <summary>
    ''' The file dialog is checked before any other form on each tick, so it must be set only while
    ''' the test expects that dialog.
    ''' </summary>
    Public Shared FileDialog As FileDialog
    ''' <summary>
    ''' Clicking a button can open another modal dialog whose message loop fires Tick again, so this
    ''' flag makes those nested ticks return until the outer answer finishes.
    ''' </summary>
    Private Shared busy As Boolean

    Public Shared Sub Run(ByVal body As Action)
        Dim failure As Exception = Nothing
        ' The timer is created on this thread, so its Tick runs here, only while a message loop is
        ' pumping, such as under a modal dialog.
        Dim thread As New Threading.Thread(
            Sub()
                Dim timer As New Timer()
                timer.Interval = 50
                AddHandler timer.Tick, AddressOf Answer
                timer.Start()
                Try
                    body()
                Catch ex As Exception
                    ' The exception is kept and rethrown on the caller's thread with its original
                    ' stack trace.
                    failure = ex
                Finally
                    timer.Stop()
                    ' A copy is iterated because disposing a form removes it from OpenForms.
                    For Each f As Form In New ArrayList(Application.OpenForms)
                        f.Dispose()
                    Next
                End Try
            End Sub)
        ' STA is required for Windows Forms dialogs and the file dialog.
        thread.SetApartmentState(Threading.ApartmentState.STA)
        thread.Start()
        If Not thread.Join(120000) Then Throw New TimeoutException("the program waits: " & String.Join(" | ", Messages))
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    ''' <summary>
    ''' Each type in the chain is searched because non-public fields of a base class are not
    ''' returned for the derived type.
    ''' </summary>
    Private Shared Function Field(ByVal target As Object, ByVal name As String) As Object
        Dim t As Type = target.GetType()
        Do
            Dim f As Reflection.FieldInfo = t.GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            If f IsNot Nothing Then Return f.GetValue(target)
            t = t.BaseType
        Loop
    End Function

    Private Shared Sub Answer(ByVal sender As Object, ByVal e As EventArgs)
        If busy Then Return
        busy = True
        Try
            If FileDialog IsNot Nothing AndAlso CType(Field(FileDialog, "form"), Form).Visible Then
                CType(Field(FileDialog, "fileNameComboBox"), ComboBox).Text = Files.Dequeue()
                CType(Field(FileDialog, "openSaveButton"), Button).PerformClick()
                Return
            End If
            ' At most one visible form is answered per tick, the first that matches.
            For Each f As Form In New ArrayList(Application.OpenForms)
                If Not f.Visible Then Continue For
                If TypeOf f Is keypad Then
                    AnswerKeypad(CType(f, keypad))
                    Return
                End If
                If f.GetType().Name = "MessageBoxForm" Then
                    Messages.Add(CStr(Field(f, "msgbox_text")))
                    Dim choice As String = If(Answers.Count > 0, Answers.Dequeue(), "OK")
                    For Each b As Button In CType(Field(f, "buttons"), Button())
                        ' Access-key ampersands are dropped, so "&Yes" matches the answer "Yes".
                        If b IsNot Nothing AndAlso b.Text.Replace("&", "") = choice Then
                            b.PerformClick()
                            Return
                        End If
                    Next
                    Throw New InvalidOperationException("no " & choice & " button for: " & Messages(Messages.Count - 1))
                End If
            Next
        Finally
            busy = False
        End Try
    End Sub

    Private Shared Sub AnswerKeypad(ByVal pad As keypad)
        ' The Goto box is visible only on the admin page.
        If pad.cbxGoto.Visible Then
            If JumpTo Is Nothing Then
                pad.btnCancel.PerformClick()
            Else
                ' A JumpTo that is not in the list gives index -1, which leaves nothing selected.
                pad.cbxGoto.SelectedIndex = pad.cbxGoto.Items.IndexOf(JumpTo)
                pad.btnGo.PerformClick()
            End If
            Return
        End If
        Dim code As String = If(Codes.Count > 0, Codes.Dequeue(), Keycode)
        For Each digit As Char In code
            ' Each character clicks the property named Button plus that character, so "9999"
            ' clicks Button9 four times.
            CType(GetType(keypad).GetProperty("Button" & digit, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(pad), Button).PerformClick()
        Next
        pad.btnEnter.PerformClick()
    End Sub

End Class
