Option Strict On
Option Explicit On

Imports LansaTra.DBTestLib
Imports Microsoft.Win32.TaskScheduler
Imports Chilkat
Imports System.Data.SqlClient
Imports DBToolsLib
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
Imports System.Security.Cryptography
Imports LansaTra.AccpacAPI
Imports System.IO.Compression
Imports System.ComponentModel
Imports LansaTra.DBTestLib.Db

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSetup
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents chkUseFastDbCheck As CheckBox
    Friend WithEvents lblIntegrityDB As Label
    Friend WithEvents btnIntegrityCompany_Add As Button
    Friend WithEvents btnIntegrityCompany_Remove As Button
    Friend WithEvents chkKeepDownloadFiles As CheckBox
    Friend WithEvents ArchiveToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents cboAccpacDBRestoreAs As ComboBox
    Friend WithEvents lblAccpacRestoreAsDB As Label
    Friend WithEvents btnStartTaskScheduler As Button
    Friend WithEvents btnCreateScheduledTask As Button
    Friend WithEvents lblIntegrityLogs As Label
    Friend WithEvents lblDaysToKeepIntegrityLogs As Label
    Friend WithEvents txtDaysToKeepIntegrityLogs As TextBox
    Friend WithEvents chkFtpEnableSSL As CheckBox
    Friend WithEvents lblFtpProtocol As Label
    Friend WithEvents cboFtpProtocol As ComboBox
    Friend WithEvents chkMailZipAttachedFiles As CheckBox

    ''' <summary>
    ''' A Const is fixed when the code is compiled, so a different grace period takes effect only
    ''' after a rebuild.
    ''' </summary>
    Const LicenseGracePeriod As Integer = 30 ' # of days grace when license expires
    Const DecompressMenuItemPrefix = "Decompress_"
    Const YourCompanyEmail As String = "emailto@yourcompany.com"
    ''' <summary>
    ''' The job settings shared by Process, MailLog and the handlers below; btnSettingsFile_Click
    ''' replaces this instance with one freshly read from the chosen file.
    ''' </summary>
    Dim _mySettings As SOXBackupSettings
    ''' <summary>
    ''' Created and loaded in frmSetup_Load; ShowLicense saves it only after the licence dialog
    ''' returns OK.
    ''' </summary>
    Dim _licenseInformation As LicenseInformation
    ''' <summary>
    ''' Files gathered during one run for MailLog to send; Process starts a new list, and MailLog
    ''' sends only the paths that still exist on disk.
    ''' </summary>
    Dim _attachments As List(Of String)
    ''' <summary>
    ''' Cache behind ServerNames, filled on first read, so the registry is read only once for each
    ''' form.
    ''' </summary>
    Private _serverNames As List(Of String)
    Private _meter As Meter
    Dim _orgs As AccpacOrgs

    ''' <summary>
    ''' The licence is loaded before UpdateForm so the form reflects it; frmSetup_Shown then decides
    ''' whether to run the job or offer the licence dialog.
    ''' </summary>
    Private Sub frmSetup_Load(sender As Object, e As EventArgs) Handles Me.Load
        _licenseInformation = New LicenseInformation
        _licenseInformation.Load()
        UpdateForm()
    End Sub

    ''' <summary>
    ''' An unattended start runs the job and closes. An interactive start offers the licence dialog
    ''' when the licence is not valid; the window stays usable either way.
    ''' </summary>
    Private Sub frmSetup_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Process runs here, after Load has prepared the form, and Close ends the window once the
        ' job returns.
        If Not Interactive() Then
            Process()
            Close()
        ElseIf Not CBool(LicenseValid()) Then
            ShowLicense()
        End If
    End Sub

    Private Sub ShowLicense()
        ' The dialog gets the same _licenseInformation instance; only on OK is it saved and the
        ' form redrawn from it, otherwise nothing is written.
        Dim myLicense As New License(_licenseInformation, _mySettings.ProductName, _mySettings.ProductTitle, _mySettings.UrlLatestFeatures)
        If myLicense.ShowDialog(Me) = DialogResult.OK Then
            _licenseInformation.Save()
            UpdateForm()
        End If
    End Sub

    Private Shared Function Interactive() As Boolean
        Return SOXBackupSettings.Interactive
    End Function

    Private Property AccpacIsLoaded As Boolean
        Get
            Return _bAccpacApiLoaded
        End Get
        Set(value As Boolean)
            _bAccpacApiLoaded = value
        End Set
    End Property

    ''' <summary>
    ''' Exposed as a list but stored as a dictionary keyed by OrgID, so a lookup by company is
    ''' direct; the setter throws when two credentials share an OrgID or the list is Nothing.
    ''' </summary>
    Private Property FastDbLoadCredentials As List(Of Credentials)
        Get
            Return _dFastDbLoadCredentials.Values.ToList()
        End Get
        Set(value As List(Of Credentials))
            _dFastDbLoadCredentials = value.ToDictionary(Function(c) c.OrgID)
        End Set
    End Property

    Private Property FastDbCheckCredentials As List(Of Credentials)
        Get
            Return _dFastDbCheckCredentials.Values.ToList()
        End Get
        Set(value As List(Of Credentials))
            _dFastDbCheckCredentials = value.ToDictionary(Function(c) c.OrgID)
        End Set
    End Property

    ''' <summary>
    ''' Keyed by each database's Key; the setter has the same rule, so duplicate keys or a Nothing
    ''' list throw.
    ''' </summary>
    Private Property MssqlServerDatabases As List(Of MSSQLDatabase)
        Get
            Return _dMssqlDatabases.Values.ToList()
        End Get
        Set(value As List(Of MSSQLDatabase))
            _dMssqlDatabases = value.ToDictionary(Function(d) d.Key)
        End Set
    End Property

    ''' <summary>
    ''' The company's saved credentials, or empty ones (no server) when none are saved.
    ''' </summary>
    Private Function GetFastDbLoadCredentials(sOrgId As String) As Credentials
        Return SavedCredentials(_dFastDbLoadCredentials, sOrgId)
    End Function

    Private Function GetFastDbCheckCredentials(sOrgId As String) As Credentials
        Return SavedCredentials(_dFastDbCheckCredentials, sOrgId)
    End Function

    ''' <summary>
    ''' A missing company yields a new Credentials holding only its OrgID, so callers never get
    ''' Nothing; that new object is not stored until a Set method adds it.
    ''' </summary>
    Private Shared Function SavedCredentials(saved As Dictionary(Of String, Credentials), sOrgId As String) As Credentials
        If saved.ContainsKey(sOrgId) Then
            Return saved(sOrgId)
        End If
        Return New Credentials With {.OrgID = sOrgId}
    End Function

    Private Sub SetFastDbLoadCredentials(credentials As Credentials)
        ' The indexer adds or replaces, so saving the same OrgID twice leaves one entry.
        _dFastDbLoadCredentials(credentials.OrgID) = credentials
    End Sub

    Private Sub RemoveFastDbLoadCredentials(sOrgId As String)
        ' Removing a company that has no saved credentials does nothing and raises no error.
        _dFastDbLoadCredentials.Remove(sOrgId)
    End Sub

    Private Sub SetFastDbCheckCredentials(credentials As Credentials)
        _dFastDbCheckCredentials(credentials.OrgID) = credentials
    End Sub

    Private Sub RemoveFastDbCheckCredentials(sOrgId As String)
        _dFastDbCheckCredentials.Remove(sOrgId)
    End Sub

    Private Function GetMssqlServerDatabase(sKey As String) As MSSQLDatabase
        ' An unknown key yields a blank MSSQLDatabase, which is not added to the dictionary.
        If _dMssqlDatabases.ContainsKey(sKey) Then
            Return _dMssqlDatabases(sKey)
        End If
        Return New MSSQLDatabase
    End Function

    Private Sub RemoveTab(tab As TabPage)
        ' The Contains check lets a tab that is already hidden be removed again without error.
        If TabConfig.TabPages.Contains(tab) Then
            TabConfig.TabPages.Remove(tab)
        End If
    End Sub

    ''' <summary>
    ''' Puts the tab back just before beforeTab.
    ''' </summary>
    Private Sub AddTab(tab As TabPage, beforeTab As TabPage)
        If Not TabConfig.TabPages.Contains(tab) Then
            ' beforeTab must be on the control: IndexOf gives -1 for a missing page, and Insert
            ' refuses that index.
            TabConfig.TabPages.Insert(TabConfig.TabPages.IndexOf(beforeTab), tab)
        End If
    End Sub

    ''' <summary>
    ''' Runs the job behind the licence check, records how it went (ProcessMessage, as XML beside
    ''' the job's log) and mails the log when the job asks for it.
    ''' </summary>
    Private Sub Process()
        ' A new list for every run, so files gathered by an earlier run in the same session are
        ' not mailed again.
        _attachments = New List(Of String)
        ' Without a valid licence nothing runs, and no XML record or mail is produced.
        If Not CBool(LicenseValid()) Then
            Return
        End If
        Dim message As New ProcessMessage With {
            .Id = Guid.NewGuid().ToString(),
            .JobType = _mySettings.Mode,
            .version = Tools.BuildNumber,
            .servername = Environment.MachineName,
            .jobname = _mySettings.JobName,
            .orgids = _mySettings.OrgIDs.ToList(),
            .icheckorgids = _mySettings.CheckOrgIDs.ToList()}
        If _mySettings.FtpFiles Then
            message.ftpuser = _mySettings.FtpUser
            ' Leading slashes of the remote path are trimmed so only the separator added here
            ' stands between port and path; server srv, port 21 and path /backups give
            ' srv:21/backups.
            message.ftpurl = _mySettings.FtpServer & ":" & _mySettings.FtpPort & "/" & _mySettings.FtpRemotePath.TrimStart("/"c)
        End If
        ' Cleared before the job so the status below reflects only errors logged during this run.
        _myTools.ErrorEvents = False
        ' Mode is compared case-insensitively; any mode other than restore, an empty one included,
        ' runs the backup.
        If _mySettings.Mode.ToUpper() = My.Settings.MODE_RESTORE.ToUpper() Then
            SOXRestore()
        Else
            SOXBackup()
        End If
        message.timeend = DateTime.UtcNow
        ' A single logged error event or a pressed Cancel marks the whole run as failed.
        message.status = If(_myTools.ErrorEvents OrElse _mySettings.Canceled, My.Resources.STATUS_FAILED, My.Resources.STATUS_SUCCEEDED)
        ' The record goes beside the run's log under the same name with .xml, so a log job.log
        ' gives job.xml; an existing file is overwritten.
        Using writer As New IO.StreamWriter(IO.Path.ChangeExtension(_myTools.LogFile, ".xml"))
            Call New Xml.Serialization.XmlSerializer(GetType(ProcessMessage)).Serialize(writer, message)
        End Using
        ' Mailing comes after the record is written, so a mail failure changes neither the record
        ' nor the status it holds.
        If _mySettings.MailSendLog Then
            MailLog(message.status)
        End If
    End Sub

    ''' <summary>
    ''' Mails the Log tab (this run's log) with the run's attachments, zipped into one file when the
    ''' job asks for it. The subject's task, date/time and status parts are filled in.
    ''' </summary>
    Private Sub MailLog(sStatus As String)
        ' One step text serves both the success and the failure log line.
        Dim sStep As String = String.Format(My.Resources.MSG_MAIL_LOG, _mySettings.MailTo)
        ' Each placeholder in the subject is replaced; Now.ToString("g") gives the short date and
        ' time of the current culture, and Trim removes spaces left at either end by empty values.
        Dim sSubject As String = _mySettings.MailSubject.Replace(My.Settings.MAIL_SUBJECT_TASK, _mySettings.JobName).Replace(My.Settings.MAIL_SUBJECT_DATETIME, Now.ToString("g")).Replace(My.Settings.MAIL_SUBJECT_STATUS, sStatus).Trim()
        ' Attachments whose files have gone since they were gathered are dropped, so the mail
        ' never points at a missing file.
        Dim files As List(Of String) = _attachments.Where(AddressOf IO.File.Exists).ToList()
        Try
            ' With no files the zip step is skipped and the mail goes out with the empty list.
            If _mySettings.MailZipAttachments AndAlso files.Count > 0 Then
                ' The zip name comes from COMPRESSION_FILENAME without its extension: Backup.zip
                ' gives Backup_Logs.zip in the working folder.
                Dim sZip As String = _myTools.AppendPath(_mySettings.WorkingFolder, IO.Path.GetFileNameWithoutExtension(My.Settings.COMPRESSION_FILENAME) & "_Logs.zip")
                ' ZipArchiveMode.Create needs a file that does not yet exist, so any zip left by
                ' an earlier run is deleted first; deleting an absent file does nothing.
                IO.File.Delete(sZip)
                Using zip As IO.Compression.ZipArchive = IO.Compression.ZipFile.Open(sZip, IO.Compression.ZipArchiveMode.Create)
                    For Each sFile As String In files
                        ' Entries take only the file name, dropping folders, so the zip is flat.
                        IO.Compression.ZipFileExtensions.CreateEntryFromFile(zip, sFile, IO.Path.GetFileName(sFile))
                    Next
                End Using
                ' The zip then becomes the single attachment in place of the separate files.
                files = New List(Of String) From {sZip}
            End If
            ' The body is the text of the Log tab, which is this run's log.
            _myTools.SendMail(_mySettings.MailTo, _mySettings.MailFrom, _mySettings.MailServer, _mySettings.MailPort, sSubject, txtLog.Text, _mySettings.SMTPEnableSSL, _mySettings.SMTPAccountName, _mySettings.SMTPClearPassword, files)
            _myTools.LogIt(String.Format(My.Resources.MSG_SUCCEEDED, sStep), EventLogEntryType.Information)
        Catch ex As Exception
            ' The exception text is logged indented before the failure line; no exception leaves
            ' MailLog, so Process still completes.
            _myTools.LogIt("    " & ex.Message, EventLogEntryType.Information)
            _myTools.LogIt(String.Format(My.Resources.MSG_FAILED, sStep), EventLogEntryType.Error)
        End Try
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Cancel only sets the flag, which the running job has to check; the button is disabled so
        ' a second click does nothing until DisableControls enables it again.
        btnCancel.Enabled = False
        _mySettings.Canceled = True
    End Sub

    ''' <summary>
    ''' Picks how CheckDataIntegrity checks a company: signed on to it through Sage 300, or by the
    ''' fast check straight on its database.
    ''' </summary>
    Private ReadOnly Property LoginToAccpacToCheckIntegrity As Boolean
        Get
            ' Read from the program's own settings rather than from the job's settings file.
            Return My.Settings.LoginToAccpacToCheckIntegrity
        End Get
    End Property

    ''' <summary>
    ''' While a run goes on, only Cancel can be used.
    ''' </summary>
    Private Sub DisableControls()
        ' The flag is cleared here so a Cancel from an earlier run cannot stop the new one; a run
        ' must therefore call this before it starts.
        _mySettings.Canceled = False
        TabConfig.Enabled = False
        MenuStrip1.Enabled = False
        btnProcess.Enabled = False
        btnClose.Enabled = False
        btnCreateScheduledTask.Enabled = False
        btnStartTaskScheduler.Enabled = False
        btnCancel.Enabled = True
        btnCancel.Visible = True
    End Sub

    Private Sub EnableControls()
        TabConfig.Enabled = True
        MenuStrip1.Enabled = True
        btnProcess.Enabled = True
        btnClose.Enabled = True
        btnCreateScheduledTask.Enabled = True
        btnStartTaskScheduler.Enabled = True
        ' Only visibility is reset; DisableControls enables Cancel again for the next run.
        btnCancel.Visible = False
    End Sub

    Private Sub LogLicense()
        _myTools.LogIt("    " & String.Format(My.Resources.MSG_LICENSE_LOG, _licenseInformation.Licensee, _licenseInformation.FormattedLicenseKey, _licenseInformation.DateExpired), EventLogEntryType.Information)
    End Sub

    ''' <summary>
    ''' Maps the drive and remembers the mapping, which stays until the program ends.
    ''' </summary>
    Private Function MapDrive(sDrive As String, sFolder As String) As Boolean
        ' The drive and folder are remembered only on success, so a failed mapping keeps the
        ' earlier values.
        If Not _myTools.MapDrive(sDrive, sFolder) Then
            Return False
        End If
        _sMappedDrive = sDrive
        _sMappedFolder = sFolder
        Return True
    End Function

    ''' <summary>
    ''' Deletes the file from the job's server, so that no old upload list stands there while new
    ''' files arrive. A failure is retried with the upload's back-off and then left to the upload,
    ''' which replaces the file; False only when Cancel is pressed.
    ''' </summary>
    Private Function RetryDeleteFile(sFileName As String) As Boolean
        ' nAttempt starts at 1 and grows with each failure; the loop ends when the delete succeeds
        ' or BinaryExponentialBackoff returns False.
        Dim nAttempt As Integer = 1
        While Not _myTools.DeleteRemoteFile(sFileName)
            If Not _myTools.BinaryExponentialBackoff(nAttempt) Then
                Exit While
            End If
            nAttempt += 1
        End While
        ' The result reflects only the Cancel button, not whether the delete succeeded.
        Return Not _myTools.CancelButtonPressed()
    End Function

    ''' <summary>
    ''' Anchored, so only names of exactly four digits, underscore, two digits, underscore, two
    ''' digits count as archives; anything with extra text is never deleted.
    ''' </summary>
    Private Shared ReadOnly DatedFolder As New Text.RegularExpressions.Regex("^\d{4}_\d{2}_\d{2}$")

    ''' <summary>
    ''' Keeps the NumberOfArchives newest dated archive folders (yyyy_MM_dd) of the target folder.
    ''' </summary>
    Private Sub RemoveArchiveDirectories()
        If _mySettings.TargetFolder = String.Empty OrElse Not IO.Directory.Exists(_mySettings.TargetFolder) Then
            Return
        End If
        ' Zero-padded year_month_day names sort by text in date order, so descending by name puts
        ' the newest first.
        Dim archives = New IO.DirectoryInfo(_mySettings.TargetFolder).GetDirectories().Where(Function(d) DatedFolder.IsMatch(d.Name)).OrderByDescending(Function(d) d.Name)
        ' Math.Max keeps at least one archive even when NumberOfArchives is 0 or negative; with
        ' NumberOfArchives 3 and five dated folders, the two oldest go. ToList fixes the list
        ' before any folder is deleted.
        For Each old As IO.DirectoryInfo In archives.Skip(Math.Max(_mySettings.NumberOfArchives, 1)).ToList()
            ' True deletes the folder with all its contents.
            old.Delete(True)
            _myTools.LogIt("    " & String.Format(My.Resources.MSG_ARCHIVE_REMOVED, old.FullName), EventLogEntryType.Information)
        Next
    End Sub

    ''' <summary>
    ''' Deletes the integrity check logs (ORG_DIC_yyyy_MM_dd.log) of the log path that are older
    ''' than NumberOfDaysToKeepIntegrityCheckLogs days; 0 keeps them all.
    ''' </summary>
    Private Sub RemoveIntegrityCheckFiles()
        ' Nothing is deleted when no positive day count is set or the log path is blank or
        ' missing.
        If _mySettings.NumberOfDaysToKeepIntegrityCheckLogs <= 0 OrElse _mySettings.IntegrityLogPath = String.Empty OrElse Not IO.Directory.Exists(_mySettings.IntegrityLogPath) Then
            Return
        End If
        ' The cutoff is midnight of the job's date less the kept days; with 7 days, a log dated
        ' exactly 7 days earlier stays, because the compare below is strict.
        Dim dOldest As Date = _mySettings.TodaysDate.Date.AddDays(-_mySettings.NumberOfDaysToKeepIntegrityCheckLogs)
        For Each sFile As String In IO.Directory.GetFiles(_mySettings.IntegrityLogPath, "*_DIC_*.log")
            Dim sDate As String = IO.Path.GetFileNameWithoutExtension(sFile)
            Dim dLog As Date
            ' The date is read from the last ten characters of the name; a name whose tail does
            ' not parse as year_month_day is left in place.
            If Date.TryParseExact(sDate.Substring(sDate.Length - 10), "yyyy_MM_dd", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dLog) AndAlso dLog < dOldest Then
                IO.File.Delete(sFile)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Logs each file of the archive folder with its size.
    ''' </summary>
    Private Sub LogArchiveContents()
        ' Without an archive folder nothing is logged, not even the heading.
        If Not IO.Directory.Exists(_mySettings.ArchiveFolder) Then
            Return
        End If
        _myTools.LogIt(String.Format(My.Resources.MSG_ARCHIVE_CONTENTS, _mySettings.ArchiveFolder), EventLogEntryType.Information)
        ' All subfolders are included, sorted by full path so the listing is steady from run to
        ' run.
        For Each sFile As String In IO.Directory.GetFiles(_mySettings.ArchiveFolder, "*", IO.SearchOption.AllDirectories).OrderBy(Function(f) f)
            ' Paths are shown relative to the archive folder: ArchiveFolder C:\Arc and file
            ' C:\Arc\db\a.bak log as db\a.bak (1,024 bytes), N0 adding group separators.
            _myTools.LogIt(String.Format("    {0} ({1:N0} bytes)", sFile.Substring(_mySettings.ArchiveFolder.Length).TrimStart(IO.Path.DirectorySeparatorChar), New IO.FileInfo(sFile).Length), EventLogEntryType.Information)
        Next
    End Sub

    ''' <summary>
    ''' Returns DialogResult so it can be wrapped in the Func that cboDatabaseName_DropDown passes
    ''' to BeginInvoke.
    ''' </summary>
    Private Function ShowDBLookupError(ex As Exception) As DialogResult
        Return MessageBox.Show(ex.Message, _mySettings.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Function

    ''' <summary>
    ''' The SQL Server instances of this computer, as their setup records them in the registry:
    ''' "(local)" for the default instance, "(local)\NAME" for a named one.
    ''' </summary>
    Private ReadOnly Property ServerNames As List(Of String)
        Get
            If _serverNames Is Nothing Then
                _serverNames = New List(Of String)
                ' OpenSubKey returns Nothing when the key is absent, leaving the list empty.
                Using instances As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Microsoft SQL Server\Instance Names\SQL")
                    If instances IsNot Nothing Then
                        For Each sInstance As String In instances.GetValueNames()
                            ' Each value name is an instance name; the default instance
                            ' MSSQLSERVER is matched without regard to case.
                            _serverNames.Add(If(sInstance.ToUpper() = "MSSQLSERVER", "(local)", "(local)\" & sInstance))
                        Next
                    End If
                End Using
            End If
            Return _serverNames
        End Get
    End Property

    ''' <summary>
    ''' The databases of the server; a failure to connect is the caller's to show.
    ''' </summary>
    Private Function Databases(sServer As String, sLogin As String, sPassword As String) As List(Of String)
        Dim result As New List(Of String)
        ' Connects to master so every database of the server can be listed.
        Using conn As New SqlClient.SqlConnection(_myTools.BuildConnectionString(sServer, sLogin, sPassword, "master"))
            conn.Open()
            ' Connection and query errors are not caught here and reach the caller.
            Using rdr As SqlClient.SqlDataReader = New SqlClient.SqlCommand("SELECT name FROM sys.databases ORDER BY name", conn).ExecuteReader()
                While rdr.Read()
                    result.Add(rdr.GetString(0))
                End While
            End Using
        End Using
        Return result
    End Function

    Private Function SqldbCredentialsValid(bDatabaseRequired As Boolean) As Boolean
        ' The fields are checked in this order and only the first blank one is reported, named by
        ' its label; the database counts only when bDatabaseRequired is True.
        If cboSQLServerName.Text = String.Empty Then
            MsgBox(String.Format(My.Resources.ERROR_BLANK, lblSQLServer.Text), MsgBoxStyle.Exclamation, Text)
            Return False
        End If
        If txtSQLServerLoginID.Text = String.Empty Then
            MsgBox(String.Format(My.Resources.ERROR_BLANK, lbSQLLoginID.Text), MsgBoxStyle.Exclamation, Text)
            Return False
        End If
        If bDatabaseRequired AndAlso cboSQLDatabaseName.Text = String.Empty Then
            MsgBox(String.Format(My.Resources.ERROR_BLANK, lblSQLDatabase.Text), MsgBoxStyle.Exclamation, Text)
            Return False
        End If
        Return True
    End Function

    Private Sub btnSqlDB_Add_Click(sender As Object, e As EventArgs) Handles btnSqlDB_Add.Click
        If Not SqldbCredentialsValid(True) Then
            Exit Sub
        End If
        ' Name and Database both come from the same combo box.
        Dim myDatabase As New MSSQLDatabase With {
            .Name = cboSQLDatabaseName.Text,
            .ServerName = cboSQLServerName.Text,
            .UserID = txtSQLServerLoginID.Text,
            .ClearPassword = txtSQLServerPassword.Text,
            .Database = cboSQLDatabaseName.Text,
            .FileDevice = txtSQLDevice.Text,
            .FilePath = txtSQLFile.Text}
        ' Stored before the list changes, so Add/Update of a listed database updates its entry.
        _dMssqlDatabases(myDatabase.Key) = myDatabase
        ' When AddListItem returns True, the entry fields are cleared for the next database.
        If AddListItem(LstSqlDB, myDatabase.Key) Then
            ClearSqldbSettings()
        End If
    End Sub

    Private Sub btnSQLDB_Remove_Click(sender As Object, e As EventArgs) Handles btnSQLDB_Remove.Click
        ' The key is read before RemoveListItem changes the selection; with nothing selected it
        ' stays empty and the dictionary removal finds nothing.
        Dim sKey As String = String.Empty
        If LstSqlDB.Text <> String.Empty Then
            sKey = CStr(LstSqlDB.Items.Item(LstSqlDB.SelectedIndex))
        End If
        RemoveListItem(LstSqlDB)
        _dMssqlDatabases.Remove(sKey)
        ' Once the list is empty the entry fields are cleared as well.
        If LstSqlDB.Items.Count = 0 Then
            ClearSqldbSettings()
        End If
    End Sub

    ''' <summary>
    ''' Shows the chosen company with its fast DB tools credentials, which only the edition that
    ''' has the fast DB tools uses.
    ''' </summary>
    Private Sub LstAccpacDB_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LstAccpacDB.SelectedIndexChanged
        Dim sCompany As String = String.Empty
        If LstAccpacDB.Text <> String.Empty Then
            ' The selected company goes into the add box; its Tag keeps the same name.
            sCompany = CStr(LstAccpacDB.Items.Item(LstAccpacDB.SelectedIndex))
        End If
        cboAccpacDB_add.Text = sCompany
        cboAccpacDB_add.Tag = sCompany
        ' Only for licence product code 100009 are the fast DB tools fields filled from the saved
        ' credentials; otherwise the box is unticked and chkUseFastDBTools_CheckedChanged is
        ' called so the form follows the change.
        If _licenseInformation.ProductCode = "100009" Then
            SetUseFastDbToolsFields(sCompany)
        Else
            chkUseFastDbTools.Checked = False
            chkUseFastDBTools_CheckedChanged()
        End If
    End Sub

    Private Sub btnSignOnTest_Click(sender As Object, e As EventArgs) Handles btnSignOnTest.Click
        Dim sPrompt As String
        ' The form is disabled with a wait cursor while signing on; Finally restores both even
        ' when an exception occurs.
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Try
            ' The log is cleared so the Log tab shows only this test.
            _myTools.LogClear()
            _myTools.LogIt(String.Format(My.Resources.MSG_STARTED, btnSignOnTest.Text), EventLogEntryType.Information)
            Dim session As SignOn53 = SignOnToAccpac(txtAccpacUser.Text, txtAccpacPass.Text, cboAccpacLoginDB.Text, cboAccpacVersion.Text)
            If session IsNot Nothing Then
                ' The test session is signed off at once; nothing from it is kept.
                session.SignMeOff()
                sPrompt = String.Format(My.Resources.MSG_SUCCEEDED, btnSignOnTest.Text)
                _myTools.LogIt(sPrompt, EventLogEntryType.Information)
                MsgBox(sPrompt, MsgBoxStyle.Information, _mySettings.ProductName)
            Else
                sPrompt = String.Format(My.Resources.MSG_FAILED, btnSignOnTest.Text)
                _myTools.LogIt(sPrompt, EventLogEntryType.Information)
                MsgBox(sPrompt & " " & My.Resources.MSG_SEE_LOG_TAB, MsgBoxStyle.Critical, _mySettings.ProductName)
            End If
        Finally
            Me.Cursor = Cursors.Default
            Me.Enabled = True
        End Try
    End Sub

    Private Sub btnServerSignonTest_Click(sender As Object, e As EventArgs) Handles btnServerSignonTest.Click
        ' The fast DB tools fields are validated first; the test then uses that tab's server,
        ' login, password and database.
        If Not FastDbToolsCredentialsValid() Then Exit Sub
        SqlSignOnTest(btnServerSignonTest, cboServerName.Text, txtServerLoginID.Text, txtServerPassword.Text, cboDatabaseName.Text)
    End Sub

    ''' <summary>
    ''' Opens another settings file and shows it; it becomes the file the next start opens.
    ''' </summary>
    Private Sub btnSettingsFile_Click(sender As Object, e As EventArgs) Handles btnSettingsFile.Click
        ' The dialog opens at the current file and accepts only a file that exists.
        OpenFileDialog1.FileName = txtSettingsFile.Text
        OpenFileDialog1.CheckFileExists = True
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            txtSettingsFile.Text = OpenFileDialog1.FileName
            ' The settings are read from the new path and the form is redrawn before the path is
            ' saved as LAST_XML_FILE.
            _mySettings = ReadSettings()
            UpdateForm()
            My.Settings.LAST_XML_FILE = txtSettingsFile.Text
            My.Settings.Save()
        End If
    End Sub

    Private Sub cboServerName_DropDown(sender As Object, e As EventArgs) Handles cboServerName.DropDown
        Application.DoEvents()
        cboServerName.Items.Clear()
        ' The list is rebuilt on each drop-down from ServerNames, which reads the registry only
        ' the first time.
        For Each servername As String In ServerNames
            cboServerName.Items.Add(servername)
        Next
    End Sub

    Private Sub cboDatabaseName_DropDown(sender As Object, e As EventArgs) Handles cboDatabaseName.DropDown
        Try
            cboDatabaseName.Items.Clear()
            ' The server is queried with the typed credentials every time the list opens.
            For Each sDb As String In Databases(cboServerName.Text, txtServerLoginID.Text, txtServerPassword.Text)
                cboDatabaseName.Items.Add(sDb)
            Next
        Catch ex As Exception
            ' Toggling IntegralHeight twice recreates the box and closes its open drop-down,
            ' leaving the property as it was.
            cboDatabaseName.IntegralHeight = Not cboDatabaseName.IntegralHeight
            cboDatabaseName.IntegralHeight = Not cboDatabaseName.IntegralHeight
            ' BeginInvoke shows the error after the DropDown handler has returned rather than
            ' during it.
            BeginInvoke(New Func(Of DialogResult)(Function() ShowDBLookupError(ex)))
        End Try
    End Sub

    ''' <summary>
    ''' The organisation lists are read again from Sage 300's Database Setup; the typed text stays.
    ''' </summary>
    Private Sub cboOrganisations_DropDown(sender As Object, e As EventArgs) Handles cboAccpacDB_add.DropDown, cboIntegrityCompany_Add.DropDown
        ' LoadOrgs refills both combo boxes, so the typed text of each is kept here and put back
        ' afterwards.
        Dim sCompany As String = cboAccpacDB_add.Text
        Dim sIntegrityCompany As String = cboIntegrityCompany_Add.Text
        LoadOrgs()
        cboAccpacDB_add.Text = sCompany
        cboIntegrityCompany_Add.Text = sIntegrityCompany
    End Sub

    Private Sub NumericBox_KeyDown(sender As Object, e As KeyEventArgs) Handles txtFtpPort.KeyDown, txtFileSize.KeyDown, txtNumberOfArchives.KeyDown, txtDaysToKeepIntegrityLogs.KeyDown
        ' KeyDown judges the key; KeyPress, raised after it for the same key, swallows the
        ' character when _nonNumberEntered is True.
        IsKeyNonNumeric(e.KeyCode)
    End Sub

    Private Sub NumericBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtFtpPort.KeyPress, txtFileSize.KeyPress, txtNumberOfArchives.KeyPress, txtDaysToKeepIntegrityLogs.KeyPress
        If _nonNumberEntered = True Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' A box left blank goes back to the value kept in its Tag.
    ''' </summary>
    Private Sub CountBox_Leave(sender As Object, e As EventArgs) Handles txtNumberOfArchives.Leave, txtDaysToKeepIntegrityLogs.Leave
        Dim box As TextBox = CType(sender, TextBox)
        If box.Text = String.Empty Then
            ' The Tag must hold the value to return to; an empty box goes back to it when focus
            ' leaves.
            box.Text = CStr(box.Tag)
        End If
    End Sub

    ''' <summary>
    ''' The port follows the protocol's default port (FTP 21, SFTP 22); SSL applies to FTP only.
    ''' </summary>
    Private Sub cboFtpProtocol_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboFtpProtocol.SelectedIndexChanged
        ' The port is overwritten on every protocol change, so a custom port has to be typed again
        ' after choosing.
        Dim bSftp As Boolean = cboFtpProtocol.SelectedIndex = SOXBackupSettings.PROTOCOL_SFTP
        txtFtpPort.Text = If(bSftp, "22", "21")
        chkFtpEnableSSL.Enabled = Not bSftp
        If bSftp Then
            chkFtpEnableSSL.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Fills the e-mail tab with the program's default mail settings.
    ''' </summary>
    Private Sub btnDefaultEmail_Click(sender As Object, e As EventArgs) Handles btnDefaultEmail.Click
        txtMailFrom.Text = My.Settings.DEFAULT_MAIL_FROM
        txtMailTo.Text = My.Settings.DEFAULT_MAIL_TO
        txtSmtpServer.Text = My.Settings.DEFAULT_SMTP_SERVER
        txtSmtpPort.Text = CStr(My.Settings.DEFAULT_SMTP_PORT)
        chkSmtpEnableSSL.Checked = My.Settings.DEFAULT_SMTP_ENABLE_SSL
        txtSMTPAccountName.Text = My.Settings.DEFAULT_SMTP_ACCOUNT_NAME
        ' The stored default password is decoded and decrypted before it is shown.
        txtSMTPPassword.Text = New TripleDES().Decrypt(_mySettings.StrToPassword(My.Settings.DEFAULT_SMTP_ENCODED_PASSWORD))
        txtMailSubject.Text = _mySettings.DefaultMailSubject
    End Sub

    ''' <summary>
    ''' When the daily scheduled task runs the job.
    ''' </summary>
    Private Shared ReadOnly ScheduledTaskTime As TimeSpan = New TimeSpan(1, 0, 0)

    ''' <summary>
    ''' Registers a daily task, named after the job, that runs this program on the settings file;
    ''' the settings are saved first when they changed.
    ''' </summary>
    Private Sub btnCreateScheduledTask_Click(sender As Object, e As EventArgs) Handles btnCreateScheduledTask.Click
        ' When the form's values are not valid, no task is registered.
        If Not GetSettings() Then
            Return
        End If
        ' The task reads the file from disk, so unsaved or never-saved settings are saved first;
        ' if they are still unsaved after that, no task is created.
        If _mySettings.Changed OrElse Not IO.File.Exists(txtSettingsFile.Text) Then
            btnSave_Click(sender, e)
            If _mySettings.Changed OrElse Not IO.File.Exists(txtSettingsFile.Text) Then
                Return
            End If
        End If
        ' A blank job name falls back to the product name; registering under a name already in use
        ' replaces that task.
        Dim sTaskName As String = If(_mySettings.JobName <> String.Empty, _mySettings.JobName, _mySettings.ProductName)
        ' The start is today at 01:00 even when that time has passed; the trigger then fires at
        ' its next daily time.
        Dim startAt As Date = Date.Today.Add(ScheduledTaskTime)
        Try
            Using service As New Microsoft.Win32.TaskScheduler.TaskService()
                Dim definition As Microsoft.Win32.TaskScheduler.TaskDefinition = service.NewTask()
                definition.RegistrationInfo.Description = _mySettings.ProductName & ": " & sTaskName
                definition.Triggers.Add(New Microsoft.Win32.TaskScheduler.DailyTrigger With {.StartBoundary = startAt, .DaysInterval = 1})
                ' The settings path is quoted so spaces in it survive; the program's folder is the
                ' working directory.
                definition.Actions.Add(New Microsoft.Win32.TaskScheduler.ExecAction(Application.ExecutablePath, """" & txtSettingsFile.Text & """", IO.Path.GetDirectoryName(Application.ExecutablePath)))
                service.RootFolder.RegisterTaskDefinition(sTaskName, definition)
            End Using
            Dim sMessage As String = String.Format(My.Resources.MSG_TASK_CREATED, sTaskName, Application.ExecutablePath, txtSettingsFile.Text, startAt)
            _myTools.LogIt(sMessage, EventLogEntryType.Information)
            MsgBox(sMessage, MsgBoxStyle.Information, _mySettings.ProductName)
        Catch ex As Exception
            _myTools.LogIt(ex.Message, EventLogEntryType.Information)
            ' The & that marks the button's access key is removed from the text shown in the
            ' message.
            MsgBox(String.Format(My.Resources.MSG_FAILED, btnCreateScheduledTask.Text.Replace("&", "")) & " " & My.Resources.MSG_SEE_LOG_TAB, MsgBoxStyle.Critical, _mySettings.ProductName)
        End Try
    End Sub

    Private Sub btnStartTaskScheduler_Click(sender As Object, e As EventArgs) Handles btnStartTaskScheduler.Click
        ' The Task Scheduler console is opened through the same path as documents, so a launch
        ' failure is reported the same way.
        OpenDocument("taskschd.msc", btnStartTaskScheduler.Text.Replace("&", ""))
    End Sub

    Private Sub UserGuideToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UserGuideToolStripMenuItem.Click
        OpenDocument(My.Settings.URLUserGuide, UserGuideToolStripMenuItem.Text)
    End Sub

    ''' <summary>
    ''' Opens an address or document with the desktop's program for it.
    ''' </summary>
    Private Sub OpenDocument(sDocument As String, sCaption As String)
        Try
            Tools.OpenDocument(sDocument)
        Catch ex As Exception
            MsgBox(String.Format(My.Resources.MSG_CANNOT_LAUNCH_WEB_PAGE, sCaption) & " " & ex.Message, MsgBoxStyle.Critical, Me.Text)
        End Try
    End Sub

    Private Sub btnMapDriveTest_Click(sender As Object, e As EventArgs) Handles btnMapDriveTest.Click
        ' The step text names the drive and the folder and is used for every log line and message
        ' below.
        Dim sStep As String = String.Format(My.Resources.MSG_MAP_DRIVE, DriveList.Text, txtAccpacSharedFolderPath.Text)
        _myTools.LogClear()
        _myTools.LogIt(String.Format(My.Resources.MSG_STARTED, sStep), EventLogEntryType.Information)
        ' Any existing mapping of the drive is removed first; if that fails, AndAlso skips the
        ' mapping and the test counts as failed.
        If _myTools.UnMapDrive(DriveList.Text) AndAlso MapDrive(DriveList.Text, txtAccpacSharedFolderPath.Text) Then
            _myTools.LogIt(String.Format(My.Resources.MSG_SUCCEEDED, sStep), EventLogEntryType.Information)
            MsgBox(String.Format(My.Resources.MSG_SUCCEEDED, sStep), MsgBoxStyle.Information, _mySettings.ProductName)
        Else
            _myTools.LogIt(String.Format(My.Resources.MSG_FAILED, sStep), EventLogEntryType.Information)
            MsgBox(String.Format(My.Resources.MSG_FAILED, sStep) & " " & My.Resources.MSG_SEE_LOG_TAB, MsgBoxStyle.Critical, _mySettings.ProductName)
        End If
    End Sub

    Private Sub btnBrowseNetworkFolder_Click(sender As Object, e As EventArgs) Handles btnBrowseNetworkFolder.Click
        Dim sLabel As String = lblSharedFolder.Text
        Dim sFolder As String = txtAccpacSharedFolderPath.Text
        ' A cancelled browse returns an empty string, which keeps the current path.
        Dim sValue As String = BrowseDirectorysOnly.BrowseForFolder(Me, sLabel, sFolder)
        If sValue <> String.Empty Then
            txtAccpacSharedFolderPath.Text = sValue
        End If
    End Sub

    Private Sub LicenseInformationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LicenseInformationToolStripMenuItem.Click
        ShowLicense()
    End Sub

End Class
