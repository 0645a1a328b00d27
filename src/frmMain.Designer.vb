Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.SettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UploadTypeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSingleUploadMethod = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBatchUploadMethod = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBatchUpload25 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBatchUpload50 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBatchUpload100 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuShowResults = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuError = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOpenErrorLog = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuClearErrorLog = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewNonUploaded = New System.Windows.Forms.ToolStripMenuItem()
        Me.InfoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.DebugToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDebugOn = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDebugOff = New System.Windows.Forms.ToolStripMenuItem()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.StatusBar1 = New System.Windows.Forms.StatusStrip()
        Me.Panel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.UploadProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.UploadProgressbartext = New System.Windows.Forms.ToolStripStatusLabel()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.DequeueTimer = New System.Windows.Forms.Timer(Me.components)
        Me.DequeueBackupTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SetupTab = New System.Windows.Forms.TabControl()
        Me.ClubLog = New System.Windows.Forms.TabPage()
        Me.chkEnableClublogAuto = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmdProcessandUpload = New System.Windows.Forms.Button()
        Me.cmdBrowseforUploadADIF = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtUploadADIFPathClubLog = New System.Windows.Forms.TextBox()
        Me.fraClubLog = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtClubLogPassword = New System.Windows.Forms.TextBox()
        Me.txtClubLogCallsign = New System.Windows.Forms.TextBox()
        Me.txtClubLogEmailAddress = New System.Windows.Forms.TextBox()
        Me.WebsiteUpload = New System.Windows.Forms.TabPage()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.chkEnableWebsiteAuto = New System.Windows.Forms.CheckBox()
        Me.txtWebScriptFileNamefield = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtWebUploadScriptPath = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtWebsitePortNumber = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.txtWebsiteScriptPasswordName = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtWebsiteUploadPassword = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.chkWebsitePasswordProtected = New System.Windows.Forms.CheckBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.cmdUploadtoWebsite = New System.Windows.Forms.Button()
        Me.cmdBrowseforUploadADIF2 = New System.Windows.Forms.Button()
        Me.txtWebsiteUploadFilePath = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.Button_start = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtIPAddress = New System.Windows.Forms.TextBox()
        Me.txtPort = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cmdReset = New System.Windows.Forms.Button()
        Me.txtTotalQSOUploaded = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtBundlesUploaded = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtQsosBundled = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.btnShowSetup = New System.Windows.Forms.Button()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusBar1.SuspendLayout()
        Me.SetupTab.SuspendLayout()
        Me.ClubLog.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.fraClubLog.SuspendLayout()
        Me.WebsiteUpload.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SettingsToolStripMenuItem, Me.mnuError, Me.InfoToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(425, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'SettingsToolStripMenuItem
        '
        Me.SettingsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UploadTypeToolStripMenuItem, Me.mnuShowResults})
        Me.SettingsToolStripMenuItem.Name = "SettingsToolStripMenuItem"
        Me.SettingsToolStripMenuItem.Size = New System.Drawing.Size(61, 20)
        Me.SettingsToolStripMenuItem.Text = "Settings"
        '
        'UploadTypeToolStripMenuItem
        '
        Me.UploadTypeToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSingleUploadMethod, Me.mnuBatchUploadMethod})
        Me.UploadTypeToolStripMenuItem.Name = "UploadTypeToolStripMenuItem"
        Me.UploadTypeToolStripMenuItem.Size = New System.Drawing.Size(256, 22)
        Me.UploadTypeToolStripMenuItem.Text = "Upload Type"
        '
        'mnuSingleUploadMethod
        '
        Me.mnuSingleUploadMethod.Name = "mnuSingleUploadMethod"
        Me.mnuSingleUploadMethod.Size = New System.Drawing.Size(106, 22)
        Me.mnuSingleUploadMethod.Text = "Single"
        Me.mnuSingleUploadMethod.ToolTipText = "Select this method to upload individual qso's as they are logged."
        '
        'mnuBatchUploadMethod
        '
        Me.mnuBatchUploadMethod.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuBatchUpload25, Me.mnuBatchUpload50, Me.mnuBatchUpload100})
        Me.mnuBatchUploadMethod.Name = "mnuBatchUploadMethod"
        Me.mnuBatchUploadMethod.Size = New System.Drawing.Size(106, 22)
        Me.mnuBatchUploadMethod.Text = "Batch"
        Me.mnuBatchUploadMethod.ToolTipText = resources.GetString("mnuBatchUploadMethod.ToolTipText")
        '
        'mnuBatchUpload25
        '
        Me.mnuBatchUpload25.Name = "mnuBatchUpload25"
        Me.mnuBatchUpload25.Size = New System.Drawing.Size(124, 22)
        Me.mnuBatchUpload25.Tag = "25"
        Me.mnuBatchUpload25.Text = "25 Qso's"
        '
        'mnuBatchUpload50
        '
        Me.mnuBatchUpload50.Name = "mnuBatchUpload50"
        Me.mnuBatchUpload50.Size = New System.Drawing.Size(124, 22)
        Me.mnuBatchUpload50.Tag = "50"
        Me.mnuBatchUpload50.Text = "50 Qso's"
        '
        'mnuBatchUpload100
        '
        Me.mnuBatchUpload100.Name = "mnuBatchUpload100"
        Me.mnuBatchUpload100.Size = New System.Drawing.Size(124, 22)
        Me.mnuBatchUpload100.Tag = "100"
        Me.mnuBatchUpload100.Text = "100 Qso's"
        '
        'mnuShowResults
        '
        Me.mnuShowResults.Name = "mnuShowResults"
        Me.mnuShowResults.Size = New System.Drawing.Size(256, 22)
        Me.mnuShowResults.Text = "On Succesful Upload Show Results"
        '
        'mnuError
        '
        Me.mnuError.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOpenErrorLog, Me.mnuClearErrorLog, Me.mnuViewNonUploaded})
        Me.mnuError.Name = "mnuError"
        Me.mnuError.Size = New System.Drawing.Size(101, 20)
        Me.mnuError.Text = "Error Log Menu"
        '
        'mnuOpenErrorLog
        '
        Me.mnuOpenErrorLog.Name = "mnuOpenErrorLog"
        Me.mnuOpenErrorLog.Size = New System.Drawing.Size(213, 22)
        Me.mnuOpenErrorLog.Text = "Open Error Log"
        '
        'mnuClearErrorLog
        '
        Me.mnuClearErrorLog.Name = "mnuClearErrorLog"
        Me.mnuClearErrorLog.Size = New System.Drawing.Size(213, 22)
        Me.mnuClearErrorLog.Text = "Clear Error Log"
        '
        'mnuViewNonUploaded
        '
        Me.mnuViewNonUploaded.Name = "mnuViewNonUploaded"
        Me.mnuViewNonUploaded.Size = New System.Drawing.Size(213, 22)
        Me.mnuViewNonUploaded.Text = "View Non-Uploaded Qso's"
        '
        'InfoToolStripMenuItem
        '
        Me.InfoToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAbout, Me.DebugToolStripMenuItem})
        Me.InfoToolStripMenuItem.Name = "InfoToolStripMenuItem"
        Me.InfoToolStripMenuItem.Size = New System.Drawing.Size(40, 20)
        Me.InfoToolStripMenuItem.Text = "Info"
        '
        'mnuAbout
        '
        Me.mnuAbout.Name = "mnuAbout"
        Me.mnuAbout.Size = New System.Drawing.Size(109, 22)
        Me.mnuAbout.Text = "About"
        '
        'DebugToolStripMenuItem
        '
        Me.DebugToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDebugOn, Me.mnuDebugOff})
        Me.DebugToolStripMenuItem.Name = "DebugToolStripMenuItem"
        Me.DebugToolStripMenuItem.Size = New System.Drawing.Size(109, 22)
        Me.DebugToolStripMenuItem.Text = "Debug"
        '
        'mnuDebugOn
        '
        Me.mnuDebugOn.Name = "mnuDebugOn"
        Me.mnuDebugOn.Size = New System.Drawing.Size(129, 22)
        Me.mnuDebugOn.Text = "Debug On"
        '
        'mnuDebugOff
        '
        Me.mnuDebugOff.Name = "mnuDebugOff"
        Me.mnuDebugOff.Size = New System.Drawing.Size(129, 22)
        Me.mnuDebugOff.Text = "Debug Off"
        '
        'Timer1
        '
        Me.Timer1.Interval = 30000
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'StatusBar1
        '
        Me.StatusBar1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Panel1, Me.UploadProgressBar, Me.UploadProgressbartext})
        Me.StatusBar1.Location = New System.Drawing.Point(0, 781)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Size = New System.Drawing.Size(425, 22)
        Me.StatusBar1.TabIndex = 9
        Me.StatusBar1.Text = "StatusStrip1"
        '
        'Panel1
        '
        Me.Panel1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel1.ForeColor = System.Drawing.Color.Red
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(88, 17)
        Me.Panel1.Spring = True
        '
        'UploadProgressBar
        '
        Me.UploadProgressBar.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.UploadProgressBar.Name = "UploadProgressBar"
        Me.UploadProgressBar.Size = New System.Drawing.Size(200, 16)
        Me.UploadProgressBar.Step = 20
        '
        'UploadProgressbartext
        '
        Me.UploadProgressbartext.AutoSize = False
        Me.UploadProgressbartext.Name = "UploadProgressbartext"
        Me.UploadProgressbartext.Size = New System.Drawing.Size(88, 17)
        Me.UploadProgressbartext.Spring = True
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerReportsProgress = True
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        '
        'DequeueTimer
        '
        Me.DequeueTimer.Interval = 1
        '
        'DequeueBackupTimer
        '
        Me.DequeueBackupTimer.Interval = 250
        '
        'SetupTab
        '
        Me.SetupTab.Controls.Add(Me.ClubLog)
        Me.SetupTab.Controls.Add(Me.WebsiteUpload)
        Me.SetupTab.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SetupTab.Location = New System.Drawing.Point(10, 389)
        Me.SetupTab.Name = "SetupTab"
        Me.SetupTab.SelectedIndex = 0
        Me.SetupTab.Size = New System.Drawing.Size(405, 389)
        Me.SetupTab.TabIndex = 15
        '
        'ClubLog
        '
        Me.ClubLog.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ClubLog.Controls.Add(Me.chkEnableClublogAuto)
        Me.ClubLog.Controls.Add(Me.GroupBox1)
        Me.ClubLog.Controls.Add(Me.fraClubLog)
        Me.ClubLog.Location = New System.Drawing.Point(4, 22)
        Me.ClubLog.Name = "ClubLog"
        Me.ClubLog.Padding = New System.Windows.Forms.Padding(3)
        Me.ClubLog.Size = New System.Drawing.Size(397, 363)
        Me.ClubLog.TabIndex = 0
        Me.ClubLog.Text = "ClubLog"
        '
        'chkEnableClublogAuto
        '
        Me.chkEnableClublogAuto.AutoSize = True
        Me.chkEnableClublogAuto.Location = New System.Drawing.Point(185, 18)
        Me.chkEnableClublogAuto.Name = "chkEnableClublogAuto"
        Me.chkEnableClublogAuto.Size = New System.Drawing.Size(205, 17)
        Me.chkEnableClublogAuto.TabIndex = 10
        Me.chkEnableClublogAuto.Text = "Enable auto upload to ClubLog."
        Me.chkEnableClublogAuto.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmdProcessandUpload)
        Me.GroupBox1.Controls.Add(Me.cmdBrowseforUploadADIF)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.txtUploadADIFPathClubLog)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(31, 131)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(331, 108)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Manual ClubLog Upload"
        '
        'cmdProcessandUpload
        '
        Me.cmdProcessandUpload.Location = New System.Drawing.Point(90, 68)
        Me.cmdProcessandUpload.Name = "cmdProcessandUpload"
        Me.cmdProcessandUpload.Size = New System.Drawing.Size(128, 35)
        Me.cmdProcessandUpload.TabIndex = 3
        Me.cmdProcessandUpload.Text = "Process and Upload to Club Log"
        Me.cmdProcessandUpload.UseVisualStyleBackColor = True
        '
        'cmdBrowseforUploadADIF
        '
        Me.cmdBrowseforUploadADIF.Location = New System.Drawing.Point(291, 43)
        Me.cmdBrowseforUploadADIF.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdBrowseforUploadADIF.Name = "cmdBrowseforUploadADIF"
        Me.cmdBrowseforUploadADIF.Size = New System.Drawing.Size(28, 19)
        Me.cmdBrowseforUploadADIF.TabIndex = 2
        Me.cmdBrowseforUploadADIF.Text = "..."
        Me.cmdBrowseforUploadADIF.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdBrowseforUploadADIF.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(79, 26)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(122, 13)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "ADIF File to Upload:"
        '
        'txtUploadADIFPathClubLog
        '
        Me.txtUploadADIFPathClubLog.Location = New System.Drawing.Point(6, 42)
        Me.txtUploadADIFPathClubLog.Name = "txtUploadADIFPathClubLog"
        Me.txtUploadADIFPathClubLog.Size = New System.Drawing.Size(275, 20)
        Me.txtUploadADIFPathClubLog.TabIndex = 0
        '
        'fraClubLog
        '
        Me.fraClubLog.Controls.Add(Me.Label5)
        Me.fraClubLog.Controls.Add(Me.Label4)
        Me.fraClubLog.Controls.Add(Me.Label3)
        Me.fraClubLog.Controls.Add(Me.txtClubLogPassword)
        Me.fraClubLog.Controls.Add(Me.txtClubLogCallsign)
        Me.fraClubLog.Controls.Add(Me.txtClubLogEmailAddress)
        Me.fraClubLog.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraClubLog.Location = New System.Drawing.Point(31, 39)
        Me.fraClubLog.Name = "fraClubLog"
        Me.fraClubLog.Size = New System.Drawing.Size(331, 85)
        Me.fraClubLog.TabIndex = 7
        Me.fraClubLog.TabStop = False
        Me.fraClubLog.Text = "ClubLog Login Information"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(252, 22)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(61, 13)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Password"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(171, 22)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(51, 13)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Callsign"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(35, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(86, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Email Address"
        '
        'txtClubLogPassword
        '
        Me.txtClubLogPassword.Location = New System.Drawing.Point(241, 38)
        Me.txtClubLogPassword.Name = "txtClubLogPassword"
        Me.txtClubLogPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtClubLogPassword.Size = New System.Drawing.Size(82, 20)
        Me.txtClubLogPassword.TabIndex = 2
        '
        'txtClubLogCallsign
        '
        Me.txtClubLogCallsign.Location = New System.Drawing.Point(159, 38)
        Me.txtClubLogCallsign.Name = "txtClubLogCallsign"
        Me.txtClubLogCallsign.Size = New System.Drawing.Size(74, 20)
        Me.txtClubLogCallsign.TabIndex = 1
        '
        'txtClubLogEmailAddress
        '
        Me.txtClubLogEmailAddress.Location = New System.Drawing.Point(6, 38)
        Me.txtClubLogEmailAddress.Name = "txtClubLogEmailAddress"
        Me.txtClubLogEmailAddress.Size = New System.Drawing.Size(145, 20)
        Me.txtClubLogEmailAddress.TabIndex = 0
        '
        'WebsiteUpload
        '
        Me.WebsiteUpload.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.WebsiteUpload.Controls.Add(Me.GroupBox6)
        Me.WebsiteUpload.Controls.Add(Me.GroupBox5)
        Me.WebsiteUpload.Location = New System.Drawing.Point(4, 22)
        Me.WebsiteUpload.Name = "WebsiteUpload"
        Me.WebsiteUpload.Padding = New System.Windows.Forms.Padding(3)
        Me.WebsiteUpload.Size = New System.Drawing.Size(397, 363)
        Me.WebsiteUpload.TabIndex = 1
        Me.WebsiteUpload.Text = "Website Upload"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.chkEnableWebsiteAuto)
        Me.GroupBox6.Controls.Add(Me.txtWebScriptFileNamefield)
        Me.GroupBox6.Controls.Add(Me.Label16)
        Me.GroupBox6.Controls.Add(Me.txtWebUploadScriptPath)
        Me.GroupBox6.Controls.Add(Me.Label17)
        Me.GroupBox6.Controls.Add(Me.txtWebsitePortNumber)
        Me.GroupBox6.Controls.Add(Me.Label19)
        Me.GroupBox6.Controls.Add(Me.GroupBox7)
        Me.GroupBox6.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(387, 231)
        Me.GroupBox6.TabIndex = 2
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Website Upload Setup"
        '
        'chkEnableWebsiteAuto
        '
        Me.chkEnableWebsiteAuto.AutoSize = True
        Me.chkEnableWebsiteAuto.Location = New System.Drawing.Point(196, 18)
        Me.chkEnableWebsiteAuto.Name = "chkEnableWebsiteAuto"
        Me.chkEnableWebsiteAuto.Size = New System.Drawing.Size(188, 17)
        Me.chkEnableWebsiteAuto.TabIndex = 38
        Me.chkEnableWebsiteAuto.Text = "Enable auto Website Upload"
        Me.chkEnableWebsiteAuto.UseVisualStyleBackColor = True
        '
        'txtWebScriptFileNamefield
        '
        Me.txtWebScriptFileNamefield.Location = New System.Drawing.Point(9, 104)
        Me.txtWebScriptFileNamefield.Name = "txtWebScriptFileNamefield"
        Me.txtWebScriptFileNamefield.Size = New System.Drawing.Size(152, 20)
        Me.txtWebScriptFileNamefield.TabIndex = 37
        '
        'Label16
        '
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(6, 85)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(165, 14)
        Me.Label16.TabIndex = 36
        Me.Label16.Text = "File Name field in script:"
        '
        'txtWebUploadScriptPath
        '
        Me.txtWebUploadScriptPath.Location = New System.Drawing.Point(9, 58)
        Me.txtWebUploadScriptPath.Name = "txtWebUploadScriptPath"
        Me.txtWebUploadScriptPath.Size = New System.Drawing.Size(308, 20)
        Me.txtWebUploadScriptPath.TabIndex = 35
        '
        'Label17
        '
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(6, 38)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(183, 17)
        Me.Label17.TabIndex = 34
        Me.Label17.Text = "Path to Upload Script Location:"
        '
        'txtWebsitePortNumber
        '
        Me.txtWebsitePortNumber.Location = New System.Drawing.Point(320, 95)
        Me.txtWebsitePortNumber.Name = "txtWebsitePortNumber"
        Me.txtWebsitePortNumber.Size = New System.Drawing.Size(35, 20)
        Me.txtWebsitePortNumber.TabIndex = 33
        '
        'Label19
        '
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(193, 91)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(121, 33)
        Me.Label19.TabIndex = 32
        Me.Label19.Text = "Webserver Port # :" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(default=80)"
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.txtWebsiteScriptPasswordName)
        Me.GroupBox7.Controls.Add(Me.Label14)
        Me.GroupBox7.Controls.Add(Me.txtWebsiteUploadPassword)
        Me.GroupBox7.Controls.Add(Me.Label15)
        Me.GroupBox7.Controls.Add(Me.chkWebsitePasswordProtected)
        Me.GroupBox7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox7.Location = New System.Drawing.Point(23, 130)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(300, 95)
        Me.GroupBox7.TabIndex = 31
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Password Protection"
        '
        'txtWebsiteScriptPasswordName
        '
        Me.txtWebsiteScriptPasswordName.Location = New System.Drawing.Point(181, 57)
        Me.txtWebsiteScriptPasswordName.Name = "txtWebsiteScriptPasswordName"
        Me.txtWebsiteScriptPasswordName.Size = New System.Drawing.Size(91, 21)
        Me.txtWebsiteScriptPasswordName.TabIndex = 4
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(178, 24)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(98, 30)
        Me.Label14.TabIndex = 3
        Me.Label14.Text = "Password field name in script:"
        '
        'txtWebsiteUploadPassword
        '
        Me.txtWebsiteUploadPassword.Location = New System.Drawing.Point(3, 57)
        Me.txtWebsiteUploadPassword.Name = "txtWebsiteUploadPassword"
        Me.txtWebsiteUploadPassword.Size = New System.Drawing.Size(147, 21)
        Me.txtWebsiteUploadPassword.TabIndex = 2
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(0, 41)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(64, 13)
        Me.Label15.TabIndex = 1
        Me.Label15.Text = "Password:"
        '
        'chkWebsitePasswordProtected
        '
        Me.chkWebsitePasswordProtected.AutoSize = True
        Me.chkWebsitePasswordProtected.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkWebsitePasswordProtected.Location = New System.Drawing.Point(8, 21)
        Me.chkWebsitePasswordProtected.Name = "chkWebsitePasswordProtected"
        Me.chkWebsitePasswordProtected.Size = New System.Drawing.Size(162, 17)
        Me.chkWebsitePasswordProtected.TabIndex = 0
        Me.chkWebsitePasswordProtected.Text = "Password protected upload?"
        Me.chkWebsitePasswordProtected.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.GroupBox5.Controls.Add(Me.cmdUploadtoWebsite)
        Me.GroupBox5.Controls.Add(Me.cmdBrowseforUploadADIF2)
        Me.GroupBox5.Controls.Add(Me.txtWebsiteUploadFilePath)
        Me.GroupBox5.Controls.Add(Me.Label13)
        Me.GroupBox5.ForeColor = System.Drawing.Color.Black
        Me.GroupBox5.Location = New System.Drawing.Point(6, 253)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(385, 103)
        Me.GroupBox5.TabIndex = 1
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Manual Website Upload"
        '
        'cmdUploadtoWebsite
        '
        Me.cmdUploadtoWebsite.Location = New System.Drawing.Point(109, 61)
        Me.cmdUploadtoWebsite.Name = "cmdUploadtoWebsite"
        Me.cmdUploadtoWebsite.Size = New System.Drawing.Size(140, 36)
        Me.cmdUploadtoWebsite.TabIndex = 14
        Me.cmdUploadtoWebsite.Text = "Process and Upload to Website"
        Me.cmdUploadtoWebsite.UseVisualStyleBackColor = True
        '
        'cmdBrowseforUploadADIF2
        '
        Me.cmdBrowseforUploadADIF2.Location = New System.Drawing.Point(329, 36)
        Me.cmdBrowseforUploadADIF2.Name = "cmdBrowseforUploadADIF2"
        Me.cmdBrowseforUploadADIF2.Size = New System.Drawing.Size(33, 22)
        Me.cmdBrowseforUploadADIF2.TabIndex = 13
        Me.cmdBrowseforUploadADIF2.Tag = "2"
        Me.cmdBrowseforUploadADIF2.Text = ". . ."
        Me.cmdBrowseforUploadADIF2.UseVisualStyleBackColor = True
        '
        'txtWebsiteUploadFilePath
        '
        Me.txtWebsiteUploadFilePath.Location = New System.Drawing.Point(15, 38)
        Me.txtWebsiteUploadFilePath.Name = "txtWebsiteUploadFilePath"
        Me.txtWebsiteUploadFilePath.Size = New System.Drawing.Size(308, 20)
        Me.txtWebsiteUploadFilePath.TabIndex = 12
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(12, 22)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(224, 13)
        Me.Label13.TabIndex = 11
        Me.Label13.Text = "Path to ADIF file to upload to website:"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.txtResult)
        Me.GroupBox4.Controls.Add(Me.Button_start)
        Me.GroupBox4.Controls.Add(Me.Label7)
        Me.GroupBox4.Controls.Add(Me.txtIPAddress)
        Me.GroupBox4.Controls.Add(Me.txtPort)
        Me.GroupBox4.Controls.Add(Me.Label1)
        Me.GroupBox4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.Location = New System.Drawing.Point(38, 27)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(352, 247)
        Me.GroupBox4.TabIndex = 16
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "N1MM Setup and Output"
        '
        'txtResult
        '
        Me.txtResult.Location = New System.Drawing.Point(13, 71)
        Me.txtResult.Multiline = True
        Me.txtResult.Name = "txtResult"
        Me.txtResult.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtResult.Size = New System.Drawing.Size(331, 170)
        Me.txtResult.TabIndex = 18
        '
        'Button_start
        '
        Me.Button_start.BackColor = System.Drawing.Color.Lime
        Me.Button_start.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button_start.Location = New System.Drawing.Point(288, 15)
        Me.Button_start.Name = "Button_start"
        Me.Button_start.Size = New System.Drawing.Size(58, 21)
        Me.Button_start.TabIndex = 14
        Me.Button_start.Text = "Start"
        Me.Button_start.UseVisualStyleBackColor = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(10, 48)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(152, 13)
        Me.Label7.TabIndex = 16
        Me.Label7.Text = "IP Address to connect to:"
        '
        'txtIPAddress
        '
        Me.txtIPAddress.Location = New System.Drawing.Point(168, 45)
        Me.txtIPAddress.Name = "txtIPAddress"
        Me.txtIPAddress.Size = New System.Drawing.Size(106, 20)
        Me.txtIPAddress.TabIndex = 15
        Me.txtIPAddress.Text = "127.0.0.1"
        '
        'txtPort
        '
        Me.txtPort.Location = New System.Drawing.Point(212, 20)
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(52, 20)
        Me.txtPort.TabIndex = 17
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(10, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(197, 13)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Port to connect to N1MM Logger:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(67, 15)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(192, 13)
        Me.Label11.TabIndex = 9
        Me.Label11.Text = "Upload Type: Single Qso Upload"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.cmdReset)
        Me.GroupBox2.Controls.Add(Me.txtTotalQSOUploaded)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Location = New System.Drawing.Point(38, 273)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(352, 84)
        Me.GroupBox2.TabIndex = 17
        Me.GroupBox2.TabStop = False
        '
        'cmdReset
        '
        Me.cmdReset.Location = New System.Drawing.Point(241, 39)
        Me.cmdReset.Name = "cmdReset"
        Me.cmdReset.Size = New System.Drawing.Size(44, 19)
        Me.cmdReset.TabIndex = 8
        Me.cmdReset.Text = "Reset"
        Me.cmdReset.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdReset.UseVisualStyleBackColor = True
        '
        'txtTotalQSOUploaded
        '
        Me.txtTotalQSOUploaded.BackColor = System.Drawing.SystemColors.Control
        Me.txtTotalQSOUploaded.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtTotalQSOUploaded.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTotalQSOUploaded.ForeColor = System.Drawing.Color.Blue
        Me.txtTotalQSOUploaded.Location = New System.Drawing.Point(138, 43)
        Me.txtTotalQSOUploaded.Name = "txtTotalQSOUploaded"
        Me.txtTotalQSOUploaded.Size = New System.Drawing.Size(64, 13)
        Me.txtTotalQSOUploaded.TabIndex = 7
        Me.txtTotalQSOUploaded.Text = "220000"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(6, 43)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(133, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Total Qso's Uploaded:"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.txtBundlesUploaded)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.txtQsosBundled)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Location = New System.Drawing.Point(447, 116)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(352, 84)
        Me.GroupBox3.TabIndex = 18
        Me.GroupBox3.TabStop = False
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(59, 15)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(352, 21)
        Me.Label10.TabIndex = 17
        Me.Label10.Text = "Upload Type: Bundles of 25 qso's"
        '
        'txtBundlesUploaded
        '
        Me.txtBundlesUploaded.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtBundlesUploaded.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtBundlesUploaded.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBundlesUploaded.ForeColor = System.Drawing.Color.Blue
        Me.txtBundlesUploaded.Location = New System.Drawing.Point(196, 58)
        Me.txtBundlesUploaded.Name = "txtBundlesUploaded"
        Me.txtBundlesUploaded.ShortcutsEnabled = False
        Me.txtBundlesUploaded.Size = New System.Drawing.Size(74, 13)
        Me.txtBundlesUploaded.TabIndex = 16
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(43, 61)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(147, 13)
        Me.Label9.TabIndex = 15
        Me.Label9.Text = "Total Bundles Uploaded:"
        '
        'txtQsosBundled
        '
        Me.txtQsosBundled.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtQsosBundled.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtQsosBundled.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtQsosBundled.ForeColor = System.Drawing.Color.Blue
        Me.txtQsosBundled.ImeMode = System.Windows.Forms.ImeMode.Katakana
        Me.txtQsosBundled.Location = New System.Drawing.Point(196, 37)
        Me.txtQsosBundled.Margin = New System.Windows.Forms.Padding(0)
        Me.txtQsosBundled.Name = "txtQsosBundled"
        Me.txtQsosBundled.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal
        Me.txtQsosBundled.Size = New System.Drawing.Size(74, 13)
        Me.txtQsosBundled.TabIndex = 14
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(43, 41)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(137, 13)
        Me.Label8.TabIndex = 13
        Me.Label8.Text = "Current Qso's Bundled:"
        '
        'btnShowSetup
        '
        Me.btnShowSetup.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnShowSetup.Location = New System.Drawing.Point(251, 363)
        Me.btnShowSetup.Name = "btnShowSetup"
        Me.btnShowSetup.Size = New System.Drawing.Size(116, 20)
        Me.btnShowSetup.TabIndex = 19
        Me.btnShowSetup.Text = "Show Setup"
        Me.btnShowSetup.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(425, 803)
        Me.Controls.Add(Me.btnShowSetup)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.SetupTab)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmMain"
        Me.Text = "N1MM-ClubLog Gateway"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusBar1.ResumeLayout(False)
        Me.StatusBar1.PerformLayout()
        Me.SetupTab.ResumeLayout(False)
        Me.ClubLog.ResumeLayout(False)
        Me.ClubLog.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.fraClubLog.ResumeLayout(False)
        Me.fraClubLog.PerformLayout()
        Me.WebsiteUpload.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
