Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileOpen As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileOpenSurvey As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileOpenPreload As System.Windows.Forms.MenuItem
    Friend WithEvents lblOptions As System.Windows.Forms.Label
    Friend WithEvents cbxBackEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents lblSkippedVal As System.Windows.Forms.Label
    Friend WithEvents lblSoundDir As System.Windows.Forms.Label
    Friend WithEvents lblResultsDir As System.Windows.Forms.Label
    Friend WithEvents mnuTools As System.Windows.Forms.MenuItem
    Friend WithEvents lblKeycodeVal As System.Windows.Forms.Label
    Friend WithEvents txtResultsDir As System.Windows.Forms.TextBox
    Friend WithEvents txtSoundsDir As System.Windows.Forms.TextBox
    Friend WithEvents txtSkippedVal As System.Windows.Forms.TextBox
    Friend WithEvents txtKeycodeVal As System.Windows.Forms.TextBox
    Friend WithEvents pnlOptions As System.Windows.Forms.Panel
    Friend WithEvents pnlProg As System.Windows.Forms.Panel
    Friend WithEvents cbxTraceLog As System.Windows.Forms.CheckBox
    Friend WithEvents mnuFileOpenIncomplete As System.Windows.Forms.MenuItem
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents lblSurvey As System.Windows.Forms.Label
    Friend WithEvents lblPreload As System.Windows.Forms.Label
    Friend WithEvents lblTraceLog As System.Windows.Forms.Label
    Friend WithEvents mnuFileExit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsOptions As System.Windows.Forms.MenuItem
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents pnlTitle As System.Windows.Forms.Panel
    Friend WithEvents cbxSuppressNum As System.Windows.Forms.CheckBox
    Friend WithEvents pbxLogo As System.Windows.Forms.PictureBox
    Friend WithEvents btnSaveOptions As System.Windows.Forms.Button
    Friend WithEvents pnlSplash As System.Windows.Forms.Panel
    Friend WithEvents lblCopyright As System.Windows.Forms.Label
    Friend WithEvents lblCompany As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Dim resources As New System.Resources.ResourceManager(GetType(frmMain))
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuFileOpen = New System.Windows.Forms.MenuItem
        Me.mnuFileOpenSurvey = New System.Windows.Forms.MenuItem
        Me.mnuFileOpenPreload = New System.Windows.Forms.MenuItem
        Me.mnuFileOpenIncomplete = New System.Windows.Forms.MenuItem
        Me.mnuFileExit = New System.Windows.Forms.MenuItem
        Me.mnuTools = New System.Windows.Forms.MenuItem
        Me.mnuToolsOptions = New System.Windows.Forms.MenuItem
        Me.pnlSplash = New System.Windows.Forms.Panel
        Me.pnlTitle = New System.Windows.Forms.Panel
        Me.lblVersion = New System.Windows.Forms.Label
        Me.lblDescription = New System.Windows.Forms.Label
        Me.lblTitle = New System.Windows.Forms.Label
        Me.pbxLogo = New System.Windows.Forms.PictureBox
        Me.lblCopyright = New System.Windows.Forms.Label
        Me.lblCompany = New System.Windows.Forms.Label
        Me.pnlProg = New System.Windows.Forms.Panel
        Me.lblTraceLog = New System.Windows.Forms.Label
        Me.lblPreload = New System.Windows.Forms.Label
        Me.lblSurvey = New System.Windows.Forms.Label
        Me.btnStart = New System.Windows.Forms.Button
        Me.cbxTraceLog = New System.Windows.Forms.CheckBox
        Me.pnlOptions = New System.Windows.Forms.Panel
        Me.cbxSuppressNum = New System.Windows.Forms.CheckBox
        Me.btnSaveOptions = New System.Windows.Forms.Button
        Me.cbxBackEnabled = New System.Windows.Forms.CheckBox
        Me.txtKeycodeVal = New System.Windows.Forms.TextBox
        Me.txtSkippedVal = New System.Windows.Forms.TextBox
        Me.txtSoundsDir = New System.Windows.Forms.TextBox
        Me.txtResultsDir = New System.Windows.Forms.TextBox
        Me.lblResultsDir = New System.Windows.Forms.Label
        Me.lblKeycodeVal = New System.Windows.Forms.Label
        Me.lblSoundDir = New System.Windows.Forms.Label
        Me.lblSkippedVal = New System.Windows.Forms.Label
        Me.lblOptions = New System.Windows.Forms.Label
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.InitialDirectory = "\Program Files\SEDCA\"
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.Add(Me.mnuFile)
        Me.MainMenu1.MenuItems.Add(Me.mnuTools)
        '
        'mnuFile
        '
        Me.mnuFile.MenuItems.Add(Me.mnuFileOpen)
        Me.mnuFile.MenuItems.Add(Me.mnuFileExit)
        Me.mnuFile.Text = "&File"
        '
        'mnuFileOpen
        '
        Me.mnuFileOpen.MenuItems.Add(Me.mnuFileOpenSurvey)
        Me.mnuFileOpen.MenuItems.Add(Me.mnuFileOpenPreload)
        Me.mnuFileOpen.MenuItems.Add(Me.mnuFileOpenIncomplete)
        Me.mnuFileOpen.Text = "&Open"
        '
        'mnuFileOpenSurvey
        '
        Me.mnuFileOpenSurvey.Text = "&Survey"
        '
        'mnuFileOpenPreload
        '
        Me.mnuFileOpenPreload.Enabled = False
        Me.mnuFileOpenPreload.Text = "&Preload"
        '
        'mnuFileOpenIncomplete
        '
        Me.mnuFileOpenIncomplete.Enabled = False
        Me.mnuFileOpenIncomplete.Text = "&Incomplete"
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Text = "E&xit"
        '
        'mnuTools
        '
        Me.mnuTools.MenuItems.Add(Me.mnuToolsOptions)
        Me.mnuTools.Text = "&Tools"
        '
        'mnuToolsOptions
        '
        Me.mnuToolsOptions.Text = "&Options"
        '
        'pnlSplash
        '
        Me.pnlSplash.Controls.Add(Me.pnlTitle)
        Me.pnlSplash.Controls.Add(Me.pbxLogo)
        Me.pnlSplash.Controls.Add(Me.lblCopyright)
        Me.pnlSplash.Controls.Add(Me.lblCompany)
        Me.pnlSplash.Size = New System.Drawing.Size(240, 240)
        '
        'pnlTitle
        '
        Me.pnlTitle.Controls.Add(Me.lblVersion)
        Me.pnlTitle.Controls.Add(Me.lblDescription)
        Me.pnlTitle.Controls.Add(Me.lblTitle)
        Me.pnlTitle.Size = New System.Drawing.Size(240, 112)
        '
        'lblVersion
        '
        Me.lblVersion.Location = New System.Drawing.Point(40, 96)
        Me.lblVersion.Size = New System.Drawing.Size(160, 16)
        Me.lblVersion.Text = "Version:"
        '
        'lblDescription
        '
        Me.lblDescription.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular)
        Me.lblDescription.Location = New System.Drawing.Point(8, 48)
        Me.lblDescription.Size = New System.Drawing.Size(224, 48)
        Me.lblDescription.Text = "Sound Enhanced Data Collection Application"
        Me.lblDescription.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblTitle
        '
        Me.lblTitle.Font = New System.Drawing.Font("Tahoma", 36.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.DarkBlue
        Me.lblTitle.Location = New System.Drawing.Point(28, -8)
        Me.lblTitle.Size = New System.Drawing.Size(184, 56)
        Me.lblTitle.Text = "SEDCA"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'pbxLogo
        '
        Me.pbxLogo.Image = CType(resources.GetObject("pbxLogo.Image"), System.Drawing.Image)
        Me.pbxLogo.Location = New System.Drawing.Point(152, 160)
        Me.pbxLogo.Size = New System.Drawing.Size(78, 78)
        Me.pbxLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'lblCopyright
        '
        Me.lblCopyright.Location = New System.Drawing.Point(8, 216)
        Me.lblCopyright.Size = New System.Drawing.Size(160, 16)
        Me.lblCopyright.Text = "Copyright:"
        '
        'lblCompany
        '
        Me.lblCompany.Location = New System.Drawing.Point(8, 192)
        Me.lblCompany.Size = New System.Drawing.Size(160, 16)
        Me.lblCompany.Text = "Company:"
        '
        'pnlProg
        '
        Me.pnlProg.Controls.Add(Me.lblTraceLog)
        Me.pnlProg.Controls.Add(Me.lblPreload)
        Me.pnlProg.Controls.Add(Me.lblSurvey)
        Me.pnlProg.Controls.Add(Me.btnStart)
        Me.pnlProg.Controls.Add(Me.cbxTraceLog)
        Me.pnlProg.Size = New System.Drawing.Size(240, 240)
        Me.pnlProg.Visible = False
        '
        'lblTraceLog
        '
        Me.lblTraceLog.Location = New System.Drawing.Point(8, 58)
        Me.lblTraceLog.Size = New System.Drawing.Size(224, 16)
        Me.lblTraceLog.Text = "TraceLog:"
        Me.lblTraceLog.Visible = False
        '
        'lblPreload
        '
        Me.lblPreload.Location = New System.Drawing.Point(8, 42)
        Me.lblPreload.Size = New System.Drawing.Size(224, 16)
        Me.lblPreload.Text = "Preload Loaded:"
        Me.lblPreload.Visible = False
        '
        'lblSurvey
        '
        Me.lblSurvey.Location = New System.Drawing.Point(8, 26)
        Me.lblSurvey.Size = New System.Drawing.Size(224, 16)
        Me.lblSurvey.Text = "Survey Loaded:"
        Me.lblSurvey.Visible = False
        '
        'btnStart
        '
        Me.btnStart.Enabled = False
        Me.btnStart.Location = New System.Drawing.Point(8, 186)
        Me.btnStart.Size = New System.Drawing.Size(224, 24)
        Me.btnStart.Text = "Start Survey "
        '
        'cbxTraceLog
        '
        Me.cbxTraceLog.Location = New System.Drawing.Point(9, 77)
        Me.cbxTraceLog.Size = New System.Drawing.Size(112, 16)
        Me.cbxTraceLog.Text = "Create TraceLog"
        '
        'pnlOptions
        '
        Me.pnlOptions.Controls.Add(Me.cbxSuppressNum)
        Me.pnlOptions.Controls.Add(Me.btnSaveOptions)
        Me.pnlOptions.Controls.Add(Me.cbxBackEnabled)
        Me.pnlOptions.Controls.Add(Me.txtKeycodeVal)
        Me.pnlOptions.Controls.Add(Me.txtSkippedVal)
        Me.pnlOptions.Controls.Add(Me.txtSoundsDir)
        Me.pnlOptions.Controls.Add(Me.txtResultsDir)
        Me.pnlOptions.Controls.Add(Me.lblResultsDir)
        Me.pnlOptions.Controls.Add(Me.lblKeycodeVal)
        Me.pnlOptions.Controls.Add(Me.lblSoundDir)
        Me.pnlOptions.Controls.Add(Me.lblSkippedVal)
        Me.pnlOptions.Controls.Add(Me.lblOptions)
        Me.pnlOptions.Size = New System.Drawing.Size(240, 240)
        Me.pnlOptions.Visible = False
        '
        'cbxSuppressNum
        '
        Me.cbxSuppressNum.Location = New System.Drawing.Point(8, 168)
        Me.cbxSuppressNum.Size = New System.Drawing.Size(136, 20)
        Me.cbxSuppressNum.Text = "Suppress Q Numbers"
        '
        'btnSaveOptions
        '
        Me.btnSaveOptions.Location = New System.Drawing.Point(160, 216)
        Me.btnSaveOptions.Text = "Save"
        '
        'cbxBackEnabled
        '
        Me.cbxBackEnabled.Location = New System.Drawing.Point(8, 192)
        Me.cbxBackEnabled.Size = New System.Drawing.Size(128, 20)
        Me.cbxBackEnabled.Text = "Disable Back Button"
        '
        'txtKeycodeVal
        '
        Me.txtKeycodeVal.Location = New System.Drawing.Point(8, 40)
        Me.txtKeycodeVal.Text = "keycode"
        '
        'txtSkippedVal
        '
        Me.txtSkippedVal.Location = New System.Drawing.Point(128, 40)
        Me.txtSkippedVal.Text = "Skipped"
        '
        'txtSoundsDir
        '
        Me.txtSoundsDir.Location = New System.Drawing.Point(8, 136)
        Me.txtSoundsDir.Text = "Sound"
        '
        'txtResultsDir
        '
        Me.txtResultsDir.Location = New System.Drawing.Point(8, 88)
        Me.txtResultsDir.Text = "Results"
        '
        'lblResultsDir
        '
        Me.lblResultsDir.Location = New System.Drawing.Point(8, 72)
        Me.lblResultsDir.Text = "Results Directory"
        '
        'lblKeycodeVal
        '
        Me.lblKeycodeVal.Location = New System.Drawing.Point(8, 24)
        Me.lblKeycodeVal.Text = "Security Keycode"
        '
        'lblSoundDir
        '
        Me.lblSoundDir.Location = New System.Drawing.Point(8, 120)
        Me.lblSoundDir.Text = "Sounds Directory"
        '
        'lblSkippedVal
        '
        Me.lblSkippedVal.Location = New System.Drawing.Point(128, 24)
        Me.lblSkippedVal.Text = "Skipped Value"
        '
        'lblOptions
        '
        Me.lblOptions.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline)
        Me.lblOptions.Location = New System.Drawing.Point(64, 0)
        Me.lblOptions.Text = "Options"
        Me.lblOptions.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frmMain
        '
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.ClientSize = New System.Drawing.Size(240, 312)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlOptions)
        Me.Controls.Add(Me.pnlProg)
        Me.Controls.Add(Me.pnlSplash)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.MinimizeBox = False
        Me.Text = "SEDCA"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized

    End Sub

End Class
