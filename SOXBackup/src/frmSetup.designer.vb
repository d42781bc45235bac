Partial Class frmSetup
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSetup))
    Me.btnClose = New System.Windows.Forms.Button()
    Me.TabConfig = New System.Windows.Forms.TabControl()
    Me.Settings = New System.Windows.Forms.TabPage()
    Me.cboAccpacLoginDB = New System.Windows.Forms.ComboBox()
    Me.btnSignOnTest = New System.Windows.Forms.Button()
    Me.lblAccpacLoginDB = New System.Windows.Forms.Label()
    Me.txtAccpacPass = New System.Windows.Forms.TextBox()
    Me.txtAccpacUser = New System.Windows.Forms.TextBox()
    Me.lblAccpacPass = New System.Windows.Forms.Label()
    Me.lblAccpacUser = New System.Windows.Forms.Label()
    Me.cboAccpacVersion = New System.Windows.Forms.ComboBox()
    Me.lblAccpacVersion = New System.Windows.Forms.Label()
    Me.txtTaskName = New System.Windows.Forms.TextBox()
    Me.lblTaskName = New System.Windows.Forms.Label()
    Me.grpAccpacSharedFolder = New System.Windows.Forms.GroupBox()
    Me.DriveList = New System.Windows.Forms.ComboBox()
    Me.btnMapDriveTest = New System.Windows.Forms.Button()
    Me.lblSharedDrive = New System.Windows.Forms.Label()
    Me.btnBrowseNetworkFolder = New System.Windows.Forms.Button()
    Me.txtAccpacSharedFolderPath = New System.Windows.Forms.TextBox()
    Me.lblSharedFolder = New System.Windows.Forms.Label()
    Me.cboMyMode = New System.Windows.Forms.ComboBox()
    Me.lblMyMode = New System.Windows.Forms.Label()
    Me.lblSettingsFile = New System.Windows.Forms.Label()
    Me.btnSave = New System.Windows.Forms.Button()
    Me.btnSettingsFile = New System.Windows.Forms.Button()
    Me.txtSettingsFile = New System.Windows.Forms.TextBox()
    Me.TabBackupRestore = New System.Windows.Forms.TabPage()
    Me.grpFastDBToolsTarget = New System.Windows.Forms.GroupBox()
    Me.cboAccpacDB_add = New System.Windows.Forms.ComboBox()
    Me.grpFastDBLoadCredentials = New System.Windows.Forms.GroupBox()
    Me.cboAccpacDBRestoreAs = New System.Windows.Forms.ComboBox()
    Me.lblAccpacRestoreAsDB = New System.Windows.Forms.Label()
    Me.lblTargetServer = New System.Windows.Forms.Label()
    Me.cboServerName = New System.Windows.Forms.ComboBox()
    Me.lblTargetLoginID = New System.Windows.Forms.Label()
    Me.txtServerLoginID = New System.Windows.Forms.TextBox()
    Me.cboDatabaseName = New System.Windows.Forms.ComboBox()
    Me.lblDatabase = New System.Windows.Forms.Label()
    Me.btnServerSignonTest = New System.Windows.Forms.Button()
    Me.txtServerPassword = New System.Windows.Forms.TextBox()
    Me.lbPassword = New System.Windows.Forms.Label()
    Me.btnAccpacDB_New = New System.Windows.Forms.Button()
    Me.chkUseFastDbTools = New System.Windows.Forms.CheckBox()
    Me.lblAccpacDB = New System.Windows.Forms.Label()
    Me.btnAccpacDB_Add = New System.Windows.Forms.Button()
    Me.btnAccpacDB_Remove = New System.Windows.Forms.Button()
    Me.lblWorkingFolder = New System.Windows.Forms.Label()
    Me.btnWorkingFolder = New System.Windows.Forms.Button()
    Me.txtWorkingFolder = New System.Windows.Forms.TextBox()
    Me.LstAccpacDB = New System.Windows.Forms.ListBox()
    Me.TabSharedFolder = New System.Windows.Forms.TabPage()
    Me.lblArchives = New System.Windows.Forms.Label()
    Me.lblNumberOfArchives = New System.Windows.Forms.Label()
    Me.txtNumberOfArchives = New System.Windows.Forms.TextBox()
    Me.lblTargetFolder = New System.Windows.Forms.Label()
    Me.chkBackupSharedFolder = New System.Windows.Forms.CheckBox()
    Me.btnTargetFolder = New System.Windows.Forms.Button()
    Me.gpbSharedFolder = New System.Windows.Forms.GroupBox()
    Me.chkRestoreOrgsTable = New System.Windows.Forms.CheckBox()
    Me.btnSharedFolder = New System.Windows.Forms.Button()
    Me.lblSharedFolderSelect = New System.Windows.Forms.Label()
    Me.btnSharedFolder_Add = New System.Windows.Forms.Button()
    Me.btnSharedFolderSelect_Remove = New System.Windows.Forms.Button()
    Me.txtSharedFolderSelect_Add = New System.Windows.Forms.TextBox()
    Me.lstSharedFolderSelect = New System.Windows.Forms.ListBox()
    Me.txtTargetFolder = New System.Windows.Forms.TextBox()
    Me.TabSQLDatabases = New System.Windows.Forms.TabPage()
    Me.LstSqlDB = New System.Windows.Forms.ListBox()
    Me.grpSqlDBTarget = New System.Windows.Forms.GroupBox()
    Me.btnSqlDB_New = New System.Windows.Forms.Button()
    Me.btnSqlDB_Add = New System.Windows.Forms.Button()
    Me.btnSQLDB_Remove = New System.Windows.Forms.Button()
    Me.btnBrowseSQLFile = New System.Windows.Forms.Button()
    Me.txtSQLFile = New System.Windows.Forms.TextBox()
    Me.lblSQLFile = New System.Windows.Forms.Label()
    Me.btnBrowseSQLDevice = New System.Windows.Forms.Button()
    Me.txtSQLDevice = New System.Windows.Forms.TextBox()
    Me.lblSQLDevice = New System.Windows.Forms.Label()
    Me.btnSQLServerSignonTest = New System.Windows.Forms.Button()
    Me.cboSQLDatabaseName = New System.Windows.Forms.ComboBox()
    Me.cboSQLServerName = New System.Windows.Forms.ComboBox()
    Me.lblSQLDatabase = New System.Windows.Forms.Label()
    Me.txtSQLServerPassword = New System.Windows.Forms.TextBox()
    Me.txtSQLServerLoginID = New System.Windows.Forms.TextBox()
    Me.lbSQLPassword = New System.Windows.Forms.Label()
    Me.lbSQLLoginID = New System.Windows.Forms.Label()
    Me.lblSQLServer = New System.Windows.Forms.Label()
    Me.TabIntegrity = New System.Windows.Forms.TabPage()
    Me.lblIntegrityLogs = New System.Windows.Forms.Label()
    Me.lblDaysToKeepIntegrityLogs = New System.Windows.Forms.Label()
    Me.txtDaysToKeepIntegrityLogs = New System.Windows.Forms.TextBox()
    Me.chkDataIntegrity = New System.Windows.Forms.CheckBox()
    Me.gpbIntegrity = New System.Windows.Forms.GroupBox()
    Me.grpFastDBCheckTarget = New System.Windows.Forms.GroupBox()
    Me.cboIntegrityCompany_Add = New System.Windows.Forms.ComboBox()
    Me.grpFastDBCheckCredentials = New System.Windows.Forms.GroupBox()
    Me.lblTargetIntegrityServer = New System.Windows.Forms.Label()
    Me.cboIntegrityServerName = New System.Windows.Forms.ComboBox()
    Me.lblTargetIntegrityLoginID = New System.Windows.Forms.Label()
    Me.txtIntegrityServerLoginID = New System.Windows.Forms.TextBox()
    Me.cboIntegrityDatabaseName = New System.Windows.Forms.ComboBox()
    Me.lblIntegrityDatabase = New System.Windows.Forms.Label()
    Me.btnIntegrityServerSignonTest = New System.Windows.Forms.Button()
    Me.txtIntegrityServerPassword = New System.Windows.Forms.TextBox()
    Me.lblIntegrityServerPassword = New System.Windows.Forms.Label()
    Me.btnIntegrityAccpacDB_New = New System.Windows.Forms.Button()
    Me.chkUseFastDbCheck = New System.Windows.Forms.CheckBox()
    Me.lblIntegrityDB = New System.Windows.Forms.Label()
    Me.btnIntegrityCompany_Add = New System.Windows.Forms.Button()
    Me.btnIntegrityCompany_Remove = New System.Windows.Forms.Button()
    Me.lblIntegrityLogPath = New System.Windows.Forms.Label()
    Me.btnIntegrityLogPath = New System.Windows.Forms.Button()
    Me.txtIntegrityLogPath = New System.Windows.Forms.TextBox()
    Me.lstIntegrityCompany = New System.Windows.Forms.ListBox()
    Me.TabFtp = New System.Windows.Forms.TabPage()
    Me.chkFtpUpload = New System.Windows.Forms.CheckBox()
    Me.gpbFtp = New System.Windows.Forms.GroupBox()
    Me.lblFtpProtocol = New System.Windows.Forms.Label()
    Me.cboFtpProtocol = New System.Windows.Forms.ComboBox()
    Me.chkFtpEnableSSL = New System.Windows.Forms.CheckBox()
    Me.chkKeepDownloadFiles = New System.Windows.Forms.CheckBox()
    Me.chkFtpLeaveFiles = New System.Windows.Forms.CheckBox()
    Me.txtFtpPort = New System.Windows.Forms.TextBox()
    Me.lblFtpPort = New System.Windows.Forms.Label()
    Me.cboFileSizeUOM = New System.Windows.Forms.ComboBox()
    Me.txtFileSize = New System.Windows.Forms.TextBox()
    Me.lblFileSize = New System.Windows.Forms.Label()
    Me.btnFtpTest = New System.Windows.Forms.Button()
    Me.lblFtpDelay1 = New System.Windows.Forms.Label()
    Me.lblFtpRetries1 = New System.Windows.Forms.Label()
    Me.txtFtpDelay = New System.Windows.Forms.TextBox()
    Me.txtFtpMaxDelay = New System.Windows.Forms.TextBox()
    Me.lblFtpDelay = New System.Windows.Forms.Label()
    Me.lblFtpRetries = New System.Windows.Forms.Label()
    Me.txtFtpRemotePath = New System.Windows.Forms.TextBox()
    Me.txtFtpPass = New System.Windows.Forms.TextBox()
    Me.txtFtpID = New System.Windows.Forms.TextBox()
    Me.lblFtpRemotePath = New System.Windows.Forms.Label()
    Me.lblFtpPass = New System.Windows.Forms.Label()
    Me.lblFtpID = New System.Windows.Forms.Label()
    Me.txtFtpServer = New System.Windows.Forms.TextBox()
    Me.lblFtpServer = New System.Windows.Forms.Label()
    Me.TabEmail = New System.Windows.Forms.TabPage()
    Me.chkSendMailTo = New System.Windows.Forms.CheckBox()
    Me.gpbEmail = New System.Windows.Forms.GroupBox()
    Me.chkMailZipAttachedFiles = New System.Windows.Forms.CheckBox()
    Me.txtMailSubject = New System.Windows.Forms.TextBox()
    Me.lblMailSubject = New System.Windows.Forms.Label()
    Me.btnDefaultEmail = New System.Windows.Forms.Button()
    Me.lblSMTPPassword = New System.Windows.Forms.Label()
    Me.txtSMTPPassword = New System.Windows.Forms.TextBox()
    Me.txtSMTPAccountName = New System.Windows.Forms.TextBox()
    Me.lblSMTPAccountName = New System.Windows.Forms.Label()
    Me.chkSmtpEnableSSL = New System.Windows.Forms.CheckBox()
    Me.btnMailTest = New System.Windows.Forms.Button()
    Me.txtSmtpPort = New System.Windows.Forms.TextBox()
    Me.txtMailTo = New System.Windows.Forms.TextBox()
    Me.txtMailFrom = New System.Windows.Forms.TextBox()
    Me.txtSmtpServer = New System.Windows.Forms.TextBox()
    Me.lblSmtpPort = New System.Windows.Forms.Label()
    Me.lblMailFrom = New System.Windows.Forms.Label()
    Me.lblMailTo = New System.Windows.Forms.Label()
    Me.lblSmtpServer = New System.Windows.Forms.Label()
    Me.TabLog = New System.Windows.Forms.TabPage()
    Me.cboLogLevel = New System.Windows.Forms.ComboBox()
    Me.lblLogLevel = New System.Windows.Forms.Label()
    Me.txtLog = New System.Windows.Forms.TextBox()
    Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
    Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.CloseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ArchiveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.UserGuideToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.LicenseInformationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
    Me.LansaTraSoftwareIncHomePageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.btnProcess = New System.Windows.Forms.Button()
    Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
    Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
    Me.btnCancel = New System.Windows.Forms.Button()
    Me.btnStartTaskScheduler = New System.Windows.Forms.Button()
    Me.btnCreateScheduledTask = New System.Windows.Forms.Button()
    Me.TabConfig.SuspendLayout()
    Me.Settings.SuspendLayout()
    Me.grpAccpacSharedFolder.SuspendLayout()
    Me.TabBackupRestore.SuspendLayout()
    Me.grpFastDBToolsTarget.SuspendLayout()
    Me.grpFastDBLoadCredentials.SuspendLayout()
    Me.TabSharedFolder.SuspendLayout()
    Me.gpbSharedFolder.SuspendLayout()
    Me.TabSQLDatabases.SuspendLayout()
    Me.grpSqlDBTarget.SuspendLayout()
    Me.TabIntegrity.SuspendLayout()
    Me.gpbIntegrity.SuspendLayout()
    Me.grpFastDBCheckTarget.SuspendLayout()
    Me.grpFastDBCheckCredentials.SuspendLayout()
    Me.TabFtp.SuspendLayout()
    Me.gpbFtp.SuspendLayout()
    Me.TabEmail.SuspendLayout()
    Me.gpbEmail.SuspendLayout()
    Me.TabLog.SuspendLayout()
    Me.MenuStrip1.SuspendLayout()
    Me.SuspendLayout()
    '
    'btnClose
    '
    Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnClose.Location = New System.Drawing.Point(660, 393)
    Me.btnClose.Name = "btnClose"
    Me.btnClose.Size = New System.Drawing.Size(75, 23)
    Me.btnClose.TabIndex = 6
    Me.btnClose.Text = "&Close"
    Me.btnClose.UseVisualStyleBackColor = True
    '
    'TabConfig
    '
    Me.TabConfig.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.TabConfig.Controls.Add(Me.Settings)
    Me.TabConfig.Controls.Add(Me.TabBackupRestore)
    Me.TabConfig.Controls.Add(Me.TabSharedFolder)
    Me.TabConfig.Controls.Add(Me.TabSQLDatabases)
    Me.TabConfig.Controls.Add(Me.TabIntegrity)
    Me.TabConfig.Controls.Add(Me.TabFtp)
    Me.TabConfig.Controls.Add(Me.TabEmail)
    Me.TabConfig.Controls.Add(Me.TabLog)
    Me.TabConfig.Location = New System.Drawing.Point(12, 27)
    Me.TabConfig.Name = "TabConfig"
    Me.TabConfig.SelectedIndex = 0
    Me.TabConfig.Size = New System.Drawing.Size(723, 362)
    Me.TabConfig.TabIndex = 1
    '
    'Settings
    '
    Me.Settings.Controls.Add(Me.cboAccpacLoginDB)
    Me.Settings.Controls.Add(Me.btnSignOnTest)
    Me.Settings.Controls.Add(Me.lblAccpacLoginDB)
    Me.Settings.Controls.Add(Me.txtAccpacPass)
    Me.Settings.Controls.Add(Me.txtAccpacUser)
    Me.Settings.Controls.Add(Me.lblAccpacPass)
    Me.Settings.Controls.Add(Me.lblAccpacUser)
    Me.Settings.Controls.Add(Me.cboAccpacVersion)
    Me.Settings.Controls.Add(Me.lblAccpacVersion)
    Me.Settings.Controls.Add(Me.txtTaskName)
    Me.Settings.Controls.Add(Me.lblTaskName)
    Me.Settings.Controls.Add(Me.grpAccpacSharedFolder)
    Me.Settings.Controls.Add(Me.cboMyMode)
    Me.Settings.Controls.Add(Me.lblMyMode)
    Me.Settings.Controls.Add(Me.lblSettingsFile)
    Me.Settings.Controls.Add(Me.btnSave)
    Me.Settings.Controls.Add(Me.btnSettingsFile)
    Me.Settings.Controls.Add(Me.txtSettingsFile)
    Me.Settings.Location = New System.Drawing.Point(4, 22)
    Me.Settings.Name = "Settings"
    Me.Settings.Size = New System.Drawing.Size(715, 336)
    Me.Settings.TabIndex = 8
    Me.Settings.Text = "Settings"
    Me.Settings.UseVisualStyleBackColor = True
    '
    'cboAccpacLoginDB
    '
    Me.cboAccpacLoginDB.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cboAccpacLoginDB.FormattingEnabled = True
    Me.cboAccpacLoginDB.Location = New System.Drawing.Point(144, 149)
    Me.cboAccpacLoginDB.MaxDropDownItems = 6
    Me.cboAccpacLoginDB.Name = "cboAccpacLoginDB"
    Me.cboAccpacLoginDB.Size = New System.Drawing.Size(199, 24)
    Me.cboAccpacLoginDB.TabIndex = 15
    '
    'btnSignOnTest
    '
    Me.btnSignOnTest.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnSignOnTest.Location = New System.Drawing.Point(349, 149)
    Me.btnSignOnTest.Name = "btnSignOnTest"
    Me.btnSignOnTest.Size = New System.Drawing.Size(160, 25)
    Me.btnSignOnTest.TabIndex = 16
    Me.btnSignOnTest.Text = "Test Accpac Sign-on"
    Me.btnSignOnTest.UseVisualStyleBackColor = True
    '
    'lblAccpacLoginDB
    '
    Me.lblAccpacLoginDB.AutoSize = True
    Me.lblAccpacLoginDB.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblAccpacLoginDB.Location = New System.Drawing.Point(4, 152)
    Me.lblAccpacLoginDB.Name = "lblAccpacLoginDB"
    Me.lblAccpacLoginDB.Size = New System.Drawing.Size(131, 16)
    Me.lblAccpacLoginDB.TabIndex = 14
    Me.lblAccpacLoginDB.Text = "Sign-on Company ID"
    '
    'txtAccpacPass
    '
    Me.txtAccpacPass.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtAccpacPass.Location = New System.Drawing.Point(427, 121)
    Me.txtAccpacPass.MaxLength = 40
    Me.txtAccpacPass.Name = "txtAccpacPass"
    Me.txtAccpacPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
    Me.txtAccpacPass.Size = New System.Drawing.Size(199, 22)
    Me.txtAccpacPass.TabIndex = 13
    '
    'txtAccpacUser
    '
    Me.txtAccpacUser.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
    Me.txtAccpacUser.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtAccpacUser.Location = New System.Drawing.Point(144, 121)
    Me.txtAccpacUser.MaxLength = 8
    Me.txtAccpacUser.Name = "txtAccpacUser"
    Me.txtAccpacUser.Size = New System.Drawing.Size(199, 22)
    Me.txtAccpacUser.TabIndex = 11
    '
    'lblAccpacPass
    '
    Me.lblAccpacPass.AutoSize = True
    Me.lblAccpacPass.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblAccpacPass.Location = New System.Drawing.Point(349, 124)
    Me.lblAccpacPass.Name = "lblAccpacPass"
    Me.lblAccpacPass.Size = New System.Drawing.Size(68, 16)
    Me.lblAccpacPass.TabIndex = 12
    Me.lblAccpacPass.Text = "Password"
    '
    'lblAccpacUser
    '
    Me.lblAccpacUser.AutoSize = True
    Me.lblAccpacUser.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblAccpacUser.Location = New System.Drawing.Point(4, 124)
    Me.lblAccpacUser.Name = "lblAccpacUser"
    Me.lblAccpacUser.Size = New System.Drawing.Size(89, 16)
    Me.lblAccpacUser.TabIndex = 10
    Me.lblAccpacUser.Text = "Accpac User "
    '
    'cboAccpacVersion
    '
    Me.cboAccpacVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cboAccpacVersion.FormattingEnabled = True
    Me.cboAccpacVersion.Items.AddRange(New Object() {"71A", "70A", "69A", "68A", "67A", "66A", "65A", "64A", "63A", "62A", "61A", "60A", "56A", "55A", "54A"})
    Me.cboAccpacVersion.Location = New System.Drawing.Point(144, 91)
    Me.cboAccpacVersion.Name = "cboAccpacVersion"
    Me.cboAccpacVersion.Size = New System.Drawing.Size(61, 24)
    Me.cboAccpacVersion.TabIndex = 9
    '
    'lblAccpacVersion
    '
    Me.lblAccpacVersion.AutoSize = True
    Me.lblAccpacVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblAccpacVersion.Location = New System.Drawing.Point(4, 94)
    Me.lblAccpacVersion.Name = "lblAccpacVersion"
    Me.lblAccpacVersion.Size = New System.Drawing.Size(103, 16)
    Me.lblAccpacVersion.TabIndex = 8
    Me.lblAccpacVersion.Text = "Accpac Version"
    '
    'txtTaskName
    '
    Me.txtTaskName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtTaskName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtTaskName.Location = New System.Drawing.Point(144, 63)
    Me.txtTaskName.Name = "txtTaskName"
    Me.txtTaskName.Size = New System.Drawing.Size(567, 22)
    Me.txtTaskName.TabIndex = 7
    '
    'lblTaskName
    '
    Me.lblTaskName.AutoSize = True
    Me.lblTaskName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblTaskName.Location = New System.Drawing.Point(4, 66)
    Me.lblTaskName.Name = "lblTaskName"
    Me.lblTaskName.Size = New System.Drawing.Size(79, 16)
    Me.lblTaskName.TabIndex = 6
    Me.lblTaskName.Text = "Task Name"
    '
    'grpAccpacSharedFolder
    '
    Me.grpAccpacSharedFolder.Controls.Add(Me.DriveList)
    Me.grpAccpacSharedFolder.Controls.Add(Me.btnMapDriveTest)
    Me.grpAccpacSharedFolder.Controls.Add(Me.lblSharedDrive)
    Me.grpAccpacSharedFolder.Controls.Add(Me.btnBrowseNetworkFolder)
    Me.grpAccpacSharedFolder.Controls.Add(Me.txtAccpacSharedFolderPath)
    Me.grpAccpacSharedFolder.Controls.Add(Me.lblSharedFolder)
    Me.grpAccpacSharedFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.grpAccpacSharedFolder.Location = New System.Drawing.Point(7, 180)
    Me.grpAccpacSharedFolder.Name = "grpAccpacSharedFolder"
    Me.grpAccpacSharedFolder.Size = New System.Drawing.Size(704, 87)
    Me.grpAccpacSharedFolder.TabIndex = 17
    Me.grpAccpacSharedFolder.TabStop = False
    Me.grpAccpacSharedFolder.Text = "Accpac Shared Folder Drive Map"
    Me.grpAccpacSharedFolder.Visible = False
    '
    'DriveList
    '
    Me.DriveList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.DriveList.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.DriveList.FormattingEnabled = True
    Me.DriveList.Items.AddRange(New Object() {"A:", "B:", "C:", "D:", "E:", "F:", "G:", "H:", "I:", "J:", "K:", "L:", "M:", "N:", "O:", "P:", "Q:", "R:", "S:", "T:", "U:", "V:", "W:", "X:", "Y:", "Z:"})
    Me.DriveList.Location = New System.Drawing.Point(137, LicenseGracePeriod)
    Me.DriveList.Name = "DriveList"
    Me.DriveList.Size = New System.Drawing.Size(51, 24)
    Me.DriveList.TabIndex = 1
    '
    'btnMapDriveTest
    '
    Me.btnMapDriveTest.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnMapDriveTest.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnMapDriveTest.Location = New System.Drawing.Point(620, 59)
    Me.btnMapDriveTest.Name = "btnMapDriveTest"
    Me.btnMapDriveTest.Size = New System.Drawing.Size(78, 23)
    Me.btnMapDriveTest.TabIndex = 5
    Me.btnMapDriveTest.Text = "Map Test"
    Me.btnMapDriveTest.UseVisualStyleBackColor = True
    '
    'lblSharedDrive
    '
    Me.lblSharedDrive.AutoSize = True
    Me.lblSharedDrive.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblSharedDrive.Location = New System.Drawing.Point(6, 34)
    Me.lblSharedDrive.Name = "lblSharedDrive"
    Me.lblSharedDrive.Size = New System.Drawing.Size(87, 16)
    Me.lblSharedDrive.TabIndex = 0
    Me.lblSharedDrive.Text = "Shared Drive"
    '
    'btnBrowseNetworkFolder
    '
    Me.btnBrowseNetworkFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnBrowseNetworkFolder.Location = New System.Drawing.Point(541, 59)
    Me.btnBrowseNetworkFolder.Name = "btnBrowseNetworkFolder"
    Me.btnBrowseNetworkFolder.Size = New System.Drawing.Size(73, 23)
    Me.btnBrowseNetworkFolder.TabIndex = 4
    Me.btnBrowseNetworkFolder.Text = "Browse..."
    Me.btnBrowseNetworkFolder.UseVisualStyleBackColor = True
    '
    'txtAccpacSharedFolderPath
    '
    Me.txtAccpacSharedFolderPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtAccpacSharedFolderPath.Location = New System.Drawing.Point(137, 59)
    Me.txtAccpacSharedFolderPath.Name = "txtAccpacSharedFolderPath"
    Me.txtAccpacSharedFolderPath.Size = New System.Drawing.Size(398, 22)
    Me.txtAccpacSharedFolderPath.TabIndex = 3
    '
    'lblSharedFolder
    '
    Me.lblSharedFolder.AutoSize = True
    Me.lblSharedFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblSharedFolder.Location = New System.Drawing.Point(6, 62)
    Me.lblSharedFolder.Name = "lblSharedFolder"
    Me.lblSharedFolder.Size = New System.Drawing.Size(94, 16)
    Me.lblSharedFolder.TabIndex = 2
    Me.lblSharedFolder.Text = "Shared Folder"
    '
    'cboMyMode
    '
    Me.cboMyMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cboMyMode.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cboMyMode.FormattingEnabled = True
    Me.cboMyMode.Items.AddRange(New Object() {"Backup", "Restore"})
    Me.cboMyMode.Location = New System.Drawing.Point(144, 34)
    Me.cboMyMode.Name = "cboMyMode"
    Me.cboMyMode.Size = New System.Drawing.Size(74, 24)
    Me.cboMyMode.TabIndex = 4
    '
    'lblMyMode
    '
    Me.lblMyMode.AutoSize = True
    Me.lblMyMode.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblMyMode.Location = New System.Drawing.Point(4, 37)
    Me.lblMyMode.Name = "lblMyMode"
    Me.lblMyMode.Size = New System.Drawing.Size(43, 16)
    Me.lblMyMode.TabIndex = 3
    Me.lblMyMode.Text = "Mode"
    '
    'lblSettingsFile
    '
    Me.lblSettingsFile.AutoSize = True
    Me.lblSettingsFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblSettingsFile.Location = New System.Drawing.Point(4, 10)
    Me.lblSettingsFile.Name = "lblSettingsFile"
    Me.lblSettingsFile.Size = New System.Drawing.Size(81, 16)
    Me.lblSettingsFile.TabIndex = 0
    Me.lblSettingsFile.Text = "Settings File"
    '
    'btnSave
    '
    Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnSave.Location = New System.Drawing.Point(633, 35)
    Me.btnSave.Name = "btnSave"
    Me.btnSave.Size = New System.Drawing.Size(78, 23)
    Me.btnSave.TabIndex = 5
    Me.btnSave.Text = "&Save..."
    Me.btnSave.UseVisualStyleBackColor = True
    '
    'btnSettingsFile
    '
    Me.btnSettingsFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnSettingsFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnSettingsFile.Location = New System.Drawing.Point(633, 7)
    Me.btnSettingsFile.Name = "btnSettingsFile"
    Me.btnSettingsFile.Size = New System.Drawing.Size(78, 23)
    Me.btnSettingsFile.TabIndex = 2
    Me.btnSettingsFile.Text = "Open..."
    Me.btnSettingsFile.UseVisualStyleBackColor = True
    '
    'txtSettingsFile
    '
    Me.txtSettingsFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtSettingsFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtSettingsFile.Location = New System.Drawing.Point(144, 7)
    Me.txtSettingsFile.Name = "txtSettingsFile"
    Me.txtSettingsFile.Size = New System.Drawing.Size(483, 22)
    Me.txtSettingsFile.TabIndex = 1
    '
    'TabBackupRestore
    '
    Me.TabBackupRestore.Controls.Add(Me.grpFastDBToolsTarget)
    Me.TabBackupRestore.Controls.Add(Me.lblWorkingFolder)
    Me.TabBackupRestore.Controls.Add(Me.btnWorkingFolder)
    Me.TabBackupRestore.Controls.Add(Me.txtWorkingFolder)
    Me.TabBackupRestore.Controls.Add(Me.LstAccpacDB)
    Me.TabBackupRestore.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.TabBackupRestore.Location = New System.Drawing.Point(4, 22)
    Me.TabBackupRestore.Name = "TabBackupRestore"
    Me.TabBackupRestore.Padding = New System.Windows.Forms.Padding(3)
    Me.TabBackupRestore.Size = New System.Drawing.Size(715, 336)
    Me.TabBackupRestore.TabIndex = 0
    Me.TabBackupRestore.Text = "Backup/Restore"
    Me.TabBackupRestore.UseVisualStyleBackColor = True
    '
    'grpFastDBToolsTarget
    '
    Me.grpFastDBToolsTarget.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.grpFastDBToolsTarget.Controls.Add(Me.cboAccpacDB_add)
    Me.grpFastDBToolsTarget.Controls.Add(Me.grpFastDBLoadCredentials)
    Me.grpFastDBToolsTarget.Controls.Add(Me.btnAccpacDB_New)
    Me.grpFastDBToolsTarget.Controls.Add(Me.chkUseFastDbTools)
    Me.grpFastDBToolsTarget.Controls.Add(Me.lblAccpacDB)
    Me.grpFastDBToolsTarget.Controls.Add(Me.btnAccpacDB_Add)
    Me.grpFastDBToolsTarget.Controls.Add(Me.btnAccpacDB_Remove)
    Me.grpFastDBToolsTarget.Location = New System.Drawing.Point(224, 31)
    Me.grpFastDBToolsTarget.Name = "grpFastDBToolsTarget"
    Me.grpFastDBToolsTarget.Size = New System.Drawing.Size(483, 295)
    Me.grpFastDBToolsTarget.TabIndex = 4
    Me.grpFastDBToolsTarget.TabStop = False
    '
    'cboAccpacDB_add
    '
    Me.cboAccpacDB_add.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cboAccpacDB_add.FormattingEnabled = True
    Me.cboAccpacDB_add.Location = New System.Drawing.Point(121, 13)
    Me.cboAccpacDB_add.MaxLength = 6
    Me.cboAccpacDB_add.Name = "cboAccpacDB_add"
    Me.cboAccpacDB_add.Size = New System.Drawing.Size(258, 24)
    Me.cboAccpacDB_add.TabIndex = 1
    '
    'grpFastDBLoadCredentials
    '
    Me.grpFastDBLoadCredentials.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.grpFastDBLoadCredentials.Controls.Add(Me.cboAccpacDBRestoreAs)
    Me.grpFastDBLoadCredentials.Controls.Add(Me.lblAccpacRestoreAsDB)
    Me.grpFastDBLoadCredentials.Controls.Add(Me.lblTargetServer)
    Me.grpFastDBLoadCredentials.Controls.Add(Me.cboServerName)
    Me.grpFastDBLoadCredentials.Controls.Add(Me.lblTargetLoginID)
    Me.grpFastDBLoadCredentials.Controls.Add(Me.txtServerLoginID)
    Me.grpFastDBLoadCredentials.Controls.Add(Me.cboDatabaseName)
    Me.grpFastDBLoadCredentials.Controls.Add(Me.lblDatabase)
    Me.grpFastDBLoadCredentials.Controls.Add(Me.btnServerSignonTest)
    Me.grpFastDBLoadCredentials.Controls.Add(Me.txtServerPassword)
    Me.grpFastDBLoadCredentials.Controls.Add(Me.lbPassword)
    Me.grpFastDBLoadCredentials.Location = New System.Drawing.Point(7, 96)
    Me.grpFastDBLoadCredentials.Name = "grpFastDBLoadCredentials"
    Me.grpFastDBLoadCredentials.Size = New System.Drawing.Size(470, 162)
    Me.grpFastDBLoadCredentials.TabIndex = 3
    Me.grpFastDBLoadCredentials.TabStop = False
    '
    'cboAccpacDBRestoreAs
    '
    Me.cboAccpacDBRestoreAs.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cboAccpacDBRestoreAs.FormattingEnabled = True
    Me.cboAccpacDBRestoreAs.Location = New System.Drawing.Point(122, 133)
    Me.cboAccpacDBRestoreAs.MaxLength = 6
    Me.cboAccpacDBRestoreAs.Name = "cboAccpacDBRestoreAs"
    Me.cboAccpacDBRestoreAs.Size = New System.Drawing.Size(258, 24)
    Me.cboAccpacDBRestoreAs.TabIndex = 10
    '
    'lblAccpacRestoreAsDB
    '
    Me.lblAccpacRestoreAsDB.AutoSize = True
    Me.lblAccpacRestoreAsDB.Location = New System.Drawing.Point(6, 136)
    Me.lblAccpacRestoreAsDB.Name = "lblAccpacRestoreAsDB"
    Me.lblAccpacRestoreAsDB.Size = New System.Drawing.Size(84, 16)
    Me.lblAccpacRestoreAsDB.TabIndex = 9
    Me.lblAccpacRestoreAsDB.Text = "Database ID"
    '
    'lblTargetServer
    '
    Me.lblTargetServer.AutoSize = True
    Me.lblTargetServer.Location = New System.Drawing.Point(6, 19)
    Me.lblTargetServer.Name = "lblTargetServer"
    Me.lblTargetServer.Size = New System.Drawing.Size(113, 16)
    Me.lblTargetServer.TabIndex = 0
    Me.lblTargetServer.Text = "Server [\Instance]"
    Me.lblTargetServer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'cboServerName
    '
    Me.cboServerName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cboServerName.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
    Me.cboServerName.FormattingEnabled = True
    Me.cboServerName.Location = New System.Drawing.Point(122, 16)
    Me.cboServerName.Name = "cboServerName"
    Me.cboServerName.Size = New System.Drawing.Size(341, 24)
    Me.cboServerName.Sorted = True
    Me.cboServerName.TabIndex = 1
    '
    'lblTargetLoginID
    '
    Me.lblTargetLoginID.AutoSize = True
    Me.lblTargetLoginID.Location = New System.Drawing.Point(6, 48)
    Me.lblTargetLoginID.Name = "lblTargetLoginID"
    Me.lblTargetLoginID.Size = New System.Drawing.Size(57, 16)
    Me.lblTargetLoginID.TabIndex = 2
    Me.lblTargetLoginID.Text = "Login ID"
    Me.lblTargetLoginID.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'txtServerLoginID
    '
    Me.txtServerLoginID.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtServerLoginID.Location = New System.Drawing.Point(122, 46)
    Me.txtServerLoginID.Name = "txtServerLoginID"
    Me.txtServerLoginID.Size = New System.Drawing.Size(199, 22)
    Me.txtServerLoginID.TabIndex = 3
    '
    'cboDatabaseName
    '
    Me.cboDatabaseName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cboDatabaseName.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
    Me.cboDatabaseName.FormattingEnabled = True
    Me.cboDatabaseName.ItemHeight = 16
    Me.cboDatabaseName.Location = New System.Drawing.Point(122, 103)
    Me.cboDatabaseName.Name = "cboDatabaseName"
    Me.cboDatabaseName.Size = New System.Drawing.Size(199, 24)
    Me.cboDatabaseName.Sorted = True
    Me.cboDatabaseName.TabIndex = 7
    '
    'lblDatabase
    '
    Me.lblDatabase.AutoSize = True
    Me.lblDatabase.Location = New System.Drawing.Point(6, 106)
    Me.lblDatabase.Name = "lblDatabase"
    Me.lblDatabase.Size = New System.Drawing.Size(108, 16)
    Me.lblDatabase.TabIndex = 6
    Me.lblDatabase.Text = "Database Name"
    Me.lblDatabase.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'btnServerSignonTest
    '
    Me.btnServerSignonTest.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnServerSignonTest.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnServerSignonTest.Location = New System.Drawing.Point(327, 44)
    Me.btnServerSignonTest.Name = "btnServerSignonTest"
    Me.btnServerSignonTest.Size = New System.Drawing.Size(136, 25)
    Me.btnServerSignonTest.TabIndex = 8
    Me.btnServerSignonTest.Text = "Test Server Sign-on"
    Me.btnServerSignonTest.UseVisualStyleBackColor = True
    '
    'txtServerPassword
    '
    Me.txtServerPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtServerPassword.Location = New System.Drawing.Point(122, 75)
    Me.txtServerPassword.Name = "txtServerPassword"
    Me.txtServerPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
    Me.txtServerPassword.Size = New System.Drawing.Size(199, 22)
    Me.txtServerPassword.TabIndex = 5
    '
    'lbPassword
    '
    Me.lbPassword.AutoSize = True
    Me.lbPassword.Location = New System.Drawing.Point(6, 78)
    Me.lbPassword.Name = "lbPassword"
    Me.lbPassword.Size = New System.Drawing.Size(68, 16)
    Me.lbPassword.TabIndex = 4
    Me.lbPassword.Text = "Password"
    Me.lbPassword.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'btnAccpacDB_New
    '
    Me.btnAccpacDB_New.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnAccpacDB_New.Location = New System.Drawing.Point(385, 73)
    Me.btnAccpacDB_New.Name = "btnAccpacDB_New"
    Me.btnAccpacDB_New.Size = New System.Drawing.Size(91, 23)
    Me.btnAccpacDB_New.TabIndex = 6
    Me.btnAccpacDB_New.Text = "New"
    Me.btnAccpacDB_New.UseVisualStyleBackColor = True
    '
    'chkUseFastDbTools
    '
    Me.chkUseFastDbTools.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.chkUseFastDbTools.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkUseFastDbTools.Location = New System.Drawing.Point(7, 74)
    Me.chkUseFastDbTools.Name = "chkUseFastDbTools"
    Me.chkUseFastDbTools.Size = New System.Drawing.Size(372, 20)
    Me.chkUseFastDbTools.TabIndex = 2
    Me.chkUseFastDbTools.Text = "Backup/Restore Using Fast DB Tools"
    Me.chkUseFastDbTools.UseVisualStyleBackColor = True
    '
    'lblAccpacDB
    '
    Me.lblAccpacDB.AutoSize = True
    Me.lblAccpacDB.Location = New System.Drawing.Point(4, 18)
    Me.lblAccpacDB.Name = "lblAccpacDB"
    Me.lblAccpacDB.Size = New System.Drawing.Size(95, 16)
    Me.lblAccpacDB.TabIndex = 0
    Me.lblAccpacDB.Text = "Dataset Name"
    '
    'btnAccpacDB_Add
    '
    Me.btnAccpacDB_Add.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnAccpacDB_Add.Location = New System.Drawing.Point(385, 13)
    Me.btnAccpacDB_Add.Name = "btnAccpacDB_Add"
    Me.btnAccpacDB_Add.Size = New System.Drawing.Size(91, 23)
    Me.btnAccpacDB_Add.TabIndex = 4
    Me.btnAccpacDB_Add.Text = "Add/Update"
    Me.btnAccpacDB_Add.UseVisualStyleBackColor = True
    '
    'btnAccpacDB_Remove
    '
    Me.btnAccpacDB_Remove.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnAccpacDB_Remove.Location = New System.Drawing.Point(385, 44)
    Me.btnAccpacDB_Remove.Name = "btnAccpacDB_Remove"
    Me.btnAccpacDB_Remove.Size = New System.Drawing.Size(91, 23)
    Me.btnAccpacDB_Remove.TabIndex = 5
    Me.btnAccpacDB_Remove.Text = "Remove"
    Me.btnAccpacDB_Remove.UseVisualStyleBackColor = True
    '
    'lblWorkingFolder
    '
    Me.lblWorkingFolder.AutoSize = True
    Me.lblWorkingFolder.Location = New System.Drawing.Point(3, 8)
    Me.lblWorkingFolder.Name = "lblWorkingFolder"
    Me.lblWorkingFolder.Size = New System.Drawing.Size(100, 16)
    Me.lblWorkingFolder.TabIndex = 0
    Me.lblWorkingFolder.Text = "Working Folder"
    '
    'btnWorkingFolder
    '
    Me.btnWorkingFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnWorkingFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnWorkingFolder.Location = New System.Drawing.Point(609, 6)
    Me.btnWorkingFolder.Name = "btnWorkingFolder"
    Me.btnWorkingFolder.Size = New System.Drawing.Size(91, 23)
    Me.btnWorkingFolder.TabIndex = 2
    Me.btnWorkingFolder.Text = "Browse..."
    Me.btnWorkingFolder.UseVisualStyleBackColor = True
    '
    'txtWorkingFolder
    '
    Me.txtWorkingFolder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtWorkingFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtWorkingFolder.Location = New System.Drawing.Point(109, 6)
    Me.txtWorkingFolder.Name = "txtWorkingFolder"
    Me.txtWorkingFolder.Size = New System.Drawing.Size(494, 22)
    Me.txtWorkingFolder.TabIndex = 1
    '
    'LstAccpacDB
    '
    Me.LstAccpacDB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.LstAccpacDB.FormattingEnabled = True
    Me.LstAccpacDB.IntegralHeight = False
    Me.LstAccpacDB.ItemHeight = 16
    Me.LstAccpacDB.Location = New System.Drawing.Point(6, 38)
    Me.LstAccpacDB.Name = "LstAccpacDB"
    Me.LstAccpacDB.Size = New System.Drawing.Size(212, 288)
    Me.LstAccpacDB.TabIndex = 3
    '
    'TabSharedFolder
    '
    Me.TabSharedFolder.Controls.Add(Me.lblArchives)
    Me.TabSharedFolder.Controls.Add(Me.lblNumberOfArchives)
    Me.TabSharedFolder.Controls.Add(Me.txtNumberOfArchives)
    Me.TabSharedFolder.Controls.Add(Me.lblTargetFolder)
    Me.TabSharedFolder.Controls.Add(Me.chkBackupSharedFolder)
    Me.TabSharedFolder.Controls.Add(Me.btnTargetFolder)
    Me.TabSharedFolder.Controls.Add(Me.gpbSharedFolder)
    Me.TabSharedFolder.Controls.Add(Me.txtTargetFolder)
    Me.TabSharedFolder.Location = New System.Drawing.Point(4, 22)
    Me.TabSharedFolder.Name = "TabSharedFolder"
    Me.TabSharedFolder.Size = New System.Drawing.Size(715, 336)
    Me.TabSharedFolder.TabIndex = 6
    Me.TabSharedFolder.Text = "Shared Folder"
    Me.TabSharedFolder.UseVisualStyleBackColor = True
    '
    'lblArchives
    '
    Me.lblArchives.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.lblArchives.AutoSize = True
    Me.lblArchives.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblArchives.Location = New System.Drawing.Point(241, 254)
    Me.lblArchives.Name = "lblArchives"
    Me.lblArchives.Size = New System.Drawing.Size(54, 16)
    Me.lblArchives.TabIndex = 7
    Me.lblArchives.Text = "(1 - 999)"
    '
    'lblNumberOfArchives
    '
    Me.lblNumberOfArchives.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.lblNumberOfArchives.AutoSize = True
    Me.lblNumberOfArchives.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblNumberOfArchives.Location = New System.Drawing.Point(0, 254)
    Me.lblNumberOfArchives.Name = "lblNumberOfArchives"
    Me.lblNumberOfArchives.Size = New System.Drawing.Size(174, 16)
    Me.lblNumberOfArchives.TabIndex = 5
    Me.lblNumberOfArchives.Text = "Number of Archives to Keep"
    '
    'txtNumberOfArchives
    '
    Me.txtNumberOfArchives.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.txtNumberOfArchives.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtNumberOfArchives.Location = New System.Drawing.Point(180, 251)
    Me.txtNumberOfArchives.MaxLength = 3
    Me.txtNumberOfArchives.Name = "txtNumberOfArchives"
    Me.txtNumberOfArchives.Size = New System.Drawing.Size(55, 22)
    Me.txtNumberOfArchives.TabIndex = 6
    '
    'lblTargetFolder
    '
    Me.lblTargetFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.lblTargetFolder.AutoSize = True
    Me.lblTargetFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblTargetFolder.Location = New System.Drawing.Point(0, 204)
    Me.lblTargetFolder.Name = "lblTargetFolder"
    Me.lblTargetFolder.Size = New System.Drawing.Size(282, 16)
    Me.lblTargetFolder.TabIndex = 2
    Me.lblTargetFolder.Text = "Archive dbDump Files and Shared Folders To"
    '
    'chkBackupSharedFolder
    '
    Me.chkBackupSharedFolder.AutoSize = True
    Me.chkBackupSharedFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkBackupSharedFolder.Location = New System.Drawing.Point(3, 8)
    Me.chkBackupSharedFolder.Name = "chkBackupSharedFolder"
    Me.chkBackupSharedFolder.Size = New System.Drawing.Size(162, 20)
    Me.chkBackupSharedFolder.TabIndex = 0
    Me.chkBackupSharedFolder.Text = "Backup Shared Folder"
    Me.chkBackupSharedFolder.UseVisualStyleBackColor = True
    '
    'btnTargetFolder
    '
    Me.btnTargetFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnTargetFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnTargetFolder.Location = New System.Drawing.Point(626, 222)
    Me.btnTargetFolder.Name = "btnTargetFolder"
    Me.btnTargetFolder.Size = New System.Drawing.Size(80, 23)
    Me.btnTargetFolder.TabIndex = 4
    Me.btnTargetFolder.Text = "Browse..."
    Me.btnTargetFolder.UseVisualStyleBackColor = True
    '
    'gpbSharedFolder
    '
    Me.gpbSharedFolder.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.gpbSharedFolder.Controls.Add(Me.chkRestoreOrgsTable)
    Me.gpbSharedFolder.Controls.Add(Me.btnSharedFolder)
    Me.gpbSharedFolder.Controls.Add(Me.lblSharedFolderSelect)
    Me.gpbSharedFolder.Controls.Add(Me.btnSharedFolder_Add)
    Me.gpbSharedFolder.Controls.Add(Me.btnSharedFolderSelect_Remove)
    Me.gpbSharedFolder.Controls.Add(Me.txtSharedFolderSelect_Add)
    Me.gpbSharedFolder.Controls.Add(Me.lstSharedFolderSelect)
    Me.gpbSharedFolder.Enabled = False
    Me.gpbSharedFolder.Location = New System.Drawing.Point(3, 34)
    Me.gpbSharedFolder.Name = "gpbSharedFolder"
    Me.gpbSharedFolder.Size = New System.Drawing.Size(709, 165)
    Me.gpbSharedFolder.TabIndex = 1
    Me.gpbSharedFolder.TabStop = False
    '
    'chkRestoreOrgsTable
    '
    Me.chkRestoreOrgsTable.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.chkRestoreOrgsTable.AutoSize = True
    Me.chkRestoreOrgsTable.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkRestoreOrgsTable.Location = New System.Drawing.Point(15, 140)
    Me.chkRestoreOrgsTable.Name = "chkRestoreOrgsTable"
    Me.chkRestoreOrgsTable.Size = New System.Drawing.Size(244, 20)
    Me.chkRestoreOrgsTable.TabIndex = 6
    Me.chkRestoreOrgsTable.Text = "Restore Database Setup Information"
    Me.chkRestoreOrgsTable.UseVisualStyleBackColor = True
    '
    'btnSharedFolder
    '
    Me.btnSharedFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnSharedFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnSharedFolder.Location = New System.Drawing.Point(623, 114)
    Me.btnSharedFolder.Name = "btnSharedFolder"
    Me.btnSharedFolder.Size = New System.Drawing.Size(80, 23)
    Me.btnSharedFolder.TabIndex = 5
    Me.btnSharedFolder.Text = "Browse..."
    Me.btnSharedFolder.UseVisualStyleBackColor = True
    '
    'lblSharedFolderSelect
    '
    Me.lblSharedFolderSelect.AutoSize = True
    Me.lblSharedFolderSelect.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblSharedFolderSelect.Location = New System.Drawing.Point(12, 16)
    Me.lblSharedFolderSelect.Name = "lblSharedFolderSelect"
    Me.lblSharedFolderSelect.Size = New System.Drawing.Size(150, 16)
    Me.lblSharedFolderSelect.TabIndex = 0
    Me.lblSharedFolderSelect.Text = "Accpac Shared Folders"
    '
    'btnSharedFolder_Add
    '
    Me.btnSharedFolder_Add.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnSharedFolder_Add.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnSharedFolder_Add.Location = New System.Drawing.Point(537, 114)
    Me.btnSharedFolder_Add.Name = "btnSharedFolder_Add"
    Me.btnSharedFolder_Add.Size = New System.Drawing.Size(80, 23)
    Me.btnSharedFolder_Add.TabIndex = 4
    Me.btnSharedFolder_Add.Text = "Add"
    Me.btnSharedFolder_Add.UseVisualStyleBackColor = True
    '
    'btnSharedFolderSelect_Remove
    '
    Me.btnSharedFolderSelect_Remove.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnSharedFolderSelect_Remove.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnSharedFolderSelect_Remove.Location = New System.Drawing.Point(537, 85)
    Me.btnSharedFolderSelect_Remove.Name = "btnSharedFolderSelect_Remove"
    Me.btnSharedFolderSelect_Remove.Size = New System.Drawing.Size(80, 23)
    Me.btnSharedFolderSelect_Remove.TabIndex = 2
    Me.btnSharedFolderSelect_Remove.Text = "Remove"
    Me.btnSharedFolderSelect_Remove.UseVisualStyleBackColor = True
    '
    'txtSharedFolderSelect_Add
    '
    Me.txtSharedFolderSelect_Add.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtSharedFolderSelect_Add.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtSharedFolderSelect_Add.Location = New System.Drawing.Point(15, 114)
    Me.txtSharedFolderSelect_Add.Name = "txtSharedFolderSelect_Add"
    Me.txtSharedFolderSelect_Add.Size = New System.Drawing.Size(516, 22)
    Me.txtSharedFolderSelect_Add.TabIndex = 3
    '
    'lstSharedFolderSelect
    '
    Me.lstSharedFolderSelect.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lstSharedFolderSelect.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lstSharedFolderSelect.FormattingEnabled = True
    Me.lstSharedFolderSelect.IntegralHeight = False
    Me.lstSharedFolderSelect.ItemHeight = 16
    Me.lstSharedFolderSelect.Location = New System.Drawing.Point(15, 38)
    Me.lstSharedFolderSelect.Name = "lstSharedFolderSelect"
    Me.lstSharedFolderSelect.Size = New System.Drawing.Size(516, 70)
    Me.lstSharedFolderSelect.TabIndex = 1
    '
    'txtTargetFolder
    '
    Me.txtTargetFolder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtTargetFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtTargetFolder.Location = New System.Drawing.Point(3, 223)
    Me.txtTargetFolder.Name = "txtTargetFolder"
    Me.txtTargetFolder.Size = New System.Drawing.Size(617, 22)
    Me.txtTargetFolder.TabIndex = 3
    '
    'TabSQLDatabases
    '
    Me.TabSQLDatabases.Controls.Add(Me.LstSqlDB)
    Me.TabSQLDatabases.Controls.Add(Me.grpSqlDBTarget)
    Me.TabSQLDatabases.Location = New System.Drawing.Point(4, 22)
    Me.TabSQLDatabases.Name = "TabSQLDatabases"
    Me.TabSQLDatabases.Size = New System.Drawing.Size(715, 336)
    Me.TabSQLDatabases.TabIndex = 10
    Me.TabSQLDatabases.Text = "Backup/Restore MSSQL Databases"
    Me.TabSQLDatabases.UseVisualStyleBackColor = True
    '
    'LstSqlDB
    '
    Me.LstSqlDB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.LstSqlDB.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.LstSqlDB.FormattingEnabled = True
    Me.LstSqlDB.IntegralHeight = False
    Me.LstSqlDB.ItemHeight = 16
    Me.LstSqlDB.Location = New System.Drawing.Point(3, 10)
    Me.LstSqlDB.Name = "LstSqlDB"
    Me.LstSqlDB.Size = New System.Drawing.Size(212, 323)
    Me.LstSqlDB.TabIndex = 0
    '
    'grpSqlDBTarget
    '
    Me.grpSqlDBTarget.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.grpSqlDBTarget.Controls.Add(Me.btnSqlDB_New)
    Me.grpSqlDBTarget.Controls.Add(Me.btnSqlDB_Add)
    Me.grpSqlDBTarget.Controls.Add(Me.btnSQLDB_Remove)
    Me.grpSqlDBTarget.Controls.Add(Me.btnBrowseSQLFile)
    Me.grpSqlDBTarget.Controls.Add(Me.txtSQLFile)
    Me.grpSqlDBTarget.Controls.Add(Me.lblSQLFile)
    Me.grpSqlDBTarget.Controls.Add(Me.btnBrowseSQLDevice)
    Me.grpSqlDBTarget.Controls.Add(Me.txtSQLDevice)
    Me.grpSqlDBTarget.Controls.Add(Me.lblSQLDevice)
    Me.grpSqlDBTarget.Controls.Add(Me.btnSQLServerSignonTest)
    Me.grpSqlDBTarget.Controls.Add(Me.cboSQLDatabaseName)
    Me.grpSqlDBTarget.Controls.Add(Me.cboSQLServerName)
    Me.grpSqlDBTarget.Controls.Add(Me.lblSQLDatabase)
    Me.grpSqlDBTarget.Controls.Add(Me.txtSQLServerPassword)
    Me.grpSqlDBTarget.Controls.Add(Me.txtSQLServerLoginID)
    Me.grpSqlDBTarget.Controls.Add(Me.lbSQLPassword)
    Me.grpSqlDBTarget.Controls.Add(Me.lbSQLLoginID)
    Me.grpSqlDBTarget.Controls.Add(Me.lblSQLServer)
    Me.grpSqlDBTarget.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.grpSqlDBTarget.Location = New System.Drawing.Point(224, 3)
    Me.grpSqlDBTarget.Name = "grpSqlDBTarget"
    Me.grpSqlDBTarget.Size = New System.Drawing.Size(483, 222)
    Me.grpSqlDBTarget.TabIndex = 1
    Me.grpSqlDBTarget.TabStop = False
    '
    'btnSqlDB_New
    '
    Me.btnSqlDB_New.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnSqlDB_New.Location = New System.Drawing.Point(309, 192)
    Me.btnSqlDB_New.Name = "btnSqlDB_New"
    Me.btnSqlDB_New.Size = New System.Drawing.Size(82, 23)
    Me.btnSqlDB_New.TabIndex = 16
    Me.btnSqlDB_New.Text = "New"
    Me.btnSqlDB_New.UseVisualStyleBackColor = True
    '
    'btnSqlDB_Add
    '
    Me.btnSqlDB_Add.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnSqlDB_Add.Location = New System.Drawing.Point(123, 192)
    Me.btnSqlDB_Add.Name = "btnSqlDB_Add"
    Me.btnSqlDB_Add.Size = New System.Drawing.Size(91, 23)
    Me.btnSqlDB_Add.TabIndex = 14
    Me.btnSqlDB_Add.Text = "Add/Update"
    Me.btnSqlDB_Add.UseVisualStyleBackColor = True
    '
    'btnSQLDB_Remove
    '
    Me.btnSQLDB_Remove.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnSQLDB_Remove.Location = New System.Drawing.Point(219, 192)
    Me.btnSQLDB_Remove.Name = "btnSQLDB_Remove"
    Me.btnSQLDB_Remove.Size = New System.Drawing.Size(83, 23)
    Me.btnSQLDB_Remove.TabIndex = 15
    Me.btnSQLDB_Remove.Text = "Remove"
    Me.btnSQLDB_Remove.UseVisualStyleBackColor = True
    '
    'btnBrowseSQLFile
    '
    Me.btnBrowseSQLFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnBrowseSQLFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnBrowseSQLFile.Location = New System.Drawing.Point(397, 163)
    Me.btnBrowseSQLFile.Name = "btnBrowseSQLFile"
    Me.btnBrowseSQLFile.Size = New System.Drawing.Size(80, 25)
    Me.btnBrowseSQLFile.TabIndex = 13
    Me.btnBrowseSQLFile.Text = "Browse"
    Me.btnBrowseSQLFile.UseVisualStyleBackColor = True
    '
    'txtSQLFile
    '
    Me.txtSQLFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtSQLFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtSQLFile.Location = New System.Drawing.Point(123, 164)
    Me.txtSQLFile.Name = "txtSQLFile"
    Me.txtSQLFile.Size = New System.Drawing.Size(268, 22)
    Me.txtSQLFile.TabIndex = 12
    '
    'lblSQLFile
    '
    Me.lblSQLFile.AutoSize = True
    Me.lblSQLFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblSQLFile.Location = New System.Drawing.Point(6, 168)
    Me.lblSQLFile.Name = "lblSQLFile"
    Me.lblSQLFile.Size = New System.Drawing.Size(60, 16)
    Me.lblSQLFile.TabIndex = 11
    Me.lblSQLFile.Text = "File Path"
    Me.lblSQLFile.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'btnBrowseSQLDevice
    '
    Me.btnBrowseSQLDevice.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnBrowseSQLDevice.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnBrowseSQLDevice.Location = New System.Drawing.Point(397, 135)
    Me.btnBrowseSQLDevice.Name = "btnBrowseSQLDevice"
    Me.btnBrowseSQLDevice.Size = New System.Drawing.Size(80, 25)
    Me.btnBrowseSQLDevice.TabIndex = 10
    Me.btnBrowseSQLDevice.Text = "Browse"
    Me.btnBrowseSQLDevice.UseVisualStyleBackColor = True
    '
    'txtSQLDevice
    '
    Me.txtSQLDevice.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtSQLDevice.Enabled = False
    Me.txtSQLDevice.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtSQLDevice.Location = New System.Drawing.Point(123, 136)
    Me.txtSQLDevice.Name = "txtSQLDevice"
    Me.txtSQLDevice.Size = New System.Drawing.Size(268, 22)
    Me.txtSQLDevice.TabIndex = 9
    '
    'lblSQLDevice
    '
    Me.lblSQLDevice.AutoSize = True
    Me.lblSQLDevice.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblSQLDevice.Location = New System.Drawing.Point(6, 139)
    Me.lblSQLDevice.Name = "lblSQLDevice"
    Me.lblSQLDevice.Size = New System.Drawing.Size(76, 16)
    Me.lblSQLDevice.TabIndex = 8
    Me.lblSQLDevice.Text = "File Device"
    Me.lblSQLDevice.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'btnSQLServerSignonTest
    '
    Me.btnSQLServerSignonTest.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnSQLServerSignonTest.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnSQLServerSignonTest.Location = New System.Drawing.Point(340, 104)
    Me.btnSQLServerSignonTest.Name = "btnSQLServerSignonTest"
    Me.btnSQLServerSignonTest.Size = New System.Drawing.Size(137, 25)
    Me.btnSQLServerSignonTest.TabIndex = 17
    Me.btnSQLServerSignonTest.Text = "Test Server Sign-on"
    Me.btnSQLServerSignonTest.UseVisualStyleBackColor = True
    '
    'cboSQLDatabaseName
    '
    Me.cboSQLDatabaseName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cboSQLDatabaseName.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
    Me.cboSQLDatabaseName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cboSQLDatabaseName.FormattingEnabled = True
    Me.cboSQLDatabaseName.ItemHeight = 16
    Me.cboSQLDatabaseName.Location = New System.Drawing.Point(123, 106)
    Me.cboSQLDatabaseName.Name = "cboSQLDatabaseName"
    Me.cboSQLDatabaseName.Size = New System.Drawing.Size(211, 24)
    Me.cboSQLDatabaseName.Sorted = True
    Me.cboSQLDatabaseName.TabIndex = 7
    '
    'cboSQLServerName
    '
    Me.cboSQLServerName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cboSQLServerName.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
    Me.cboSQLServerName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cboSQLServerName.FormattingEnabled = True
    Me.cboSQLServerName.Location = New System.Drawing.Point(123, 21)
    Me.cboSQLServerName.Name = "cboSQLServerName"
    Me.cboSQLServerName.Size = New System.Drawing.Size(354, 24)
    Me.cboSQLServerName.Sorted = True
    Me.cboSQLServerName.TabIndex = 1
    '
    'lblSQLDatabase
    '
    Me.lblSQLDatabase.AutoSize = True
    Me.lblSQLDatabase.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblSQLDatabase.Location = New System.Drawing.Point(4, 110)
    Me.lblSQLDatabase.Name = "lblSQLDatabase"
    Me.lblSQLDatabase.Size = New System.Drawing.Size(108, 16)
    Me.lblSQLDatabase.TabIndex = 6
    Me.lblSQLDatabase.Text = "Database Name"
    Me.lblSQLDatabase.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'txtSQLServerPassword
    '
    Me.txtSQLServerPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtSQLServerPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtSQLServerPassword.Location = New System.Drawing.Point(123, 79)
    Me.txtSQLServerPassword.Name = "txtSQLServerPassword"
    Me.txtSQLServerPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
    Me.txtSQLServerPassword.Size = New System.Drawing.Size(354, 22)
    Me.txtSQLServerPassword.TabIndex = 5
    '
    'txtSQLServerLoginID
    '
    Me.txtSQLServerLoginID.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtSQLServerLoginID.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtSQLServerLoginID.Location = New System.Drawing.Point(123, 51)
    Me.txtSQLServerLoginID.Name = "txtSQLServerLoginID"
    Me.txtSQLServerLoginID.Size = New System.Drawing.Size(354, 22)
    Me.txtSQLServerLoginID.TabIndex = 3
    '
    'lbSQLPassword
    '
    Me.lbSQLPassword.AutoSize = True
    Me.lbSQLPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lbSQLPassword.Location = New System.Drawing.Point(4, 82)
    Me.lbSQLPassword.Name = "lbSQLPassword"
    Me.lbSQLPassword.Size = New System.Drawing.Size(68, 16)
    Me.lbSQLPassword.TabIndex = 4
    Me.lbSQLPassword.Text = "Password"
    Me.lbSQLPassword.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lbSQLLoginID
    '
    Me.lbSQLLoginID.AutoSize = True
    Me.lbSQLLoginID.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lbSQLLoginID.Location = New System.Drawing.Point(4, 54)
    Me.lbSQLLoginID.Name = "lbSQLLoginID"
    Me.lbSQLLoginID.Size = New System.Drawing.Size(57, 16)
    Me.lbSQLLoginID.TabIndex = 2
    Me.lbSQLLoginID.Text = "Login ID"
    Me.lbSQLLoginID.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lblSQLServer
    '
    Me.lblSQLServer.AutoSize = True
    Me.lblSQLServer.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblSQLServer.Location = New System.Drawing.Point(4, 24)
    Me.lblSQLServer.Name = "lblSQLServer"
    Me.lblSQLServer.Size = New System.Drawing.Size(113, 16)
    Me.lblSQLServer.TabIndex = 0
    Me.lblSQLServer.Text = "Server [\Instance]"
    Me.lblSQLServer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'TabIntegrity
    '
    Me.TabIntegrity.Controls.Add(Me.lblIntegrityLogs)
    Me.TabIntegrity.Controls.Add(Me.lblDaysToKeepIntegrityLogs)
    Me.TabIntegrity.Controls.Add(Me.txtDaysToKeepIntegrityLogs)
    Me.TabIntegrity.Controls.Add(Me.chkDataIntegrity)
    Me.TabIntegrity.Controls.Add(Me.gpbIntegrity)
    Me.TabIntegrity.Location = New System.Drawing.Point(4, 22)
    Me.TabIntegrity.Name = "TabIntegrity"
    Me.TabIntegrity.Padding = New System.Windows.Forms.Padding(3)
    Me.TabIntegrity.Size = New System.Drawing.Size(715, 336)
    Me.TabIntegrity.TabIndex = 3
    Me.TabIntegrity.Text = "Integrity Check"
    Me.TabIntegrity.UseVisualStyleBackColor = True
    '
    'lblIntegrityLogs
    '
    Me.lblIntegrityLogs.AutoSize = True
    Me.lblIntegrityLogs.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblIntegrityLogs.Location = New System.Drawing.Point(558, 12)
    Me.lblIntegrityLogs.Name = "lblIntegrityLogs"
    Me.lblIntegrityLogs.Size = New System.Drawing.Size(151, 16)
    Me.lblIntegrityLogs.TabIndex = 3
    Me.lblIntegrityLogs.Text = "(0 - 999, 0 for Indefinitely)"
    '
    'lblDaysToKeepIntegrityLogs
    '
    Me.lblDaysToKeepIntegrityLogs.AutoSize = True
    Me.lblDaysToKeepIntegrityLogs.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblDaysToKeepIntegrityLogs.Location = New System.Drawing.Point(215, 12)
    Me.lblDaysToKeepIntegrityLogs.Name = "lblDaysToKeepIntegrityLogs"
    Me.lblDaysToKeepIntegrityLogs.Size = New System.Drawing.Size(277, 16)
    Me.lblDaysToKeepIntegrityLogs.TabIndex = 1
    Me.lblDaysToKeepIntegrityLogs.Text = "Number of Days to Keep Integrity Check Logs"
    '
    'txtDaysToKeepIntegrityLogs
    '
    Me.txtDaysToKeepIntegrityLogs.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtDaysToKeepIntegrityLogs.Location = New System.Drawing.Point(498, 9)
    Me.txtDaysToKeepIntegrityLogs.MaxLength = 3
    Me.txtDaysToKeepIntegrityLogs.Name = "txtDaysToKeepIntegrityLogs"
    Me.txtDaysToKeepIntegrityLogs.Size = New System.Drawing.Size(55, 22)
    Me.txtDaysToKeepIntegrityLogs.TabIndex = 2
    '
    'chkDataIntegrity
    '
    Me.chkDataIntegrity.AutoSize = True
    Me.chkDataIntegrity.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkDataIntegrity.Location = New System.Drawing.Point(3, 11)
    Me.chkDataIntegrity.Name = "chkDataIntegrity"
    Me.chkDataIntegrity.Size = New System.Drawing.Size(206, 20)
    Me.chkDataIntegrity.TabIndex = 0
    Me.chkDataIntegrity.Text = "Check Sage 300 Data Integrity"
    Me.chkDataIntegrity.UseVisualStyleBackColor = True
    '
    'gpbIntegrity
    '
    Me.gpbIntegrity.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.gpbIntegrity.Controls.Add(Me.grpFastDBCheckTarget)
    Me.gpbIntegrity.Controls.Add(Me.lblIntegrityLogPath)
    Me.gpbIntegrity.Controls.Add(Me.btnIntegrityLogPath)
    Me.gpbIntegrity.Controls.Add(Me.txtIntegrityLogPath)
    Me.gpbIntegrity.Controls.Add(Me.lstIntegrityCompany)
    Me.gpbIntegrity.Location = New System.Drawing.Point(3, 34)
    Me.gpbIntegrity.Name = "gpbIntegrity"
    Me.gpbIntegrity.Size = New System.Drawing.Size(706, 296)
    Me.gpbIntegrity.TabIndex = 4
    Me.gpbIntegrity.TabStop = False
    '
    'grpFastDBCheckTarget
    '
    Me.grpFastDBCheckTarget.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.grpFastDBCheckTarget.Controls.Add(Me.cboIntegrityCompany_Add)
    Me.grpFastDBCheckTarget.Controls.Add(Me.grpFastDBCheckCredentials)
    Me.grpFastDBCheckTarget.Controls.Add(Me.btnIntegrityAccpacDB_New)
    Me.grpFastDBCheckTarget.Controls.Add(Me.chkUseFastDbCheck)
    Me.grpFastDBCheckTarget.Controls.Add(Me.lblIntegrityDB)
    Me.grpFastDBCheckTarget.Controls.Add(Me.btnIntegrityCompany_Add)
    Me.grpFastDBCheckTarget.Controls.Add(Me.btnIntegrityCompany_Remove)
    Me.grpFastDBCheckTarget.Location = New System.Drawing.Point(215, 10)
    Me.grpFastDBCheckTarget.Name = "grpFastDBCheckTarget"
    Me.grpFastDBCheckTarget.Size = New System.Drawing.Size(483, 235)
    Me.grpFastDBCheckTarget.TabIndex = 1
    Me.grpFastDBCheckTarget.TabStop = False
    '
    'cboIntegrityCompany_Add
    '
    Me.cboIntegrityCompany_Add.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cboIntegrityCompany_Add.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cboIntegrityCompany_Add.FormattingEnabled = True
    Me.cboIntegrityCompany_Add.Location = New System.Drawing.Point(121, 13)
    Me.cboIntegrityCompany_Add.MaxLength = 6
    Me.cboIntegrityCompany_Add.Name = "cboIntegrityCompany_Add"
    Me.cboIntegrityCompany_Add.Size = New System.Drawing.Size(258, 24)
    Me.cboIntegrityCompany_Add.TabIndex = 1
    '
    'grpFastDBCheckCredentials
    '
    Me.grpFastDBCheckCredentials.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.grpFastDBCheckCredentials.Controls.Add(Me.lblTargetIntegrityServer)
    Me.grpFastDBCheckCredentials.Controls.Add(Me.cboIntegrityServerName)
    Me.grpFastDBCheckCredentials.Controls.Add(Me.lblTargetIntegrityLoginID)
    Me.grpFastDBCheckCredentials.Controls.Add(Me.txtIntegrityServerLoginID)
    Me.grpFastDBCheckCredentials.Controls.Add(Me.cboIntegrityDatabaseName)
    Me.grpFastDBCheckCredentials.Controls.Add(Me.lblIntegrityDatabase)
    Me.grpFastDBCheckCredentials.Controls.Add(Me.btnIntegrityServerSignonTest)
    Me.grpFastDBCheckCredentials.Controls.Add(Me.txtIntegrityServerPassword)
    Me.grpFastDBCheckCredentials.Controls.Add(Me.lblIntegrityServerPassword)
    Me.grpFastDBCheckCredentials.Location = New System.Drawing.Point(7, 96)
    Me.grpFastDBCheckCredentials.Name = "grpFastDBCheckCredentials"
    Me.grpFastDBCheckCredentials.Size = New System.Drawing.Size(470, 133)
    Me.grpFastDBCheckCredentials.TabIndex = 3
    Me.grpFastDBCheckCredentials.TabStop = False
    '
    'lblTargetIntegrityServer
    '
    Me.lblTargetIntegrityServer.AutoSize = True
    Me.lblTargetIntegrityServer.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblTargetIntegrityServer.Location = New System.Drawing.Point(6, 19)
    Me.lblTargetIntegrityServer.Name = "lblTargetIntegrityServer"
    Me.lblTargetIntegrityServer.Size = New System.Drawing.Size(113, 16)
    Me.lblTargetIntegrityServer.TabIndex = 0
    Me.lblTargetIntegrityServer.Text = "Server [\Instance]"
    Me.lblTargetIntegrityServer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'cboIntegrityServerName
    '
    Me.cboIntegrityServerName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cboIntegrityServerName.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
    Me.cboIntegrityServerName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cboIntegrityServerName.FormattingEnabled = True
    Me.cboIntegrityServerName.Location = New System.Drawing.Point(122, 16)
    Me.cboIntegrityServerName.Name = "cboIntegrityServerName"
    Me.cboIntegrityServerName.Size = New System.Drawing.Size(341, 24)
    Me.cboIntegrityServerName.Sorted = True
    Me.cboIntegrityServerName.TabIndex = 1
    '
    'lblTargetIntegrityLoginID
    '
    Me.lblTargetIntegrityLoginID.AutoSize = True
    Me.lblTargetIntegrityLoginID.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblTargetIntegrityLoginID.Location = New System.Drawing.Point(6, 48)
    Me.lblTargetIntegrityLoginID.Name = "lblTargetIntegrityLoginID"
    Me.lblTargetIntegrityLoginID.Size = New System.Drawing.Size(57, 16)
    Me.lblTargetIntegrityLoginID.TabIndex = 2
    Me.lblTargetIntegrityLoginID.Text = "Login ID"
    Me.lblTargetIntegrityLoginID.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'txtIntegrityServerLoginID
    '
    Me.txtIntegrityServerLoginID.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtIntegrityServerLoginID.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtIntegrityServerLoginID.Location = New System.Drawing.Point(122, 46)
    Me.txtIntegrityServerLoginID.Name = "txtIntegrityServerLoginID"
    Me.txtIntegrityServerLoginID.Size = New System.Drawing.Size(199, 22)
    Me.txtIntegrityServerLoginID.TabIndex = 3
    '
    'cboIntegrityDatabaseName
    '
    Me.cboIntegrityDatabaseName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cboIntegrityDatabaseName.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
    Me.cboIntegrityDatabaseName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cboIntegrityDatabaseName.FormattingEnabled = True
    Me.cboIntegrityDatabaseName.ItemHeight = 16
    Me.cboIntegrityDatabaseName.Location = New System.Drawing.Point(122, 103)
    Me.cboIntegrityDatabaseName.Name = "cboIntegrityDatabaseName"
    Me.cboIntegrityDatabaseName.Size = New System.Drawing.Size(199, 24)
    Me.cboIntegrityDatabaseName.Sorted = True
    Me.cboIntegrityDatabaseName.TabIndex = 7
    '
    'lblIntegrityDatabase
    '
    Me.lblIntegrityDatabase.AutoSize = True
    Me.lblIntegrityDatabase.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblIntegrityDatabase.Location = New System.Drawing.Point(6, 106)
    Me.lblIntegrityDatabase.Name = "lblIntegrityDatabase"
    Me.lblIntegrityDatabase.Size = New System.Drawing.Size(108, 16)
    Me.lblIntegrityDatabase.TabIndex = 6
    Me.lblIntegrityDatabase.Text = "Database Name"
    Me.lblIntegrityDatabase.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'btnIntegrityServerSignonTest
    '
    Me.btnIntegrityServerSignonTest.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnIntegrityServerSignonTest.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnIntegrityServerSignonTest.Location = New System.Drawing.Point(327, 44)
    Me.btnIntegrityServerSignonTest.Name = "btnIntegrityServerSignonTest"
    Me.btnIntegrityServerSignonTest.Size = New System.Drawing.Size(136, 25)
    Me.btnIntegrityServerSignonTest.TabIndex = 8
    Me.btnIntegrityServerSignonTest.Text = "Test Server Sign-on"
    Me.btnIntegrityServerSignonTest.UseVisualStyleBackColor = True
    '
    'txtIntegrityServerPassword
    '
    Me.txtIntegrityServerPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtIntegrityServerPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtIntegrityServerPassword.Location = New System.Drawing.Point(122, 75)
    Me.txtIntegrityServerPassword.Name = "txtIntegrityServerPassword"
    Me.txtIntegrityServerPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
    Me.txtIntegrityServerPassword.Size = New System.Drawing.Size(199, 22)
    Me.txtIntegrityServerPassword.TabIndex = 5
    '
    'lblIntegrityServerPassword
    '
    Me.lblIntegrityServerPassword.AutoSize = True
    Me.lblIntegrityServerPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblIntegrityServerPassword.Location = New System.Drawing.Point(6, 78)
    Me.lblIntegrityServerPassword.Name = "lblIntegrityServerPassword"
    Me.lblIntegrityServerPassword.Size = New System.Drawing.Size(68, 16)
    Me.lblIntegrityServerPassword.TabIndex = 4
    Me.lblIntegrityServerPassword.Text = "Password"
    Me.lblIntegrityServerPassword.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'btnIntegrityAccpacDB_New
    '
    Me.btnIntegrityAccpacDB_New.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnIntegrityAccpacDB_New.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnIntegrityAccpacDB_New.Location = New System.Drawing.Point(385, 73)
    Me.btnIntegrityAccpacDB_New.Name = "btnIntegrityAccpacDB_New"
    Me.btnIntegrityAccpacDB_New.Size = New System.Drawing.Size(91, 23)
    Me.btnIntegrityAccpacDB_New.TabIndex = 6
    Me.btnIntegrityAccpacDB_New.Text = "New"
    Me.btnIntegrityAccpacDB_New.UseVisualStyleBackColor = True
    '
    'chkUseFastDbCheck
    '
    Me.chkUseFastDbCheck.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.chkUseFastDbCheck.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkUseFastDbCheck.Location = New System.Drawing.Point(7, 74)
    Me.chkUseFastDbCheck.Name = "chkUseFastDbCheck"
    Me.chkUseFastDbCheck.Size = New System.Drawing.Size(372, 20)
    Me.chkUseFastDbCheck.TabIndex = 2
    Me.chkUseFastDbCheck.Text = "Check Using Fast Data Integrity (Enterprise Only)"
    Me.chkUseFastDbCheck.UseVisualStyleBackColor = True
    '
    'lblIntegrityDB
    '
    Me.lblIntegrityDB.AutoSize = True
    Me.lblIntegrityDB.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblIntegrityDB.Location = New System.Drawing.Point(4, 18)
    Me.lblIntegrityDB.Name = "lblIntegrityDB"
    Me.lblIntegrityDB.Size = New System.Drawing.Size(84, 16)
    Me.lblIntegrityDB.TabIndex = 0
    Me.lblIntegrityDB.Text = "Database ID"
    '
    'btnIntegrityCompany_Add
    '
    Me.btnIntegrityCompany_Add.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnIntegrityCompany_Add.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnIntegrityCompany_Add.Location = New System.Drawing.Point(385, 13)
    Me.btnIntegrityCompany_Add.Name = "btnIntegrityCompany_Add"
    Me.btnIntegrityCompany_Add.Size = New System.Drawing.Size(91, 23)
    Me.btnIntegrityCompany_Add.TabIndex = 4
    Me.btnIntegrityCompany_Add.Text = "Add/Update"
    Me.btnIntegrityCompany_Add.UseVisualStyleBackColor = True
    '
    'btnIntegrityCompany_Remove
    '
    Me.btnIntegrityCompany_Remove.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnIntegrityCompany_Remove.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnIntegrityCompany_Remove.Location = New System.Drawing.Point(385, 44)
    Me.btnIntegrityCompany_Remove.Name = "btnIntegrityCompany_Remove"
    Me.btnIntegrityCompany_Remove.Size = New System.Drawing.Size(91, 23)
    Me.btnIntegrityCompany_Remove.TabIndex = 5
    Me.btnIntegrityCompany_Remove.Text = "Remove"
    Me.btnIntegrityCompany_Remove.UseVisualStyleBackColor = True
    '
    'lblIntegrityLogPath
    '
    Me.lblIntegrityLogPath.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.lblIntegrityLogPath.AutoSize = True
    Me.lblIntegrityLogPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblIntegrityLogPath.Location = New System.Drawing.Point(6, 250)
    Me.lblIntegrityLogPath.Name = "lblIntegrityLogPath"
    Me.lblIntegrityLogPath.Size = New System.Drawing.Size(214, 16)
    Me.lblIntegrityLogPath.TabIndex = 2
    Me.lblIntegrityLogPath.Text = "Archive Integrity Check Log File To"
    '
    'btnIntegrityLogPath
    '
    Me.btnIntegrityLogPath.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnIntegrityLogPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnIntegrityLogPath.Location = New System.Drawing.Point(620, 268)
    Me.btnIntegrityLogPath.Name = "btnIntegrityLogPath"
    Me.btnIntegrityLogPath.Size = New System.Drawing.Size(80, 23)
    Me.btnIntegrityLogPath.TabIndex = 4
    Me.btnIntegrityLogPath.Text = "Browse..."
    Me.btnIntegrityLogPath.UseVisualStyleBackColor = True
    '
    'txtIntegrityLogPath
    '
    Me.txtIntegrityLogPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtIntegrityLogPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtIntegrityLogPath.Location = New System.Drawing.Point(6, 269)
    Me.txtIntegrityLogPath.Name = "txtIntegrityLogPath"
    Me.txtIntegrityLogPath.Size = New System.Drawing.Size(608, 22)
    Me.txtIntegrityLogPath.TabIndex = 3
    '
    'lstIntegrityCompany
    '
    Me.lstIntegrityCompany.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.lstIntegrityCompany.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lstIntegrityCompany.FormattingEnabled = True
    Me.lstIntegrityCompany.IntegralHeight = False
    Me.lstIntegrityCompany.ItemHeight = 16
    Me.lstIntegrityCompany.Location = New System.Drawing.Point(6, 16)
    Me.lstIntegrityCompany.Name = "lstIntegrityCompany"
    Me.lstIntegrityCompany.Size = New System.Drawing.Size(203, 229)
    Me.lstIntegrityCompany.TabIndex = 0
    '
    'TabFtp
    '
    Me.TabFtp.Controls.Add(Me.chkFtpUpload)
    Me.TabFtp.Controls.Add(Me.gpbFtp)
    Me.TabFtp.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.TabFtp.Location = New System.Drawing.Point(4, 22)
    Me.TabFtp.Name = "TabFtp"
    Me.TabFtp.Padding = New System.Windows.Forms.Padding(3)
    Me.TabFtp.Size = New System.Drawing.Size(715, 336)
    Me.TabFtp.TabIndex = 2
    Me.TabFtp.Text = "FTP Server"
    Me.TabFtp.UseVisualStyleBackColor = True
    '
    'chkFtpUpload
    '
    Me.chkFtpUpload.AutoSize = True
    Me.chkFtpUpload.Location = New System.Drawing.Point(3, 8)
    Me.chkFtpUpload.Name = "chkFtpUpload"
    Me.chkFtpUpload.Size = New System.Drawing.Size(101, 20)
    Me.chkFtpUpload.TabIndex = 0
    Me.chkFtpUpload.Text = "FTP Upload"
    Me.chkFtpUpload.UseVisualStyleBackColor = True
    '
    'gpbFtp
    '
    Me.gpbFtp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.gpbFtp.Controls.Add(Me.lblFtpProtocol)
    Me.gpbFtp.Controls.Add(Me.cboFtpProtocol)
    Me.gpbFtp.Controls.Add(Me.chkFtpEnableSSL)
    Me.gpbFtp.Controls.Add(Me.chkKeepDownloadFiles)
    Me.gpbFtp.Controls.Add(Me.chkFtpLeaveFiles)
    Me.gpbFtp.Controls.Add(Me.txtFtpPort)
    Me.gpbFtp.Controls.Add(Me.lblFtpPort)
    Me.gpbFtp.Controls.Add(Me.cboFileSizeUOM)
    Me.gpbFtp.Controls.Add(Me.txtFileSize)
    Me.gpbFtp.Controls.Add(Me.lblFileSize)
    Me.gpbFtp.Controls.Add(Me.btnFtpTest)
    Me.gpbFtp.Controls.Add(Me.lblFtpDelay1)
    Me.gpbFtp.Controls.Add(Me.lblFtpRetries1)
    Me.gpbFtp.Controls.Add(Me.txtFtpDelay)
    Me.gpbFtp.Controls.Add(Me.txtFtpMaxDelay)
    Me.gpbFtp.Controls.Add(Me.lblFtpDelay)
    Me.gpbFtp.Controls.Add(Me.lblFtpRetries)
    Me.gpbFtp.Controls.Add(Me.txtFtpRemotePath)
    Me.gpbFtp.Controls.Add(Me.txtFtpPass)
    Me.gpbFtp.Controls.Add(Me.txtFtpID)
    Me.gpbFtp.Controls.Add(Me.lblFtpRemotePath)
    Me.gpbFtp.Controls.Add(Me.lblFtpPass)
    Me.gpbFtp.Controls.Add(Me.lblFtpID)
    Me.gpbFtp.Controls.Add(Me.txtFtpServer)
    Me.gpbFtp.Controls.Add(Me.lblFtpServer)
    Me.gpbFtp.Location = New System.Drawing.Point(3, 34)
    Me.gpbFtp.Name = "gpbFtp"
    Me.gpbFtp.Size = New System.Drawing.Size(706, 296)
    Me.gpbFtp.TabIndex = 0
    Me.gpbFtp.TabStop = False
    '
    'lblFtpProtocol
    '
    Me.lblFtpProtocol.AutoSize = True
    Me.lblFtpProtocol.Location = New System.Drawing.Point(15, 130)
    Me.lblFtpProtocol.Name = "lblFtpProtocol"
    Me.lblFtpProtocol.Size = New System.Drawing.Size(58, 16)
    Me.lblFtpProtocol.TabIndex = 24
    Me.lblFtpProtocol.Text = "Protocol"
    '
    'cboFtpProtocol
    '
    Me.cboFtpProtocol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cboFtpProtocol.FormattingEnabled = True
    Me.cboFtpProtocol.Items.AddRange(New Object() {"FTP - File Transfer Protocol", "SFTP - SSH File Transfer Protocol"})
    Me.cboFtpProtocol.Location = New System.Drawing.Point(142, 124)
    Me.cboFtpProtocol.Name = "cboFtpProtocol"
    Me.cboFtpProtocol.Size = New System.Drawing.Size(305, 24)
    Me.cboFtpProtocol.TabIndex = 23
    '
    'chkFtpEnableSSL
    '
    Me.chkFtpEnableSSL.AutoSize = True
    Me.chkFtpEnableSSL.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkFtpEnableSSL.Location = New System.Drawing.Point(453, 126)
    Me.chkFtpEnableSSL.Name = "chkFtpEnableSSL"
    Me.chkFtpEnableSSL.Size = New System.Drawing.Size(98, 20)
    Me.chkFtpEnableSSL.TabIndex = 10
    Me.chkFtpEnableSSL.Text = "Enable SSL"
    Me.chkFtpEnableSSL.UseVisualStyleBackColor = True
    '
    'chkKeepDownloadFiles
    '
    Me.chkKeepDownloadFiles.AutoSize = True
    Me.chkKeepDownloadFiles.Location = New System.Drawing.Point(18, 272)
    Me.chkKeepDownloadFiles.Name = "chkKeepDownloadFiles"
    Me.chkKeepDownloadFiles.Size = New System.Drawing.Size(299, 20)
    Me.chkKeepDownloadFiles.TabIndex = 22
    Me.chkKeepDownloadFiles.Text = "Store Downloaded Files in Compressed Form"
    Me.chkKeepDownloadFiles.UseVisualStyleBackColor = True
    '
    'chkFtpLeaveFiles
    '
    Me.chkFtpLeaveFiles.AutoSize = True
    Me.chkFtpLeaveFiles.Location = New System.Drawing.Point(18, 154)
    Me.chkFtpLeaveFiles.Name = "chkFtpLeaveFiles"
    Me.chkFtpLeaveFiles.Size = New System.Drawing.Size(337, 20)
    Me.chkFtpLeaveFiles.TabIndex = 12
    Me.chkFtpLeaveFiles.Text = "Do Not Remove Downloaded Files from FTP Server"
    Me.chkFtpLeaveFiles.UseVisualStyleBackColor = True
    '
    'txtFtpPort
    '
    Me.txtFtpPort.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtFtpPort.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtFtpPort.Location = New System.Drawing.Point(657, 12)
    Me.txtFtpPort.MaxLength = 5
    Me.txtFtpPort.Name = "txtFtpPort"
    Me.txtFtpPort.Size = New System.Drawing.Size(43, 22)
    Me.txtFtpPort.TabIndex = 3
    '
    'lblFtpPort
    '
    Me.lblFtpPort.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblFtpPort.AutoSize = True
    Me.lblFtpPort.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblFtpPort.Location = New System.Drawing.Point(531, 15)
    Me.lblFtpPort.Name = "lblFtpPort"
    Me.lblFtpPort.Size = New System.Drawing.Size(120, 16)
    Me.lblFtpPort.TabIndex = 2
    Me.lblFtpPort.Text = "Port Number (FTP)"
    '
    'cboFileSizeUOM
    '
    Me.cboFileSizeUOM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cboFileSizeUOM.FormattingEnabled = True
    Me.cboFileSizeUOM.Items.AddRange(New Object() {"bytes", "kbytes", "megs", "gigs"})
    Me.cboFileSizeUOM.Location = New System.Drawing.Point(279, 178)
    Me.cboFileSizeUOM.Name = "cboFileSizeUOM"
    Me.cboFileSizeUOM.Size = New System.Drawing.Size(68, 24)
    Me.cboFileSizeUOM.TabIndex = 15
    '
    'txtFileSize
    '
    Me.txtFileSize.Location = New System.Drawing.Point(215, 180)
    Me.txtFileSize.MaxLength = 3
    Me.txtFileSize.Name = "txtFileSize"
    Me.txtFileSize.Size = New System.Drawing.Size(55, 22)
    Me.txtFileSize.TabIndex = 14
    '
    'lblFileSize
    '
    Me.lblFileSize.AutoSize = True
    Me.lblFileSize.Location = New System.Drawing.Point(15, 184)
    Me.lblFileSize.Name = "lblFileSize"
    Me.lblFileSize.Size = New System.Drawing.Size(200, 16)
    Me.lblFileSize.TabIndex = 13
    Me.lblFileSize.Text = "Maximum Compressed File Size"
    '
    'btnFtpTest
    '
    Me.btnFtpTest.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnFtpTest.Location = New System.Drawing.Point(557, 123)
    Me.btnFtpTest.Name = "btnFtpTest"
    Me.btnFtpTest.Size = New System.Drawing.Size(143, 23)
    Me.btnFtpTest.TabIndex = 11
    Me.btnFtpTest.Text = "FTP Connection Test "
    Me.btnFtpTest.UseVisualStyleBackColor = True
    '
    'lblFtpDelay1
    '
    Me.lblFtpDelay1.AutoSize = True
    Me.lblFtpDelay1.Location = New System.Drawing.Point(276, 241)
    Me.lblFtpDelay1.Name = "lblFtpDelay1"
    Me.lblFtpDelay1.Size = New System.Drawing.Size(96, 16)
    Me.lblFtpDelay1.TabIndex = 21
    Me.lblFtpDelay1.Text = "(0 - 99 Minutes)"
    '
    'lblFtpRetries1
    '
    Me.lblFtpRetries1.AutoSize = True
    Me.lblFtpRetries1.Location = New System.Drawing.Point(276, 213)
    Me.lblFtpRetries1.Name = "lblFtpRetries1"
    Me.lblFtpRetries1.Size = New System.Drawing.Size(103, 16)
    Me.lblFtpRetries1.TabIndex = 18
    Me.lblFtpRetries1.Text = "(0 - 999 Minutes)"
    '
    'txtFtpDelay
    '
    Me.txtFtpDelay.Location = New System.Drawing.Point(215, 238)
    Me.txtFtpDelay.MaxLength = 2
    Me.txtFtpDelay.Name = "txtFtpDelay"
    Me.txtFtpDelay.Size = New System.Drawing.Size(55, 22)
    Me.txtFtpDelay.TabIndex = 20
    '
    'txtFtpMaxDelay
    '
    Me.txtFtpMaxDelay.Location = New System.Drawing.Point(215, 210)
    Me.txtFtpMaxDelay.MaxLength = 3
    Me.txtFtpMaxDelay.Name = "txtFtpMaxDelay"
    Me.txtFtpMaxDelay.Size = New System.Drawing.Size(55, 22)
    Me.txtFtpMaxDelay.TabIndex = 17
    '
    'lblFtpDelay
    '
    Me.lblFtpDelay.AutoSize = True
    Me.lblFtpDelay.Location = New System.Drawing.Point(15, 241)
    Me.lblFtpDelay.Name = "lblFtpDelay"
    Me.lblFtpDelay.Size = New System.Drawing.Size(189, 16)
    Me.lblFtpDelay.TabIndex = 19
    Me.lblFtpDelay.Text = "Delay Between Retry Attempts"
    '
    'lblFtpRetries
    '
    Me.lblFtpRetries.AutoSize = True
    Me.lblFtpRetries.Location = New System.Drawing.Point(15, 213)
    Me.lblFtpRetries.Name = "lblFtpRetries"
    Me.lblFtpRetries.Size = New System.Drawing.Size(138, 16)
    Me.lblFtpRetries.TabIndex = 16
    Me.lblFtpRetries.Text = "Maximum Delay Time"
    '
    'txtFtpRemotePath
    '
    Me.txtFtpRemotePath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtFtpRemotePath.Location = New System.Drawing.Point(142, 96)
    Me.txtFtpRemotePath.Name = "txtFtpRemotePath"
    Me.txtFtpRemotePath.Size = New System.Drawing.Size(558, 22)
    Me.txtFtpRemotePath.TabIndex = 9
    '
    'txtFtpPass
    '
    Me.txtFtpPass.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtFtpPass.Location = New System.Drawing.Point(142, 68)
    Me.txtFtpPass.Name = "txtFtpPass"
    Me.txtFtpPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
    Me.txtFtpPass.Size = New System.Drawing.Size(558, 22)
    Me.txtFtpPass.TabIndex = 7
    '
    'txtFtpID
    '
    Me.txtFtpID.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtFtpID.Location = New System.Drawing.Point(142, 40)
    Me.txtFtpID.Name = "txtFtpID"
    Me.txtFtpID.Size = New System.Drawing.Size(558, 22)
    Me.txtFtpID.TabIndex = 5
    '
    'lblFtpRemotePath
    '
    Me.lblFtpRemotePath.AutoSize = True
    Me.lblFtpRemotePath.Location = New System.Drawing.Point(15, 99)
    Me.lblFtpRemotePath.Name = "lblFtpRemotePath"
    Me.lblFtpRemotePath.Size = New System.Drawing.Size(113, 16)
    Me.lblFtpRemotePath.TabIndex = 8
    Me.lblFtpRemotePath.Text = "Remote Directory"
    '
    'lblFtpPass
    '
    Me.lblFtpPass.AutoSize = True
    Me.lblFtpPass.Location = New System.Drawing.Point(15, 71)
    Me.lblFtpPass.Name = "lblFtpPass"
    Me.lblFtpPass.Size = New System.Drawing.Size(68, 16)
    Me.lblFtpPass.TabIndex = 6
    Me.lblFtpPass.Text = "Password"
    '
    'lblFtpID
    '
    Me.lblFtpID.AutoSize = True
    Me.lblFtpID.Location = New System.Drawing.Point(15, 43)
    Me.lblFtpID.Name = "lblFtpID"
    Me.lblFtpID.Size = New System.Drawing.Size(57, 16)
    Me.lblFtpID.TabIndex = 4
    Me.lblFtpID.Text = "Login ID"
    '
    'txtFtpServer
    '
    Me.txtFtpServer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtFtpServer.Location = New System.Drawing.Point(142, 12)
    Me.txtFtpServer.Name = "txtFtpServer"
    Me.txtFtpServer.Size = New System.Drawing.Size(383, 22)
    Me.txtFtpServer.TabIndex = 1
    '
    'lblFtpServer
    '
    Me.lblFtpServer.AutoSize = True
    Me.lblFtpServer.Location = New System.Drawing.Point(15, 15)
    Me.lblFtpServer.Name = "lblFtpServer"
    Me.lblFtpServer.Size = New System.Drawing.Size(117, 16)
    Me.lblFtpServer.TabIndex = 0
    Me.lblFtpServer.Text = "FTP Server Name"
    '
    'TabEmail
    '
    Me.TabEmail.Controls.Add(Me.chkSendMailTo)
    Me.TabEmail.Controls.Add(Me.gpbEmail)
    Me.TabEmail.Location = New System.Drawing.Point(4, 22)
    Me.TabEmail.Name = "TabEmail"
    Me.TabEmail.Padding = New System.Windows.Forms.Padding(3)
    Me.TabEmail.Size = New System.Drawing.Size(715, 336)
    Me.TabEmail.TabIndex = 4
    Me.TabEmail.Text = "Email Notification"
    Me.TabEmail.UseVisualStyleBackColor = True
    '
    'chkSendMailTo
    '
    Me.chkSendMailTo.AutoSize = True
    Me.chkSendMailTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkSendMailTo.Location = New System.Drawing.Point(3, 11)
    Me.chkSendMailTo.Name = "chkSendMailTo"
    Me.chkSendMailTo.Size = New System.Drawing.Size(130, 20)
    Me.chkSendMailTo.TabIndex = 0
    Me.chkSendMailTo.Text = "Email Notification"
    Me.chkSendMailTo.UseVisualStyleBackColor = True
    '
    'gpbEmail
    '
    Me.gpbEmail.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.gpbEmail.Controls.Add(Me.chkMailZipAttachedFiles)
    Me.gpbEmail.Controls.Add(Me.txtMailSubject)
    Me.gpbEmail.Controls.Add(Me.lblMailSubject)
    Me.gpbEmail.Controls.Add(Me.btnDefaultEmail)
    Me.gpbEmail.Controls.Add(Me.lblSMTPPassword)
    Me.gpbEmail.Controls.Add(Me.txtSMTPPassword)
    Me.gpbEmail.Controls.Add(Me.txtSMTPAccountName)
    Me.gpbEmail.Controls.Add(Me.lblSMTPAccountName)
    Me.gpbEmail.Controls.Add(Me.chkSmtpEnableSSL)
    Me.gpbEmail.Controls.Add(Me.btnMailTest)
    Me.gpbEmail.Controls.Add(Me.txtSmtpPort)
    Me.gpbEmail.Controls.Add(Me.txtMailTo)
    Me.gpbEmail.Controls.Add(Me.txtMailFrom)
    Me.gpbEmail.Controls.Add(Me.txtSmtpServer)
    Me.gpbEmail.Controls.Add(Me.lblSmtpPort)
    Me.gpbEmail.Controls.Add(Me.lblMailFrom)
    Me.gpbEmail.Controls.Add(Me.lblMailTo)
    Me.gpbEmail.Controls.Add(Me.lblSmtpServer)
    Me.gpbEmail.Location = New System.Drawing.Point(3, 34)
    Me.gpbEmail.Name = "gpbEmail"
    Me.gpbEmail.Size = New System.Drawing.Size(706, 280)
    Me.gpbEmail.TabIndex = 1
    Me.gpbEmail.TabStop = False
    '
    'chkMailZipAttachedFiles
    '
    Me.chkMailZipAttachedFiles.AutoSize = True
    Me.chkMailZipAttachedFiles.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkMailZipAttachedFiles.Location = New System.Drawing.Point(18, 212)
    Me.chkMailZipAttachedFiles.Name = "chkMailZipAttachedFiles"
    Me.chkMailZipAttachedFiles.Size = New System.Drawing.Size(298, 20)
    Me.chkMailZipAttachedFiles.TabIndex = 14
    Me.chkMailZipAttachedFiles.Text = "Zip All File Attachments Into One Attached File"
    Me.chkMailZipAttachedFiles.UseVisualStyleBackColor = True
    '
    'txtMailSubject
    '
    Me.txtMailSubject.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtMailSubject.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtMailSubject.Location = New System.Drawing.Point(142, 181)
    Me.txtMailSubject.Name = "txtMailSubject"
    Me.txtMailSubject.Size = New System.Drawing.Size(558, 22)
    Me.txtMailSubject.TabIndex = 13
    '
    'lblMailSubject
    '
    Me.lblMailSubject.AutoSize = True
    Me.lblMailSubject.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblMailSubject.Location = New System.Drawing.Point(15, 181)
    Me.lblMailSubject.Name = "lblMailSubject"
    Me.lblMailSubject.Size = New System.Drawing.Size(53, 16)
    Me.lblMailSubject.TabIndex = 12
    Me.lblMailSubject.Text = "Subject"
    '
    'btnDefaultEmail
    '
    Me.btnDefaultEmail.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnDefaultEmail.Location = New System.Drawing.Point(18, 250)
    Me.btnDefaultEmail.Name = "btnDefaultEmail"
    Me.btnDefaultEmail.Size = New System.Drawing.Size(153, 24)
    Me.btnDefaultEmail.TabIndex = 15
    Me.btnDefaultEmail.Text = "Reset Email Settings"
    Me.btnDefaultEmail.UseVisualStyleBackColor = True
    '
    'lblSMTPPassword
    '
    Me.lblSMTPPassword.AutoSize = True
    Me.lblSMTPPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblSMTPPassword.Location = New System.Drawing.Point(15, 100)
    Me.lblSMTPPassword.Name = "lblSMTPPassword"
    Me.lblSMTPPassword.Size = New System.Drawing.Size(68, 16)
    Me.lblSMTPPassword.TabIndex = 6
    Me.lblSMTPPassword.Text = "Password"
    '
    'txtSMTPPassword
    '
    Me.txtSMTPPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtSMTPPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtSMTPPassword.Location = New System.Drawing.Point(142, 97)
    Me.txtSMTPPassword.Name = "txtSMTPPassword"
    Me.txtSMTPPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
    Me.txtSMTPPassword.Size = New System.Drawing.Size(558, 22)
    Me.txtSMTPPassword.TabIndex = 7
    '
    'txtSMTPAccountName
    '
    Me.txtSMTPAccountName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtSMTPAccountName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtSMTPAccountName.Location = New System.Drawing.Point(142, 71)
    Me.txtSMTPAccountName.Name = "txtSMTPAccountName"
    Me.txtSMTPAccountName.Size = New System.Drawing.Size(558, 22)
    Me.txtSMTPAccountName.TabIndex = 5
    '
    'lblSMTPAccountName
    '
    Me.lblSMTPAccountName.AutoSize = True
    Me.lblSMTPAccountName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblSMTPAccountName.Location = New System.Drawing.Point(15, 74)
    Me.lblSMTPAccountName.Name = "lblSMTPAccountName"
    Me.lblSMTPAccountName.Size = New System.Drawing.Size(96, 16)
    Me.lblSMTPAccountName.TabIndex = 4
    Me.lblSMTPAccountName.Text = "Account Name"
    '
    'chkSmtpEnableSSL
    '
    Me.chkSmtpEnableSSL.AutoSize = True
    Me.chkSmtpEnableSSL.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkSmtpEnableSSL.Location = New System.Drawing.Point(18, 44)
    Me.chkSmtpEnableSSL.Name = "chkSmtpEnableSSL"
    Me.chkSmtpEnableSSL.Size = New System.Drawing.Size(98, 20)
    Me.chkSmtpEnableSSL.TabIndex = 3
    Me.chkSmtpEnableSSL.Text = "Enable SSL"
    Me.chkSmtpEnableSSL.UseVisualStyleBackColor = True
    '
    'btnMailTest
    '
    Me.btnMailTest.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnMailTest.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnMailTest.Location = New System.Drawing.Point(578, 250)
    Me.btnMailTest.Name = "btnMailTest"
    Me.btnMailTest.Size = New System.Drawing.Size(122, 24)
    Me.btnMailTest.TabIndex = 16
    Me.btnMailTest.Text = "Send Test Email"
    Me.btnMailTest.UseVisualStyleBackColor = True
    '
    'txtSmtpPort
    '
    Me.txtSmtpPort.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtSmtpPort.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtSmtpPort.Location = New System.Drawing.Point(657, 16)
    Me.txtSmtpPort.MaxLength = 5
    Me.txtSmtpPort.Name = "txtSmtpPort"
    Me.txtSmtpPort.Size = New System.Drawing.Size(43, 22)
    Me.txtSmtpPort.TabIndex = 2
    '
    'txtMailTo
    '
    Me.txtMailTo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtMailTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtMailTo.Location = New System.Drawing.Point(142, 125)
    Me.txtMailTo.Name = "txtMailTo"
    Me.txtMailTo.Size = New System.Drawing.Size(558, 22)
    Me.txtMailTo.TabIndex = 9
    '
    'txtMailFrom
    '
    Me.txtMailFrom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtMailFrom.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtMailFrom.Location = New System.Drawing.Point(142, 153)
    Me.txtMailFrom.Name = "txtMailFrom"
    Me.txtMailFrom.Size = New System.Drawing.Size(558, 22)
    Me.txtMailFrom.TabIndex = 11
    '
    'txtSmtpServer
    '
    Me.txtSmtpServer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtSmtpServer.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtSmtpServer.Location = New System.Drawing.Point(142, 16)
    Me.txtSmtpServer.Name = "txtSmtpServer"
    Me.txtSmtpServer.Size = New System.Drawing.Size(371, 22)
    Me.txtSmtpServer.TabIndex = 1
    '
    'lblSmtpPort
    '
    Me.lblSmtpPort.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblSmtpPort.AutoSize = True
    Me.lblSmtpPort.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblSmtpPort.Location = New System.Drawing.Point(519, 19)
    Me.lblSmtpPort.Name = "lblSmtpPort"
    Me.lblSmtpPort.Size = New System.Drawing.Size(132, 16)
    Me.lblSmtpPort.TabIndex = 1
    Me.lblSmtpPort.Text = "Port Number (SMTP)"
    '
    'lblMailFrom
    '
    Me.lblMailFrom.AutoSize = True
    Me.lblMailFrom.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblMailFrom.Location = New System.Drawing.Point(15, 153)
    Me.lblMailFrom.Name = "lblMailFrom"
    Me.lblMailFrom.Size = New System.Drawing.Size(67, 16)
    Me.lblMailFrom.TabIndex = 10
    Me.lblMailFrom.Text = "Mail From"
    '
    'lblMailTo
    '
    Me.lblMailTo.AutoSize = True
    Me.lblMailTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblMailTo.Location = New System.Drawing.Point(15, 127)
    Me.lblMailTo.Name = "lblMailTo"
    Me.lblMailTo.Size = New System.Drawing.Size(56, 16)
    Me.lblMailTo.TabIndex = 8
    Me.lblMailTo.Text = "Mail To "
    '
    'lblSmtpServer
    '
    Me.lblSmtpServer.AutoSize = True
    Me.lblSmtpServer.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblSmtpServer.Location = New System.Drawing.Point(15, 19)
    Me.lblSmtpServer.Name = "lblSmtpServer"
    Me.lblSmtpServer.Size = New System.Drawing.Size(125, 16)
    Me.lblSmtpServer.TabIndex = 0
    Me.lblSmtpServer.Text = "Mail Server (SMTP)"
    '
    'TabLog
    '
    Me.TabLog.Controls.Add(Me.cboLogLevel)
    Me.TabLog.Controls.Add(Me.lblLogLevel)
    Me.TabLog.Controls.Add(Me.txtLog)
    Me.TabLog.Location = New System.Drawing.Point(4, 22)
    Me.TabLog.Name = "TabLog"
    Me.TabLog.Padding = New System.Windows.Forms.Padding(3)
    Me.TabLog.Size = New System.Drawing.Size(715, 336)
    Me.TabLog.TabIndex = 7
    Me.TabLog.Text = "Log"
    Me.TabLog.UseVisualStyleBackColor = True
    '
    'cboLogLevel
    '
    Me.cboLogLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cboLogLevel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cboLogLevel.FormattingEnabled = True
    Me.cboLogLevel.Items.AddRange(New Object() {"Backup", "Restore"})
    Me.cboLogLevel.Location = New System.Drawing.Point(70, 6)
    Me.cboLogLevel.Name = "cboLogLevel"
    Me.cboLogLevel.Size = New System.Drawing.Size(88, 24)
    Me.cboLogLevel.TabIndex = 1
    '
    'lblLogLevel
    '
    Me.lblLogLevel.AutoSize = True
    Me.lblLogLevel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblLogLevel.Location = New System.Drawing.Point(0, 9)
    Me.lblLogLevel.Name = "lblLogLevel"
    Me.lblLogLevel.Size = New System.Drawing.Size(67, 16)
    Me.lblLogLevel.TabIndex = 0
    Me.lblLogLevel.Text = "Log Level"
    '
    'txtLog
    '
    Me.txtLog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtLog.Location = New System.Drawing.Point(3, 36)
    Me.txtLog.Multiline = True
    Me.txtLog.Name = "txtLog"
    Me.txtLog.ScrollBars = System.Windows.Forms.ScrollBars.Both
    Me.txtLog.Size = New System.Drawing.Size(709, 294)
    Me.txtLog.TabIndex = 2
    Me.txtLog.WordWrap = False
    '
    'MenuStrip1
    '
    Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ArchiveToolStripMenuItem, Me.HelpToolStripMenuItem})
    Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
    Me.MenuStrip1.Name = "MenuStrip1"
    Me.MenuStrip1.Size = New System.Drawing.Size(747, 24)
    Me.MenuStrip1.TabIndex = 0
    Me.MenuStrip1.Text = "MenuStrip1"
    '
    'FileToolStripMenuItem
    '
    Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CloseToolStripMenuItem})
    Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
    Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
    Me.FileToolStripMenuItem.Text = "File"
    '
    'CloseToolStripMenuItem
    '
    Me.CloseToolStripMenuItem.Name = "CloseToolStripMenuItem"
    Me.CloseToolStripMenuItem.Size = New System.Drawing.Size(103, 22)
    Me.CloseToolStripMenuItem.Text = "Close"
    '
    'ArchiveToolStripMenuItem
    '
    Me.ArchiveToolStripMenuItem.Name = "ArchiveToolStripMenuItem"
    Me.ArchiveToolStripMenuItem.Size = New System.Drawing.Size(64, 20)
    Me.ArchiveToolStripMenuItem.Text = "Archives"
    '
    'HelpToolStripMenuItem
    '
    Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UserGuideToolStripMenuItem, Me.LicenseInformationToolStripMenuItem, Me.toolStripSeparator1, Me.LansaTraSoftwareIncHomePageToolStripMenuItem, Me.AboutToolStripMenuItem})
    Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
    Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
    Me.HelpToolStripMenuItem.Text = "&Help"
    '
    'UserGuideToolStripMenuItem
    '
    Me.UserGuideToolStripMenuItem.Name = "UserGuideToolStripMenuItem"
    Me.UserGuideToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
    Me.UserGuideToolStripMenuItem.Text = "User Guide"
    '
    'LicenseInformationToolStripMenuItem
    '
    Me.LicenseInformationToolStripMenuItem.Name = "LicenseInformationToolStripMenuItem"
    Me.LicenseInformationToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
    Me.LicenseInformationToolStripMenuItem.Text = "License Information"
    '
    'toolStripSeparator1
    '
    Me.toolStripSeparator1.Name = "toolStripSeparator1"
    Me.toolStripSeparator1.Size = New System.Drawing.Size(176, 6)
    '
    'LansaTraSoftwareIncHomePageToolStripMenuItem
    '
    Me.LansaTraSoftwareIncHomePageToolStripMenuItem.Name = "LansaTraSoftwareIncHomePageToolStripMenuItem"
    Me.LansaTraSoftwareIncHomePageToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
    Me.LansaTraSoftwareIncHomePageToolStripMenuItem.Text = "LansaTra Home Page"
    '
    'AboutToolStripMenuItem
    '
    Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
    Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
    Me.AboutToolStripMenuItem.Text = "&About"
    '
    'btnProcess
    '
    Me.btnProcess.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.btnProcess.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnProcess.Location = New System.Drawing.Point(12, 393)
    Me.btnProcess.Name = "btnProcess"
    Me.btnProcess.Size = New System.Drawing.Size(78, 23)
    Me.btnProcess.TabIndex = 2
    Me.btnProcess.Text = "&Process"
    Me.btnProcess.UseVisualStyleBackColor = True
    '
    'SaveFileDialog1
    '
    Me.SaveFileDialog1.DefaultExt = "xml"
    Me.SaveFileDialog1.Filter = "XML files|*.xml|All files|*.*"
    '
    'OpenFileDialog1
    '
    Me.OpenFileDialog1.DefaultExt = "xml"
    Me.OpenFileDialog1.FileName = "OpenFileDialog1"
    Me.OpenFileDialog1.Filter = "XML files|*.xml|All files|*.*"
    '
    'btnCancel
    '
    Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.btnCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnCancel.Location = New System.Drawing.Point(96, 393)
    Me.btnCancel.Name = "btnCancel"
    Me.btnCancel.Size = New System.Drawing.Size(78, 23)
    Me.btnCancel.TabIndex = 3
    Me.btnCancel.Text = "Cancel"
    Me.btnCancel.UseVisualStyleBackColor = True
    Me.btnCancel.Visible = False
    '
    'btnStartTaskScheduler
    '
    Me.btnStartTaskScheduler.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.btnStartTaskScheduler.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnStartTaskScheduler.Location = New System.Drawing.Point(346, 393)
    Me.btnStartTaskScheduler.Name = "btnStartTaskScheduler"
    Me.btnStartTaskScheduler.Size = New System.Drawing.Size(160, 23)
    Me.btnStartTaskScheduler.TabIndex = 5
    Me.btnStartTaskScheduler.Text = "S&tart Task Scheduler"
    Me.btnStartTaskScheduler.UseVisualStyleBackColor = True
    '
    'btnCreateScheduledTask
    '
    Me.btnCreateScheduledTask.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.btnCreateScheduledTask.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnCreateScheduledTask.Location = New System.Drawing.Point(180, 393)
    Me.btnCreateScheduledTask.Name = "btnCreateScheduledTask"
    Me.btnCreateScheduledTask.Size = New System.Drawing.Size(160, 23)
    Me.btnCreateScheduledTask.TabIndex = 4
    Me.btnCreateScheduledTask.Text = "C&reate Scheduled Task"
    Me.btnCreateScheduledTask.UseVisualStyleBackColor = True
    '
    'frmSetup
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(747, 425)
    Me.Controls.Add(Me.btnStartTaskScheduler)
    Me.Controls.Add(Me.btnCreateScheduledTask)
    Me.Controls.Add(Me.btnCancel)
    Me.Controls.Add(Me.btnProcess)
    Me.Controls.Add(Me.TabConfig)
    Me.Controls.Add(Me.btnClose)
    Me.Controls.Add(Me.MenuStrip1)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MainMenuStrip = Me.MenuStrip1
    Me.MinimumSize = New System.Drawing.Size(755, 399)
    Me.Name = "frmSetup"
    Me.Text = "LansaTra SOX Backup"
    Me.TabConfig.ResumeLayout(False)
    Me.Settings.ResumeLayout(False)
    Me.Settings.PerformLayout()
    Me.grpAccpacSharedFolder.ResumeLayout(False)
    Me.grpAccpacSharedFolder.PerformLayout()
    Me.TabBackupRestore.ResumeLayout(False)
    Me.TabBackupRestore.PerformLayout()
    Me.grpFastDBToolsTarget.ResumeLayout(False)
    Me.grpFastDBToolsTarget.PerformLayout()
    Me.grpFastDBLoadCredentials.ResumeLayout(False)
    Me.grpFastDBLoadCredentials.PerformLayout()
    Me.TabSharedFolder.ResumeLayout(False)
    Me.TabSharedFolder.PerformLayout()
    Me.gpbSharedFolder.ResumeLayout(False)
    Me.gpbSharedFolder.PerformLayout()
    Me.TabSQLDatabases.ResumeLayout(False)
    Me.grpSqlDBTarget.ResumeLayout(False)
    Me.grpSqlDBTarget.PerformLayout()
    Me.TabIntegrity.ResumeLayout(False)
    Me.TabIntegrity.PerformLayout()
    Me.gpbIntegrity.ResumeLayout(False)
    Me.gpbIntegrity.PerformLayout()
    Me.grpFastDBCheckTarget.ResumeLayout(False)
    Me.grpFastDBCheckTarget.PerformLayout()
    Me.grpFastDBCheckCredentials.ResumeLayout(False)
    Me.grpFastDBCheckCredentials.PerformLayout()
    Me.TabFtp.ResumeLayout(False)
    Me.TabFtp.PerformLayout()
    Me.gpbFtp.ResumeLayout(False)
    Me.gpbFtp.PerformLayout()
    Me.TabEmail.ResumeLayout(False)
    Me.TabEmail.PerformLayout()
    Me.gpbEmail.ResumeLayout(False)
    Me.gpbEmail.PerformLayout()
    Me.TabLog.ResumeLayout(False)
    Me.TabLog.PerformLayout()
    Me.MenuStrip1.ResumeLayout(False)
    Me.MenuStrip1.PerformLayout()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub

    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents TabConfig As System.Windows.Forms.TabControl
    Friend WithEvents TabBackupRestore As System.Windows.Forms.TabPage
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TabFtp As System.Windows.Forms.TabPage
    Friend WithEvents TabIntegrity As System.Windows.Forms.TabPage
    Friend WithEvents TabEmail As System.Windows.Forms.TabPage
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnAccpacDB_Add As System.Windows.Forms.Button
    Friend WithEvents btnAccpacDB_Remove As System.Windows.Forms.Button
    Friend WithEvents LstAccpacDB As System.Windows.Forms.ListBox
    Friend WithEvents TabSharedFolder As System.Windows.Forms.TabPage
    Friend WithEvents btnSharedFolder_Add As System.Windows.Forms.Button
    Friend WithEvents btnSharedFolderSelect_Remove As System.Windows.Forms.Button
    Friend WithEvents txtSharedFolderSelect_Add As System.Windows.Forms.TextBox
    Friend WithEvents lstSharedFolderSelect As System.Windows.Forms.ListBox
    Friend WithEvents lblSharedFolderSelect As System.Windows.Forms.Label
    Friend WithEvents txtFtpServer As System.Windows.Forms.TextBox
    Friend WithEvents lblFtpServer As System.Windows.Forms.Label
    Friend WithEvents txtFtpRemotePath As System.Windows.Forms.TextBox
    Friend WithEvents txtFtpPass As System.Windows.Forms.TextBox
    Friend WithEvents txtFtpID As System.Windows.Forms.TextBox
    Friend WithEvents lblFtpRemotePath As System.Windows.Forms.Label
    Friend WithEvents lblFtpPass As System.Windows.Forms.Label
    Friend WithEvents lblFtpID As System.Windows.Forms.Label
    Friend WithEvents lblFtpDelay1 As System.Windows.Forms.Label
    Friend WithEvents lblFtpRetries1 As System.Windows.Forms.Label
    Friend WithEvents txtFtpDelay As System.Windows.Forms.TextBox
    Friend WithEvents txtFtpMaxDelay As System.Windows.Forms.TextBox
    Friend WithEvents lblFtpDelay As System.Windows.Forms.Label
    Friend WithEvents lblFtpRetries As System.Windows.Forms.Label
    Friend WithEvents btnFtpTest As System.Windows.Forms.Button
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblMailFrom As System.Windows.Forms.Label
    Friend WithEvents lblMailTo As System.Windows.Forms.Label
    Friend WithEvents lblSmtpServer As System.Windows.Forms.Label
    Friend WithEvents lblSmtpPort As System.Windows.Forms.Label
    Friend WithEvents txtSmtpPort As System.Windows.Forms.TextBox
    Friend WithEvents txtMailTo As System.Windows.Forms.TextBox
    Friend WithEvents txtMailFrom As System.Windows.Forms.TextBox
    Friend WithEvents txtSmtpServer As System.Windows.Forms.TextBox
    Friend WithEvents btnMailTest As System.Windows.Forms.Button
    Friend WithEvents lstIntegrityCompany As System.Windows.Forms.ListBox
    Friend WithEvents txtIntegrityLogPath As System.Windows.Forms.TextBox
    Friend WithEvents btnIntegrityLogPath As System.Windows.Forms.Button
    Friend WithEvents btnSharedFolder As System.Windows.Forms.Button
    Friend WithEvents gpbSharedFolder As System.Windows.Forms.GroupBox
    Friend WithEvents gpbIntegrity As System.Windows.Forms.GroupBox
    Friend WithEvents gpbFtp As System.Windows.Forms.GroupBox
    Friend WithEvents gpbEmail As System.Windows.Forms.GroupBox
    Friend WithEvents txtTargetFolder As System.Windows.Forms.TextBox
    Friend WithEvents btnTargetFolder As System.Windows.Forms.Button
    Friend WithEvents chkBackupSharedFolder As System.Windows.Forms.CheckBox
    Friend WithEvents chkDataIntegrity As System.Windows.Forms.CheckBox
    Friend WithEvents chkFtpUpload As System.Windows.Forms.CheckBox
    Friend WithEvents chkSendMailTo As System.Windows.Forms.CheckBox
    Friend WithEvents lblWorkingFolder As System.Windows.Forms.Label
    Friend WithEvents btnWorkingFolder As System.Windows.Forms.Button
    Friend WithEvents txtWorkingFolder As System.Windows.Forms.TextBox
    Friend WithEvents btnProcess As System.Windows.Forms.Button
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CloseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents toolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LansaTraSoftwareIncHomePageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblTargetFolder As System.Windows.Forms.Label
    Friend WithEvents lblIntegrityLogPath As System.Windows.Forms.Label
    Friend WithEvents TabLog As System.Windows.Forms.TabPage
    Friend WithEvents txtLog As System.Windows.Forms.TextBox
    Friend WithEvents cboFileSizeUOM As System.Windows.Forms.ComboBox
    Friend WithEvents txtFileSize As System.Windows.Forms.TextBox
    Friend WithEvents lblFileSize As System.Windows.Forms.Label
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Settings As System.Windows.Forms.TabPage
    Friend WithEvents lblSettingsFile As System.Windows.Forms.Label
    Friend WithEvents btnSettingsFile As System.Windows.Forms.Button
    Friend WithEvents txtSettingsFile As System.Windows.Forms.TextBox
    Friend WithEvents LicenseInformationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtFtpPort As System.Windows.Forms.TextBox
    Friend WithEvents lblFtpPort As System.Windows.Forms.Label
    Friend WithEvents cboMyMode As System.Windows.Forms.ComboBox
    Friend WithEvents lblMyMode As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents UserGuideToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkSmtpEnableSSL As System.Windows.Forms.CheckBox
    Friend WithEvents lblSMTPPassword As System.Windows.Forms.Label
    Friend WithEvents txtSMTPPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtSMTPAccountName As System.Windows.Forms.TextBox
    Friend WithEvents lblSMTPAccountName As System.Windows.Forms.Label
    Friend WithEvents lblNumberOfArchives As System.Windows.Forms.Label
    Friend WithEvents txtNumberOfArchives As System.Windows.Forms.TextBox
    Friend WithEvents lblArchives As System.Windows.Forms.Label
    Friend WithEvents btnDefaultEmail As System.Windows.Forms.Button
    Friend WithEvents chkRestoreOrgsTable As System.Windows.Forms.CheckBox
    Friend WithEvents cboLogLevel As System.Windows.Forms.ComboBox
    Friend WithEvents lblLogLevel As System.Windows.Forms.Label
    Friend WithEvents txtMailSubject As Windows.Forms.TextBox
    Friend WithEvents lblMailSubject As Windows.Forms.Label
    Friend WithEvents grpAccpacSharedFolder As Windows.Forms.GroupBox
    Friend WithEvents lblSharedDrive As Windows.Forms.Label
    Friend WithEvents btnBrowseNetworkFolder As Windows.Forms.Button
    Friend WithEvents txtAccpacSharedFolderPath As Windows.Forms.TextBox
    Friend WithEvents lblSharedFolder As Windows.Forms.Label
    Friend WithEvents chkFtpLeaveFiles As Windows.Forms.CheckBox
    Friend WithEvents btnMapDriveTest As Windows.Forms.Button
    Friend WithEvents DriveList As Windows.Forms.ComboBox
    Friend WithEvents txtTaskName As Windows.Forms.TextBox
    Friend WithEvents lblTaskName As Windows.Forms.Label
    Friend WithEvents lblAccpacLoginDB As Windows.Forms.Label
    Friend WithEvents txtAccpacPass As Windows.Forms.TextBox
    Friend WithEvents txtAccpacUser As Windows.Forms.TextBox
    Friend WithEvents lblAccpacPass As Windows.Forms.Label
    Friend WithEvents lblAccpacUser As Windows.Forms.Label
    Friend WithEvents cboAccpacVersion As System.Windows.Forms.ComboBox
    Friend WithEvents lblAccpacVersion As System.Windows.Forms.Label
    Friend WithEvents btnSignOnTest As System.Windows.Forms.Button
    Private WithEvents grpFastDBToolsTarget As System.Windows.Forms.GroupBox
    Private WithEvents cboDatabaseName As System.Windows.Forms.ComboBox
    Private WithEvents cboServerName As System.Windows.Forms.ComboBox
    Private WithEvents lblDatabase As System.Windows.Forms.Label
    Private WithEvents txtServerPassword As System.Windows.Forms.TextBox
    Private WithEvents txtServerLoginID As System.Windows.Forms.TextBox
    Private WithEvents lbPassword As System.Windows.Forms.Label
    Private WithEvents lblTargetLoginID As System.Windows.Forms.Label
    Private WithEvents lblTargetServer As System.Windows.Forms.Label
    Friend WithEvents btnServerSignonTest As System.Windows.Forms.Button
    Friend WithEvents TabSQLDatabases As System.Windows.Forms.TabPage
    Private WithEvents grpSqlDBTarget As System.Windows.Forms.GroupBox
    Friend WithEvents btnBrowseSQLFile As System.Windows.Forms.Button
    Private WithEvents txtSQLFile As System.Windows.Forms.TextBox
    Private WithEvents lblSQLFile As System.Windows.Forms.Label
    Friend WithEvents btnBrowseSQLDevice As System.Windows.Forms.Button
    Private WithEvents txtSQLDevice As System.Windows.Forms.TextBox
    Private WithEvents lblSQLDevice As System.Windows.Forms.Label
    Friend WithEvents btnSQLServerSignonTest As System.Windows.Forms.Button
    Private WithEvents cboSQLDatabaseName As System.Windows.Forms.ComboBox
    Private WithEvents cboSQLServerName As System.Windows.Forms.ComboBox
    Private WithEvents lblSQLDatabase As System.Windows.Forms.Label
    Private WithEvents txtSQLServerPassword As System.Windows.Forms.TextBox
    Private WithEvents txtSQLServerLoginID As System.Windows.Forms.TextBox
    Private WithEvents lbSQLPassword As System.Windows.Forms.Label
    Private WithEvents lbSQLLoginID As System.Windows.Forms.Label
    Private WithEvents lblSQLServer As System.Windows.Forms.Label
    Friend WithEvents LstSqlDB As System.Windows.Forms.ListBox
    Friend WithEvents btnSqlDB_Add As System.Windows.Forms.Button
    Friend WithEvents btnSQLDB_Remove As System.Windows.Forms.Button
    Friend WithEvents lblAccpacDB As System.Windows.Forms.Label
    Friend WithEvents chkUseFastDbTools As System.Windows.Forms.CheckBox
    Friend WithEvents btnAccpacDB_New As System.Windows.Forms.Button
    Friend WithEvents btnSqlDB_New As System.Windows.Forms.Button
    Friend WithEvents grpFastDBLoadCredentials As System.Windows.Forms.GroupBox
    Friend WithEvents cboAccpacLoginDB As System.Windows.Forms.ComboBox
    Friend WithEvents cboAccpacDB_add As System.Windows.Forms.ComboBox
    Private WithEvents grpFastDBCheckTarget As System.Windows.Forms.GroupBox
    Friend WithEvents cboIntegrityCompany_Add As System.Windows.Forms.ComboBox
    Friend WithEvents grpFastDBCheckCredentials As System.Windows.Forms.GroupBox
    Private WithEvents lblTargetIntegrityServer As System.Windows.Forms.Label
    Private WithEvents cboIntegrityServerName As System.Windows.Forms.ComboBox
    Private WithEvents lblTargetIntegrityLoginID As System.Windows.Forms.Label
    Private WithEvents txtIntegrityServerLoginID As System.Windows.Forms.TextBox
    Private WithEvents cboIntegrityDatabaseName As System.Windows.Forms.ComboBox
    Private WithEvents lblIntegrityDatabase As System.Windows.Forms.Label
    Friend WithEvents btnIntegrityServerSignonTest As System.Windows.Forms.Button
    Private WithEvents txtIntegrityServerPassword As System.Windows.Forms.TextBox
    Private WithEvents lblIntegrityServerPassword As System.Windows.Forms.Label
    Friend WithEvents btnIntegrityAccpacDB_New As System.Windows.Forms.Button
End Class
