Option Strict On
Option Explicit On 


Partial Public Class keypad
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents btnEnter As System.Windows.Forms.Button
    Friend WithEvents Button0 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents txtKeycode As System.Windows.Forms.TextBox
    Friend WithEvents cbxGoto As System.Windows.Forms.ComboBox
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents btnGo As System.Windows.Forms.Button
    Friend WithEvents lblGoto As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnClear = New System.Windows.Forms.Button
        Me.btnEnter = New System.Windows.Forms.Button
        Me.Button0 = New System.Windows.Forms.Button
        Me.Button9 = New System.Windows.Forms.Button
        Me.Button8 = New System.Windows.Forms.Button
        Me.Button7 = New System.Windows.Forms.Button
        Me.Button6 = New System.Windows.Forms.Button
        Me.Button5 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.txtKeycode = New System.Windows.Forms.TextBox
        Me.cbxGoto = New System.Windows.Forms.ComboBox
        Me.btnExit = New System.Windows.Forms.Button
        Me.btnGo = New System.Windows.Forms.Button
        Me.lblGoto = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        '
        'btnClear
        '
        Me.btnClear.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.btnClear.Location = New System.Drawing.Point(9, 158)
        Me.btnClear.Size = New System.Drawing.Size(42, 24)
        Me.btnClear.Text = "clear"
        '
        'btnEnter
        '
        Me.btnEnter.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.btnEnter.Location = New System.Drawing.Point(72, 158)
        Me.btnEnter.Size = New System.Drawing.Size(42, 24)
        Me.btnEnter.Text = "enter"
        '
        'Button0
        '
        Me.Button0.Location = New System.Drawing.Point(49, 158)
        Me.Button0.Size = New System.Drawing.Size(24, 24)
        Me.Button0.Text = "0"
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(81, 126)
        Me.Button9.Size = New System.Drawing.Size(24, 24)
        Me.Button9.Text = "9"
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(49, 126)
        Me.Button8.Size = New System.Drawing.Size(24, 24)
        Me.Button8.Text = "8"
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(17, 126)
        Me.Button7.Size = New System.Drawing.Size(24, 24)
        Me.Button7.Text = "7"
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(81, 94)
        Me.Button6.Size = New System.Drawing.Size(24, 24)
        Me.Button6.Text = "6"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(49, 94)
        Me.Button5.Size = New System.Drawing.Size(24, 24)
        Me.Button5.Text = "5"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(17, 94)
        Me.Button4.Size = New System.Drawing.Size(24, 24)
        Me.Button4.Text = "4"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(81, 62)
        Me.Button3.Size = New System.Drawing.Size(24, 24)
        Me.Button3.Text = "3"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(49, 62)
        Me.Button2.Size = New System.Drawing.Size(24, 24)
        Me.Button2.Text = "2"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(17, 62)
        Me.Button1.Size = New System.Drawing.Size(24, 24)
        Me.Button1.Text = "1"
        '
        'txtKeycode
        '
        Me.txtKeycode.BackColor = System.Drawing.SystemColors.Window
        Me.txtKeycode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtKeycode.Location = New System.Drawing.Point(17, 30)
        Me.txtKeycode.ReadOnly = True
        Me.txtKeycode.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal
        Me.txtKeycode.Size = New System.Drawing.Size(88, 23)
        Me.txtKeycode.Text = ""
        '
        'cbxGoto
        '
        Me.cbxGoto.Location = New System.Drawing.Point(8, 56)
        Me.cbxGoto.Size = New System.Drawing.Size(106, 22)
        Me.cbxGoto.Visible = False
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(24, 158)
        Me.btnExit.Size = New System.Drawing.Size(72, 24)
        Me.btnExit.Text = "Exit"
        Me.btnExit.Visible = False
        '
        'btnGo
        '
        Me.btnGo.Location = New System.Drawing.Point(24, 94)
        Me.btnGo.Size = New System.Drawing.Size(72, 24)
        Me.btnGo.Text = "Go"
        Me.btnGo.Visible = False
        '
        'lblGoto
        '
        Me.lblGoto.Location = New System.Drawing.Point(8, 32)
        Me.lblGoto.Size = New System.Drawing.Size(112, 20)
        Me.lblGoto.Text = "Jump to Question:"
        Me.lblGoto.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.btnCancel.Location = New System.Drawing.Point(24, 126)
        Me.btnCancel.Size = New System.Drawing.Size(72, 24)
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.Visible = False
        '
        'keypad
        '
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.ClientSize = New System.Drawing.Size(124, 190)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.btnEnter)
        Me.Controls.Add(Me.Button0)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.txtKeycode)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.cbxGoto)
        Me.Controls.Add(Me.btnGo)
        Me.Controls.Add(Me.lblGoto)
        Me.Controls.Add(Me.btnCancel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False

    End Sub

End Class
