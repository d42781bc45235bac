' Loads the setup form's state from an XML settings file and mirrors it into the controls. The
' constructor picks the file either from a single command-line argument or from the last-used
' path, and deserializes it into `_mySettings` with XmlSerializer; both readers also push the
' credential collections into form-level properties. `UpdateForm` copies the settings into the
' controls and then re-runs the mode and checkbox handlers so the dependent controls match. The
' company add and remove handlers keep `LstAccpacDB` and the FastDB load credentials in step.
' `_myTools` is rebuilt around the current settings and `txtLog` whenever the settings change.
Imports System.IO
Imports System.Xml.Serialization

Partial Public Class frmSetup
    Inherits Form

    ''' <summary>
    ''' Starts as a parameterless Tools so the event-log writes in `ReadStartupSettings` and
    ''' `ReadSettings` have an instance to call before the constructor replaces it with one bound to
    ''' the settings and `txtLog`.
    ''' </summary>
    Private _myTools As New Tools
    Private _nonNumberEntered As Boolean = False     'var to keep track of non numeric input by the user in numeric textboxes
    Private _bDisplayed As Boolean = False
    Private _bAccpacApiLoaded As Boolean = False
    ''' <summary>
    ''' Drive and folder currently mapped, compared in `UpdateForm` against the drive and folder
    ''' held in the settings.
    ''' </summary>
    Private _sMappedDrive As String = String.Empty
    Private _sMappedFolder As String = String.Empty
    Private _dFastDbLoadCredentials As New Dictionary(Of String, Credentials)
    Private _dFastDbCheckCredentials As New Dictionary(Of String, Credentials)
    Private _dMssqlDatabases As New Dictionary(Of String, MSSQLDatabase)
    Private _orgInfo As New Dictionary(Of String, OrgInfo)

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        cboMyMode.Items.Clear()
        cboMyMode.Items.Add(My.Settings.MODE_BACKUP)
        cboMyMode.Items.Add(My.Settings.MODE_RESTORE)
        ' The scheduled-task buttons appear only when the OS major version is 6 or higher.
        btnCreateScheduledTask.Visible = (Environment.OSVersion.Version.Major >= 6)
        btnStartTaskScheduler.Visible = (Environment.OSVersion.Version.Major >= 6)
        Text = Application.ProductName

        ' Element 0 of `GetCommandLineArgs` is the program itself, so a length of 2 means exactly
        ' one argument, the settings file path. Any other count, including none or several
        ' arguments, opens the interactive setup path.
        Select Case Environment.GetCommandLineArgs.Length
            Case 2
                _mySettings = ReadStartupSettings()
                ' If the startup file is missing, unreadable or has an unknown mode, `End` stops
                ' the process at once without showing the form.
                If _mySettings IsNot Nothing Then
                    _myTools = New Tools(_mySettings, txtLog)
                Else
                    End
                End If
            Case Else
                LoadOrgs()
                ' With no remembered file, the path defaults to the configured file name inside
                ' the user's Personal (Documents) folder.
                If My.Settings.LAST_XML_FILE = String.Empty Then
                    txtSettingsFile.Text = _myTools.AppendPath(Environment.GetFolderPath(Environment.SpecialFolder.Personal), My.Settings.DEFAULT_SETTINGS_XML_FILE)
                Else
                    txtSettingsFile.Text = My.Settings.LAST_XML_FILE
                End If
                _mySettings = ReadSettings()
                _myTools = New Tools(_mySettings, txtLog)
        End Select
        cboLogLevel.Items.Clear()
        cboLogLevel.Items.Add(My.Settings.LOG_LEVEL_DETAIL)
        cboLogLevel.Items.Add(My.Settings.LOG_LEVEL_SUMMARY)
        lblSmtpServer.Text = My.Resources.MAIL_SERVER_LABEL

    End Sub

    ''' <summary>
    ''' Reads the file named by the single command-line argument and returns Nothing on any failure.
    ''' A missing file or a read or parse exception is written to the Application event log before
    ''' Nothing is returned.
    ''' </summary>
    Private Function ReadStartupSettings() As SOXBackupSettings
        'read the xml document into the struct
        Dim result As New SOXBackupSettings
        Dim sFile As String

        sFile = Environment.GetCommandLineArgs.GetValue(1)

        If File.Exists(sFile) Then

            Try
                'Open the file written above and read values from it

                Using reader As New StreamReader(sFile)
                    'the object that will do the serialization/deserialization
                    Dim mySerializer As New XmlSerializer(result.GetType)
                    'reads the XML file and creates the object with the settings
                    result = CType(mySerializer.Deserialize(reader), SOXBackupSettings)

                    'recover the fastdbcredentials from the settings and put them in a dictionary
                    FastDbLoadCredentials = result.FastDBLoadSettings
                    FastDbCheckCredentials = result.FastDBCheckSettings
                    MssqlServerDatabases = result.MSSQLDatabaseSettings

                    ' `Setup` is set to False only on this command-line path; `ReadSettings`
                    ' leaves it as loaded.
                    result.Setup = False
                    result.ClearChanged()
                    ' Mode is compared in upper case, so "backup" matches a configured "Backup".
                    ' Only on a match is the file path copied into `txtSettingsFile`.
                    Select Case result.Mode.ToUpper
                        Case My.Settings.MODE_BACKUP.ToUpper, My.Settings.MODE_RESTORE.ToUpper
                            txtSettingsFile.Text = sFile
                            Return result
                        Case Else
                            ' An unrecognized mode returns Nothing without any event-log entry,
                            ' which makes the constructor end the process.
                            Return Nothing
                    End Select
                End Using
            Catch ex As Exception
                _myTools.WriteToEventLog(String.Format(My.Resources.ERROR_SETTINGS_FILE_INVALID, sFile, lblSettingsFile.Text), Application.ProductName, EventLogEntryType.Error, "Application")
            End Try
        Else
            _myTools.WriteToEventLog(String.Format(My.Resources.ERROR_SETTINGS_FILE_NOT_EXIST, sFile, lblSettingsFile.Text), Application.ProductName, EventLogEntryType.Error, "Application")
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Interactive counterpart of `ReadStartupSettings`: it never returns Nothing. A missing file
    ''' or an unknown mode gives a fresh `SOXBackupSettings`. After an exception the current
    ''' `result` is returned: the defaults if deserializing failed, or the loaded object if a later
    ''' step threw.
    ''' </summary>
    Private Function ReadSettings() As SOXBackupSettings
        'read the xml document into the struct
        Dim result As New SOXBackupSettings

        If File.Exists(txtSettingsFile.Text) Then
            Try
                'Open the file written above and read values from it
                Using reader As New StreamReader(txtSettingsFile.Text)
                    'the object that will do the serialization/deserialization
                    Dim mySerializer As New XmlSerializer(result.GetType)
                    'reads the XML file and creates the object with the settings
                    result = CType(mySerializer.Deserialize(reader), SOXBackupSettings)

                    'recover the fastdbcredentials from the settings and put them in a dictionary
                    FastDbLoadCredentials = result.FastDBLoadSettings
                    FastDbCheckCredentials = result.FastDBCheckSettings
                    MssqlServerDatabases = result.MSSQLDatabaseSettings

                    result.ClearChanged()
                    Select Case result.Mode.ToUpper
                        Case My.Settings.MODE_BACKUP.ToUpper, My.Settings.MODE_RESTORE.ToUpper
                            Return result
                        Case Else
                            Return New SOXBackupSettings
                    End Select
                End Using
            Catch ex As Exception
                ' The failure is logged to the event log, not shown to the user, and the method
                ' falls through to return `result`.
                _myTools.WriteToEventLog(String.Format(My.Resources.ERROR_READ_SETTINGS, Application.ProductName, txtSettingsFile.Text), Application.ProductName, EventLogEntryType.Error, "Application")
            End Try
        End If
        Return result
    End Function

    ''' <summary>
    ''' Pushes `_mySettings` into every tab's controls. The product code is overwritten from the
    ''' license first, so the Tools instance built next and everything saved later carry the
    ''' licensed code.
    ''' </summary>
    Private Sub UpdateForm()
        'ensure that the productcode from the license information is always used
        _mySettings.ProductCode = _licenseInformation.ProductCode
        _myTools = New Tools(_mySettings, txtLog)
        Text = _mySettings.ProductName
        'main tab
        cboMyMode.Text = _mySettings.Mode
        TabBackupRestore.Text = cboMyMode.Text
        'accpac service tab
        TabSQLDatabases.Text = String.Format(My.Resources.BACKUP_RESTORE_MSSQL_DATABASES, cboMyMode.Text)
        cboAccpacVersion.SelectedItem = _mySettings.AccpacVersion
        txtTaskName.Text = _mySettings.JobName
        txtAccpacUser.Text = _mySettings.AccpacUser
        txtAccpacPass.Text = _mySettings.AccpacClearPassword
        cboAccpacLoginDB.Text = _mySettings.AccpacLoginDB
        txtWorkingFolder.Text = _mySettings.WorkingFolder

        cboAccpacDB_add.Text = String.Empty
        ClearFastDbToolsSettings()
        ' The pending FastDB fields are cleared before the company list is refilled, so no
        ' half-entered credentials stay beside the loaded list.
        SetListValues(LstAccpacDB, _mySettings.AccpacDatabases)

        'backup sql databases
        ClearSqldbSettings()
        LstSqlDB.Items.Clear()
        If _mySettings.MSSQLDatabaseSettings.Count > 0 Then
            ' Inserting at `Items.Count` appends, so the list keeps the order of
            ' `MSSQLDatabaseSettings`. The last entry is then selected.
            For Each FastDBMSSQLDatabase As MSSQLDatabase In _mySettings.MSSQLDatabaseSettings
                LstSqlDB.Items.Insert(LstSqlDB.Items.Count, FastDBMSSQLDatabase.Key)
            Next
            LstSqlDB.SelectedIndex = LstSqlDB.Items.Count - 1
        End If


        ' The shared folder group is shown only when LicensedToLansaTra is set.
        grpAccpacSharedFolder.Visible = _licenseInformation.LicensedToLansaTra
        DriveList.Text = _mySettings.SharedDrive
        txtAccpacSharedFolderPath.Text = _mySettings.SharedFolder

        ' The mapping message appears only in interactive use, when the shared folder group is
        ' visible and the Accpac API is loaded. It also needs a mapped or configured folder that
        ' differs in drive or folder from the settings. For example, drive F: is mapped but the
        ' settings name G:.
        If Interactive() Then
            If grpAccpacSharedFolder.Visible And AccpacIsLoaded Then
                If _sMappedFolder <> String.Empty Or txtAccpacSharedFolderPath.Text <> String.Empty Then
                    If _sMappedFolder <> txtAccpacSharedFolderPath.Text Or _sMappedDrive <> DriveList.Text Then
                        MessageBox.Show(String.Format(My.Resources.MSG_CANNOT_MAP_DRIVE, grpAccpacSharedFolder.Text, _mySettings.ProductName, lblSharedDrive.Text, _
                                                      _sMappedDrive, lblSharedFolder.Text, _sMappedFolder), _mySettings.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End If
        End If

        'shared folders
        chkBackupSharedFolder.Checked = _mySettings.BackupSharedFolder
        SetListValues(lstSharedFolderSelect, _mySettings.SharedFolderSelect)
        txtTargetFolder.Text = _mySettings.TargetFolder
        txtNumberOfArchives.Text = _mySettings.NumberOfArchives
        ' `Tag` keeps a copy of the text as loaded from the settings.
        txtNumberOfArchives.Tag = txtNumberOfArchives.Text
        chkRestoreOrgsTable.Checked = _mySettings.RestoreOrgsTable

        'integrity check
        chkDataIntegrity.Checked = _mySettings.IntegrityCheck
        txtDaysToKeepIntegrityLogs.Text = _mySettings.NumberOfDaysToKeepIntegrityCheckLogs
        txtDaysToKeepIntegrityLogs.Tag = txtDaysToKeepIntegrityLogs.Text

        cboIntegrityCompany_Add.Text = String.Empty
        ClearFastDbCheckSettings()

        SetListValues(lstIntegrityCompany, _mySettings.IntegrityCompany)
        txtIntegrityLogPath.Text = _mySettings.IntegrityLogPath

        'ftp tab
        chkFtpUpload.Checked = _mySettings.FtpFiles
        txtFtpServer.Text = _mySettings.FtpServer
        txtFtpID.Text = _mySettings.FtpUser
        txtFtpPass.Text = _mySettings.FtpClearPassword
        txtFtpRemotePath.Text = _mySettings.FtpRemotePath
        txtFtpMaxDelay.Text = _mySettings.FtpMaxDelay
        txtFtpDelay.Text = _mySettings.FtpDelay
        txtFileSize.Text = _mySettings.FtpFileSize
        cboFileSizeUOM.Text = _mySettings.FtpFileSizeUnit
        chkFtpLeaveFiles.Checked = _mySettings.FtpLeaveFiles
        chkKeepDownloadFiles.Checked = _mySettings.KeepDownloadFiles
        chkFtpEnableSSL.Checked = _mySettings.FtpEnableSSL
        ' `FtpProtocol` is used directly as the combo index, so it must lie within the combo's
        ' item range.
        cboFtpProtocol.SelectedIndex = _mySettings.FtpProtocol

        txtFtpPort.Text = CStr(_mySettings.FtpPort)
        'my logging settings
        chkSendMailTo.Checked = _mySettings.MailSendLog
        txtMailFrom.Text = _mySettings.MailFrom
        txtMailTo.Text = _mySettings.MailTo
        txtSmtpServer.Text = _mySettings.MailServer
        txtSmtpPort.Text = _mySettings.MailPort
        chkSmtpEnableSSL.Checked = _mySettings.SMTPEnableSSL
        txtSMTPAccountName.Text = _mySettings.SMTPAccountName
        txtSMTPPassword.Text = _mySettings.SMTPClearPassword
        txtMailSubject.Text = _mySettings.MailSubject
        chkMailZipAttachedFiles.Checked = _mySettings.MailZipAttachments

        cboLogLevel.Text = _mySettings.LogLevel

        ' The FastDB checkboxes start disabled and are enabled only for product code "100009". The
        ' load credentials group stays disabled here and is left to the FastDB handler called
        ' below.
        chkUseFastDbTools.Enabled = False
        grpFastDBLoadCredentials.Enabled = False
        chkUseFastDbCheck.Enabled = False

        Select Case _licenseInformation.ProductCode
            Case "100009"
                chkUseFastDbTools.Enabled = True
                chkUseFastDbCheck.Enabled = True
        End Select

        ' The handlers are called directly only after every value is set, so the enabling and
        ' visibility they apply reflect the loaded settings; mode comes first.
        cboMyMode_SelectedIndexChanged()
        chkUseFastDBTools_CheckedChanged()
        chkDataIntegrity_CheckedChanged()
        chkBackupSharedFolder_CheckedChanged()
        chkFtpUpload_CheckedChanged()
        chkSendMailTo_CheckedChanged()

    End Sub

    ''' <summary>
    ''' The org id is captured before `RemoveListItem` changes the selection. When nothing is
    ''' selected, an empty id is passed to `RemoveFastDbLoadCredentials`.
    ''' </summary>
    Private Sub btnAccpacDB_Remove_Click(sender As Object, e As EventArgs) Handles btnAccpacDB_Remove.Click
        Dim sOrgId As String
        'remove a company from both the list and the dictionary
        If LstAccpacDB.Text <> String.Empty Then
            sOrgId = LstAccpacDB.Items.Item(LstAccpacDB.SelectedIndex)
        Else
            sOrgId = String.Empty
        End If
        RemoveListItem(LstAccpacDB)
        RemoveFastDbLoadCredentials(sOrgId)
    End Sub

    ''' <summary>
    ''' Checks the fields in this order: server, login ID, database, then the restore-as company
    ''' only in restore mode. The first blank one gets a message naming its label and returns False.
    ''' The password is not checked.
    ''' </summary>
    Private Function FastDbToolsCredentialsValid() As Boolean
        If cboServerName.Text = String.Empty Then
            MsgBox(String.Format(My.Resources.ERROR_BLANK, lblTargetServer.Text), MsgBoxStyle.Exclamation, Text)
            Return False
        Else
            If txtServerLoginID.Text = String.Empty Then
                MsgBox(String.Format(My.Resources.ERROR_BLANK, lblTargetLoginID.Text), MsgBoxStyle.Exclamation, Text)
                Return False
            Else
                If cboDatabaseName.Text = String.Empty Then
                    MsgBox(String.Format(My.Resources.ERROR_BLANK, lblDatabase.Text), MsgBoxStyle.Exclamation, Text)
                    Return False
                Else
                    If cboMyMode.Text.ToString.ToUpper = My.Settings.MODE_RESTORE.ToUpper Then
                        If cboAccpacDBRestoreAs.Text = String.Empty Then
                            MsgBox(String.Format(My.Resources.ERROR_BLANK, lblAccpacRestoreAsDB.Text), MsgBoxStyle.Exclamation, Text)
                            Return False
                        End If
                    End If
                End If
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' A company name is required. With FastDB tools checked, the credentials must pass validation
    ''' and are copied from the form; otherwise the stored credentials carry only `OrgID`. They are
    ''' stored before the list add, and the inputs are cleared only when `AddListItem` returns True.
    ''' </summary>
    Private Sub btnAccpacDB_Add_Click(sender As Object, e As EventArgs) Handles btnAccpacDB_Add.Click
        Dim mySettings As New Credentials
        If cboAccpacDB_add.Text = String.Empty Then
            MsgBox(String.Format(My.Resources.ERROR_BLANK, lblAccpacDB.Text), MsgBoxStyle.Exclamation, Text)
            Exit Sub
        Else
            'validate the fast db credential information
            If chkUseFastDbTools.Checked Then
                If Not FastDbToolsCredentialsValid() Then
                    Exit Sub
                End If
            End If

            mySettings.OrgID = cboAccpacDB_add.Text

            If chkUseFastDbTools.Checked Then
                mySettings.ServerName = cboServerName.Text
                mySettings.UserID = txtServerLoginID.Text
                mySettings.ClearPassword = txtServerPassword.Text
                mySettings.Database = cboDatabaseName.Text
                mySettings.OrgIDRestoreAs = cboAccpacDBRestoreAs.Text
            End If

            SetFastDbLoadCredentials(mySettings)
            If AddListItem(LstAccpacDB, cboAccpacDB_add.Text) Then
                cboAccpacDB_add.Text = String.Empty
                ClearFastDbToolsSettings()
            End If
        End If
    End Sub

    ''' <summary>
    ''' `AccpacIsLoaded` is set True before the sign-on attempt, so it stays True even when
    ''' `SignMeOn` fails and Nothing is returned.
    ''' </summary>
    Private Function SignOnToAccpac(user As String, password As String, db As String, version As String) As SignOn53
        Dim mySignOn As New SignOn53(_myTools)
        AccpacIsLoaded = True
        If mySignOn.SignMeOn(user, password, db, version) Then
            Return mySignOn
        End If
        Return Nothing
    End Function

End Class
