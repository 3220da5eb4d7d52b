' Implements a numeric keycode dialog that also serves as an admin menu. Digit buttons build the
' real code in strKeycode while the textbox shows only asterisks, and Enter compares it with
' strTargetcode. A match sets EnterKey and either closes with OK, when CurrentQuestion is not
' positive, or swaps the keypad for a question picker filled from SurveyQ. The picker's Go, Cancel
' and Exit buttons close the form with Retry, Cancel or OK; Go and Cancel first restore the keypad
' layout and title for the next showing.
Option Strict On
Option Explicit On 


Partial Public Class keypad

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' btnGo and btnCancel set this same title again, because admin mode replaces it.
        Me.Text = "Enter Keycode"
        'Add any initialization after the InitializeComponent() call

    End Sub


    ''' <summary>
    ''' Draws a filled strip 22 pixels high across the top, a frame inset by one pixel, and the
    ''' title text at (6,6), using system colours so the drawing follows the current theme.
    ''' </summary>
    Private Sub keypad_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim g As System.Drawing.Graphics
        g = e.Graphics

        Dim myPen As New Pen(SystemColors.WindowFrame)
        ' The font is borrowed from Button0, so unlike the pen and brushes it is not disposed at
        ' the end of this method.
        Dim myFont As Font = Button0.Font
        Dim myBlackBrush As New SolidBrush(SystemColors.ActiveCaptionText)

        Dim myBrush As New SolidBrush(SystemColors.ActiveCaption)
        g.FillRectangle(myBrush, 2, 2, (Me.Width - 2), 22)

        g.DrawRectangle(myPen, 1, 1, Me.Width - 2, Me.Height - 2)
        g.DrawString("Enter Keycode", myFont, myBlackBrush, 6, 6)
        myPen.Dispose() : myBlackBrush.Dispose() : myBrush.Dispose()

    End Sub

    ''' <summary>
    ''' Clears the masked display and the real code together so they stay the same length.
    ''' </summary>
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        txtKeycode.Text = ""
        strKeycode = ""
    End Sub

    Private Sub btnEnter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnter.Click
        If strKeycode = strTargetcode Then
            EnterKey = True
            ' A positive CurrentQuestion chooses admin mode; otherwise a correct code simply
            ' closes the dialog with OK.
            If CurrentQuestion > 0 Then
                Me.Text = "Admin. Options"
                btnClear.Visible = False
                btnEnter.Visible = False
                Button0.Visible = False
                Button1.Visible = False
                Button2.Visible = False
                Button3.Visible = False
                Button4.Visible = False
                Button5.Visible = False
                Button6.Visible = False
                Button7.Visible = False
                Button8.Visible = False
                Button9.Visible = False
                lblGoto.Visible = True
                txtKeycode.Visible = False
                btnExit.Visible = True
                btnCancel.Visible = True
                btnGo.Visible = True
                cbxGoto.Visible = True
                Dim y As Integer
                ' Items are added starting from SurveyQ(1), so combo index i holds the QID of
                ' SurveyQ(i + 1).
                For y = 1 To intQuestions
                    cbxGoto.Items.Add(SurveyQ(y).QID)
                Next
                ' Preselects the previous question. For example, CurrentQuestion 5 gives index 3,
                ' which is SurveyQ(4). With CurrentQuestion 1 the index is -1, which leaves the
                ' combo with no selection.
                cbxGoto.SelectedIndex = CurrentQuestion - 2
            Else
                Me.DialogResult = _
                System.Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        Else
            ' A wrong code clears both values, so the user retypes from the start.
            txtKeycode.Text = ""
            strKeycode = ""
        End If
    End Sub

    ''' <summary>
    ''' Each digit button follows this pattern: append a star to the display and the digit to
    ''' strKeycode. Button2 through Button0 differ only in the digit.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        txtKeycode.Text = txtKeycode.Text + "*"
        strKeycode = strKeycode + "1"
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        txtKeycode.Text = txtKeycode.Text + "*"
        strKeycode = strKeycode + "2"
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        txtKeycode.Text = txtKeycode.Text + "*"
        strKeycode = strKeycode + "3"
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        txtKeycode.Text = txtKeycode.Text + "*"
        strKeycode = strKeycode + "4"
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        txtKeycode.Text = txtKeycode.Text + "*"
        strKeycode = strKeycode + "5"
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        txtKeycode.Text = txtKeycode.Text + "*"
        strKeycode = strKeycode + "6"
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        txtKeycode.Text = txtKeycode.Text + "*"
        strKeycode = strKeycode + "7"
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        txtKeycode.Text = txtKeycode.Text + "*"
        strKeycode = strKeycode + "8"
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        txtKeycode.Text = txtKeycode.Text + "*"
        strKeycode = strKeycode + "9"
    End Sub

    Private Sub Button0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button0.Click
        txtKeycode.Text = txtKeycode.Text + "*"
        strKeycode = strKeycode + "0"
    End Sub

    Private Sub btnGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGo.Click
        btnClear.Visible = True
        btnEnter.Visible = True
        Button0.Visible = True
        Button1.Visible = True
        Button2.Visible = True
        Button3.Visible = True
        Button4.Visible = True
        Button5.Visible = True
        Button6.Visible = True
        Button7.Visible = True
        Button8.Visible = True
        Button9.Visible = True
        txtKeycode.Visible = True
        lblGoto.Visible = False
        btnCancel.Visible = False
        btnExit.Visible = False
        btnGo.Visible = False
        cbxGoto.Visible = False
        ' Reverses the mapping from the admin-mode setup, so index 3 becomes CurrentQuestion 4.
        ' With no selection, -1 + 1 gives 0. Retry tells the caller to jump to that question.
        CurrentQuestion = cbxGoto.SelectedIndex + 1
        Me.DialogResult = System.Windows.Forms.DialogResult.Retry
        Me.Text = "Enter Keycode"
        Me.Close()

    End Sub


    ''' <summary>
    ''' Restores the keypad layout exactly as btnGo does but leaves CurrentQuestion unchanged and
    ''' returns Cancel.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        btnClear.Visible = True
        btnEnter.Visible = True
        Button0.Visible = True
        Button1.Visible = True
        Button2.Visible = True
        Button3.Visible = True
        Button4.Visible = True
        Button5.Visible = True
        Button6.Visible = True
        Button7.Visible = True
        Button8.Visible = True
        Button9.Visible = True
        txtKeycode.Visible = True
        lblGoto.Visible = False
        btnCancel.Visible = False
        btnExit.Visible = False
        btnGo.Visible = False
        cbxGoto.Visible = False
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Text = "Enter Keycode"
        Me.Close()

    End Sub

    ''' <summary>
    ''' Closes with OK without restoring the keypad controls or the title, unlike btnGo and
    ''' btnCancel.
    ''' </summary>
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.DialogResult = _
        System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
