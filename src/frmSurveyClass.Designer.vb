Partial Class frmSurveyClass
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents pnlControl As System.Windows.Forms.Panel
    Friend WithEvents picPause As System.Windows.Forms.PictureBox
    Friend WithEvents picPlay As System.Windows.Forms.PictureBox
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents InputPanel1 As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents pnlSectionHeader As System.Windows.Forms.Panel
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Public WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents VScrollBar1 As System.Windows.Forms.VScrollBar
    Friend WithEvents lblPage As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents pnlOldQ As System.Windows.Forms.Panel
    Friend WithEvents lblSectionHeader As System.Windows.Forms.Label
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents pnlBlank As System.Windows.Forms.Panel
    Friend WithEvents lblConflict As System.Windows.Forms.Label
    Friend WithEvents lblConflictCurrent As System.Windows.Forms.Label
    Friend WithEvents pnlQuestions As System.Windows.Forms.Panel
    Friend WithEvents tbrVolume As System.Windows.Forms.TrackBar
    Friend WithEvents picVolume As System.Windows.Forms.PictureBox
    Friend WithEvents btnVolume As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.pnlSectionHeader = New System.Windows.Forms.Panel()
        Me.lblSectionHeader = New System.Windows.Forms.Label()
        Me.pnlControl = New System.Windows.Forms.Panel()
        Me.picVolume = New System.Windows.Forms.PictureBox()
        Me.btnBack = New System.Windows.Forms.Button()
        Me.picPause = New System.Windows.Forms.PictureBox()
        Me.picPlay = New System.Windows.Forms.PictureBox()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.lblPage = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.tbrVolume = New System.Windows.Forms.TrackBar()
        Me.btnVolume = New System.Windows.Forms.Button()
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel()
        Me.Timer1 = New System.Windows.Forms.Timer()
        Me.VScrollBar1 = New System.Windows.Forms.VScrollBar()
        Me.pnlOldQ = New System.Windows.Forms.Panel()
        Me.lblConflictCurrent = New System.Windows.Forms.Label()
        Me.lblConflict = New System.Windows.Forms.Label()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu()
        Me.pnlBlank = New System.Windows.Forms.Panel()
        Me.pnlQuestions = New System.Windows.Forms.Panel()
        Me.pnlSectionHeader.BackColor = System.Drawing.SystemColors.Window
        Me.pnlSectionHeader.Controls.Add(Me.lblSectionHeader)
        Me.pnlSectionHeader.Size = New System.Drawing.Size(240, 0)
        Me.pnlSectionHeader.Visible = False
        Me.lblSectionHeader.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblSectionHeader.Size = New System.Drawing.Size(240, 16)
        Me.pnlControl.BackColor = System.Drawing.SystemColors.Control
        Me.pnlControl.Controls.Add(Me.picVolume)
        Me.pnlControl.Controls.Add(Me.btnBack)
        Me.pnlControl.Controls.Add(Me.picPause)
        Me.pnlControl.Controls.Add(Me.picPlay)
        Me.pnlControl.Controls.Add(Me.btnNext)
        Me.pnlControl.Controls.Add(Me.lblPage)
        Me.pnlControl.Controls.Add(Me.btnOK)
        Me.pnlControl.Controls.Add(Me.tbrVolume)
        Me.pnlControl.Controls.Add(Me.btnVolume)
        Me.pnlControl.Location = New System.Drawing.Point(0, 264)
        Me.pnlControl.Size = New System.Drawing.Size(240, 25)
        Me.picVolume.Location = New System.Drawing.Point(96, 1)
        Me.picVolume.Size = New System.Drawing.Size(24, 24)
        Me.picVolume.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.btnBack.Enabled = False
        Me.btnBack.Location = New System.Drawing.Point(128, 1)
        Me.btnBack.Size = New System.Drawing.Size(48, 24)
        Me.btnBack.Text = "Back"
        Me.picPause.Location = New System.Drawing.Point(64, 1)
        Me.picPause.Size = New System.Drawing.Size(24, 24)
        Me.picPlay.Location = New System.Drawing.Point(32, 1)
        Me.picPlay.Size = New System.Drawing.Size(24, 24)
        Me.btnNext.Location = New System.Drawing.Point(180, 1)
        Me.btnNext.Size = New System.Drawing.Size(48, 24)
        Me.btnNext.Text = "Next"
        Me.lblPage.Location = New System.Drawing.Point(1, 5)
        Me.lblPage.Size = New System.Drawing.Size(24, 20)
        Me.lblPage.Text = "1"
        Me.lblPage.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnOK.Location = New System.Drawing.Point(180, 0)
        Me.btnOK.Size = New System.Drawing.Size(48, 24)
        Me.btnOK.Text = "OK"
        Me.btnOK.Visible = False
        Me.tbrVolume.LargeChange = 6553
        Me.tbrVolume.Location = New System.Drawing.Point(32, 1)
        Me.tbrVolume.Maximum = 65535
        Me.tbrVolume.Size = New System.Drawing.Size(144, 45)
        Me.tbrVolume.SmallChange = 655
        Me.tbrVolume.TickFrequency = 6554
        Me.tbrVolume.Visible = False
        Me.btnVolume.Location = New System.Drawing.Point(180, 1)
        Me.btnVolume.Size = New System.Drawing.Size(48, 24)
        Me.btnVolume.Text = "Set"
        Me.btnVolume.Visible = False
        Me.Timer1.Interval = 1000
        Me.VScrollBar1.Location = New System.Drawing.Point(208, 0)
        Me.VScrollBar1.Maximum = 91
        Me.VScrollBar1.Size = New System.Drawing.Size(12, 100)
        Me.VScrollBar1.Visible = False
        Me.pnlOldQ.BackColor = System.Drawing.SystemColors.Window
        Me.pnlOldQ.Controls.Add(Me.lblConflictCurrent)
        Me.pnlOldQ.Controls.Add(Me.lblConflict)
        Me.pnlOldQ.Size = New System.Drawing.Size(240, 288)
        Me.pnlOldQ.Visible = False
        Me.lblConflictCurrent.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblConflictCurrent.Location = New System.Drawing.Point(0, 122)
        Me.lblConflictCurrent.Size = New System.Drawing.Size(144, 20)
        Me.lblConflictCurrent.Text = "Current Question"
        Me.lblConflict.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblConflict.Size = New System.Drawing.Size(144, 20)
        Me.lblConflict.Text = "Previous Question"
        Me.pnlBlank.BackColor = System.Drawing.SystemColors.Window
        Me.pnlBlank.Size = New System.Drawing.Size(240, 320)
        Me.pnlBlank.Visible = False
        Me.pnlQuestions.BackColor = System.Drawing.SystemColors.Window
        Me.pnlQuestions.Size = New System.Drawing.Size(320, 192)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(240, 291)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlSectionHeader)
        Me.Controls.Add(Me.pnlControl)
        Me.Controls.Add(Me.VScrollBar1)
        Me.Controls.Add(Me.pnlQuestions)
        Me.Controls.Add(Me.pnlOldQ)
        Me.Controls.Add(Me.pnlBlank)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
    End Sub

End Class
