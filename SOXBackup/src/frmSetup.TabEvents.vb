Option Explicit On

Imports DBaccess                    'SQL Server backup support
Imports System.IO
Imports System.Xml                  'Save to XML support
Imports System.Xml.Serialization    'Serialize object
Imports System.Diagnostics.EventLog
Imports SOXBackup.BrowseDirectorysOnly

Partial Public Class frmSetup
    Inherits System.Windows.Forms.Form

#Region "Integrity Check Tab Events"

    'Remove company from Integrity Check org company list

    Private Sub btnIntegrityCompany_Remove_Click(sender As Object, e As EventArgs) Handles btnIntegrityCompany_Remove.Click

        Dim sOrgId As String

        If lstIntegrityCompany.Text <> String.Empty Then
            ' The ID is read before RemoveListItem runs, because the removal moves the selection
            ' to a neighbouring item and the ID would no longer match.
            sOrgId = CStr(lstIntegrityCompany.Items(lstIntegrityCompany.SelectedIndex))
        Else
            sOrgId = String.Empty
        End If
        RemoveListItem(lstIntegrityCompany)

        ' With nothing selected, an empty ID is passed here.
        RemoveFastDbCheckCredentials(sOrgId)
    End Sub

    'Add org company to Integrity Check organization list

    Private Sub btnIntegrityCompany_Add_Click(sender As Object, e As EventArgs) Handles btnIntegrityCompany_Add.Click

        ' A new Credentials object is made on each click, so nothing carries over from an earlier
        ' add.
        Dim myFastDbCheckCredentials As New Credentials

        'Is organization ID entered
        If cboIntegrityCompany_Add.Text = String.Empty Then
            'Required organization ID not entered
            MsgBox(String.Format(My.Resources.ERROR_BLANK, lblIntegrityDB.Text), CType(MsgBoxStyle.DefaultButton1 + MsgBoxStyle.Exclamation, MsgBoxStyle), Me.Text)
            ' Leaves before any credentials are stored or the list changes.
            Exit Sub
        End If

        'Are fast db credentials are required?
        If chkUseFastDbTools.Checked Then
            'Are FastDbTools credentials valid?
            If Not FastDbToolsCredentialsValid() Then
                Exit Sub
            End If
        End If

        'Save org company ID and credentials for later use
        myFastDbCheckCredentials.OrgID = cboIntegrityCompany_Add.Text
        ' Server, login and database are copied only when Fast Db Check is on. Otherwise the
        ' stored credentials carry just the organization ID.
        If chkUseFastDbCheck.Checked Then
            myFastDbCheckCredentials.ServerName = cboIntegrityServerName.Text
            myFastDbCheckCredentials.UserID = txtIntegrityServerLoginID.Text
            myFastDbCheckCredentials.ClearPassword = txtIntegrityServerPassword.Text
            myFastDbCheckCredentials.Database = cboIntegrityDatabaseName.Text
        End If
        ' Credentials are stored before the duplicate test below, so this call also runs for an
        ' organization ID already in the list.
        SetFastDbCheckCredentials(myFastDbCheckCredentials)

        'Is organization ID already in list box
        If AddListItem(lstIntegrityCompany, cboIntegrityCompany_Add.Text) Then
            'No, clear and disable add fields
            cboIntegrityCompany_Add.Text = String.Empty
            ClearFastDbCheckSettings()
        Else
            'Yes, duplicate entry.  Do not clear and disable add fields
        End If

    End Sub

    'User is selecting log path for Data Integrity Check function

    Private Sub btnIntegrityLogPath_Click(sender As Object, e As EventArgs) Handles btnIntegrityLogPath.Click

        Dim sLabel As String = lblIntegrityLogPath.Text
        Dim sFolder As String = txtIntegrityLogPath.Text

        Dim sValue As String = BrowseDirectorysOnly.BrowseForFolder(Me, sLabel, sFolder)

        txtIntegrityLogPath.Text = sFolder
        lblIntegrityLogPath.Text = sLabel

        ' An empty path keeps the text the box had before browsing.
        Select Case sValue.Length
            Case 0
                Exit Sub
            Case Else
                txtIntegrityLogPath.Text = sValue
        End Select

    End Sub

#End Region

#Region "Shared Folder Tab Events"

    'Remove folder to be saved from shared drive

    Private Sub btnSharedFolderSelect_Remove_Click(sender As Object, e As EventArgs) Handles btnSharedFolderSelect_Remove.Click
        RemoveListItem(lstSharedFolderSelect)
    End Sub

    'Add folder to be saved from shared drive

    Private Sub btnSharedFolder_Add_Click(sender As Object, e As EventArgs) Handles btnSharedFolder_Add.Click
        If AddListItem(lstSharedFolderSelect, txtSharedFolderSelect_Add.Text) Then
            txtSharedFolderSelect_Add.Text = String.Empty
        End If
    End Sub

    'User is selecting a directory to be saved from shared drive

    Private Sub btnSharedFolder_Click(sender As Object, e As EventArgs) Handles btnSharedFolder.Click

        Dim sLabel As String = lblSharedFolderSelect.Text
        Dim sFolder As String = txtSharedFolderSelect_Add.Text

        Dim sValue As String = BrowseDirectorysOnly.BrowseForFolder(Me, sLabel, sFolder)

        'Put text back in to Textboxes for if check
        txtSharedFolderSelect_Add.Text = sFolder
        lblSharedFolderSelect.Text = sLabel

        Select Case sValue.Length
            Case 0
                Exit Sub
            Case Else
                'Gets directory name from path
                Dim RtnDir As New DirectoryInfo(sValue)
                ' Only the last folder name is kept, not the full path. Choosing D:\Data\Reports
                ' puts Reports in the box.
                txtSharedFolderSelect_Add.Text = RtnDir.Name
        End Select

    End Sub

#End Region

#Region "Menu Bar Events"

    'Display about box

    Private Sub AboutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AboutToolStripMenuItem.Click
        Dim myAbout As New AboutBox(_mySettings.ProductName, _mySettings.ProductTitle, _mySettings.UrlLatestFeatures)
        myAbout.ShowDialog()
    End Sub

#End Region

#Region "Save Config Button"

    'Save XML file

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim m_xmlSerial As XmlSerializer
        Dim myStreamWriter As StreamWriter = Nothing

        'Retreive input values from form
        If GetSettings() = True Then

            'Display file browser
            SaveFileDialog1.FileName = txtSettingsFile.Text
            ' Cancelling the dialog saves nothing, and so does GetSettings returning False above.
            ' In both cases the changed flag stays as it was.
            If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Try

                    'Get destination file from file browse dialog
                    txtSettingsFile.Text = SaveFileDialog1.FileName
                    txtSettingsFile.Refresh()

                    'Setup serialization
                    m_xmlSerial = New XmlSerializer(_mySettings.GetType)

                    ' Save settings to XML file
                    myStreamWriter = New StreamWriter(txtSettingsFile.Text)
                    m_xmlSerial.Serialize(myStreamWriter, _mySettings)

                    ' The writer is closed before the changed flag is cleared and the file is
                    ' recorded as last used, so both happen only after the whole file has been
                    ' written.
                    myStreamWriter.Close()

                    'Clear data changed flag
                    _mySettings.ClearChanged()

                    'Set property so this file is loaded as default setup file next time
                    My.Settings.LAST_XML_FILE = txtSettingsFile.Text
                    My.Settings.Save()

                Catch ex As Exception
                    'Something failed
                    MsgBox(String.Format(My.Resources.ERROR_SAVE_SETTINGS, _mySettings.ProductName, txtSettingsFile.Text, ex.Message), CType(MsgBoxStyle.DefaultButton1 + MsgBoxStyle.Exclamation, MsgBoxStyle), _mySettings.ProductName)
                Finally
                    ' Also runs when serialization throws, so the file is released. Closing a
                    ' writer that is already closed is harmless.
                    If Not myStreamWriter Is Nothing Then myStreamWriter.Close()
                End Try
            End If
        End If
    End Sub

#End Region

#Region "Mode Combo Box"

    'Change mode

    Private Sub cboMyMode_SelectedIndexChanged()

        'Change the combo box description based
        TabBackupRestore.Text = cboMyMode.Text
        TabSQLDatabases.Text = String.Format(My.Resources.BACKUP_RESTORE_MSSQL_DATABASES, cboMyMode.Text)

        'Change the combo box description based
        If _licenseInformation.ProductCode = "100009" Then
            chkUseFastDbTools.Text = String.Format(My.Resources.USING_FAST_DBTOOLS, cboMyMode.Text)
            chkUseFastDbCheck.Text = My.Resources.USING_FAST_DATA_INTEGRITY
        Else
            chkUseFastDbTools.Text = String.Format(My.Resources.USING_FAST_DBTOOLS_ENT_ONLY, cboMyMode.Text)
            chkUseFastDbCheck.Text = My.Resources.USING_FAST_DATA_INTEGRITY_ENT_ONLY
        End If
        btnProcess.Text = cboMyMode.Text
        chkBackupSharedFolder.Text = String.Format("{0} {1}", cboMyMode.Text, My.Resources.SHARED_FOLDER)

        ' The mode is compared without regard to case. Every mode other than restore is handled as
        ' backup or validate.
        If cboMyMode.Text.ToString.ToUpper = My.Settings.MODE_RESTORE.ToUpper Then
            'Accpac restore
            chkFtpUpload.Text = My.Resources.FTP_DOWNLOAD
            chkFtpLeaveFiles.Visible = True
            chkKeepDownloadFiles.Visible = True
            chkRestoreOrgsTable.Visible = True
            lblAccpacRestoreAsDB.Visible = True
            cboAccpacDBRestoreAs.Visible = True

            'Hide FTP options for these products
            Select Case _licenseInformation.ProductCode
                ' For these product codes, restore mode removes the FTP tab and unchecks FTP, so
                ' the saved setup has FtpFiles False.
                Case "100008", "100007"
                    chkFtpUpload.Checked = False
                    RemoveTab(Me.TabFtp)
                Case Else
                    'Do nothing, nothing to hide
            End Select
        Else
            'Accpac backup or validate
            chkFtpUpload.Text = My.Resources.FTP_UPLOAD
            chkFtpLeaveFiles.Visible = False
            chkKeepDownloadFiles.Visible = False
            chkRestoreOrgsTable.Visible = False
            lblAccpacRestoreAsDB.Visible = False
            cboAccpacDBRestoreAs.Visible = False

            'Display FTP options for these products
            Select Case _licenseInformation.ProductCode
                Case "100008", "100007"
                    ' Switching back from restore puts the FTP tab back relative to the integrity
                    ' tab. The FTP checkbox stays unchecked until the user sets it again.
                    AddTab(Me.TabFtp, Me.TabIntegrity)
                Case Else
                    'Do nothing, already displayed
            End Select
        End If

    End Sub

    ''' <summary>
    ''' The handler only forwards, so the parameterless version can refresh the captions from code
    ''' without an event.
    ''' </summary>
    Private Sub cboMyMode_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboMyMode.SelectedIndexChanged
        cboMyMode_SelectedIndexChanged()
    End Sub

#End Region

#Region "FTP and Email Tab Events"

    'Test FTP Server
    Private Sub btnFtpTest_Click(sender As Object, e As EventArgs) Handles btnFtpTest.Click

        Dim sMessage As String

        ' The form is disabled for the length of the test so no other action can start meanwhile.
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor

        Try
            'Clear log first!
            _myTools.LogClear()

            'log test is starting
            _myTools.LogIt(String.Format(My.Resources.MSG_STARTED, btnFtpTest.Text), EventLogEntryType.Information)

            'start test
            If _myTools.List(txtFtpServer.Text, cboFtpProtocol.SelectedIndex, txtFtpID.Text, txtFtpPass.Text, txtFtpPort.Text, chkFtpEnableSSL.Checked, txtFtpRemotePath.Text, True, EventLogEntryType.Error) Then
                'Success
                sMessage = String.Format(My.Resources.MSG_SUCCEEDED, btnFtpTest.Text)
                _myTools.LogIt(sMessage, EventLogEntryType.Information)
                MsgBox(sMessage, MsgBoxStyle.Information, _mySettings.ProductName)
            Else
                'Connection failure
                sMessage = String.Format(My.Resources.MSG_FAILED, btnFtpTest.Text)
                _myTools.LogIt(sMessage, EventLogEntryType.Information)
                sMessage = String.Format("{0} failed. See Log tab for a failure summary.", btnFtpTest.Text)

                'a log file exist?
                If Not File.Exists(Tools.FtpLogFile) Then
                    'No
                    MsgBox(sMessage, MsgBoxStyle.Critical, _mySettings.ProductName)
                Else
                    'Yes, wants to view it
                    sMessage &= ControlChars.NewLine & ControlChars.NewLine & "There is also a communication protocol log that provides technical details of the failure. Do you want to see this log now?"
                    ' DefaultButton2 makes No the default, so pressing Enter does not open the
                    ' log.
                    If MsgBox(sMessage, MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, _mySettings.ProductName) = MsgBoxResult.Yes Then
                        'Display log
                        Tools.OpenDocument(Tools.FtpLogFile)
                    End If
                End If

            End If

        Catch ex As Exception

            'Log failure cause
            _myTools.LogIt("    " & ex.Message, EventLogEntryType.Information)
            'log test failure
            _myTools.LogIt(String.Format(My.Resources.MSG_FAILED, btnFtpTest.Text), EventLogEntryType.Information)

            'Display failure to user
            MsgBox(String.Format(My.Resources.MSG_FAILED, btnFtpTest.Text) & " " & My.Resources.MSG_SEE_LOG_TAB, MsgBoxStyle.Critical, _mySettings.ProductName)
        End Try

        ' Reached after success, failure or any exception, because the Catch takes every exception
        ' and does not rethrow.
        Me.Cursor = Cursors.Default
        Me.Enabled = True

    End Sub

    Private Function EmailToYourCompanyDotCom(sEmail As String)
        ' True when YourCompanyEmail appears anywhere in the text, ignoring case. A longer
        ' address, or a list of several addresses that contains it, also matches.
        Return Not (sEmail.IndexOf(YourCompanyEmail, 0, StringComparison.InvariantCultureIgnoreCase) = -1)
    End Function

    'Send test email

    Private Sub btnMailTest_Click(sender As Object, e As EventArgs) Handles btnMailTest.Click

        Dim sMessage As String
        Dim sTestEmailBody As String
        Dim fSmtpSslAuthNotSupported As Boolean

        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor

        Try

            'Clear log first!
            _myTools.LogClear()

            'log test is starting
            _myTools.LogIt(String.Format(My.Resources.MSG_STARTED, btnMailTest.Text), EventLogEntryType.Information)

            'Does server have name entered?
            If String.IsNullOrWhiteSpace(txtSmtpServer.Text) Then
                'No, must enter for a test attempt
                Throw New Exception(String.Format(My.Resources.ERROR_BLANK, My.Resources.MAIL_SERVER_LABEL))
            End If

            'SMTP 2GO cannot send to YourCompany.com email accounts
            If EmailToYourCompanyDotCom(txtMailTo.Text) Then
                'Yes, address cannot be used for a test attempt
                Throw New Exception(String.Format("{0} is not a valid email address.", YourCompanyEmail))
            End If

            'Add tool version and license key to error message
            sTestEmailBody = String.Format(My.Resources.TEST_EMAIL_BODY, _mySettings.ProductName) & Environment.NewLine & _
                Environment.NewLine & _
                _mySettings.JobName & Environment.NewLine & _
                Environment.NewLine & _
                _licenseInformation.Licensee & Environment.NewLine & _
                _licenseInformation.FormattedLicenseKey & Environment.NewLine

            'Start the test
            If _myTools.SendTestMail(txtMailTo.Text, txtMailFrom.Text, txtSmtpServer.Text, txtSmtpPort.Text, _mySettings.ProductName, sTestEmailBody, chkSmtpEnableSSL.Checked, txtSMTPAccountName.Text, txtSMTPPassword.Text, fSmtpSslAuthNotSupported) Then
                'Success
                'Handle situation when a failure occurs when SMTP over SSL is checked and succeeds when unchecked. This occurs
                'when a SMTP server says it supports SMTP over SSL but actually does not.
                If fSmtpSslAuthNotSupported = False Then
                    sMessage = String.Format(My.Resources.MSG_SUCCEEDED, btnMailTest.Text)
                Else
                    sMessage = String.Format("{0} failed with '{1}' checked. However, {0} succeeded with '{1}' unchecked. {2} {3} does not support '{1}' so it should be unchecked.", btnMailTest.Text, chkSmtpEnableSSL.Text, lblSmtpServer.Text, txtSmtpServer.Text)
                End If
                _myTools.LogIt(sMessage, EventLogEntryType.Information)
                MsgBox(sMessage, MsgBoxStyle.Information, _mySettings.ProductName)
            Else
                'Connection failure
                sMessage = String.Format(My.Resources.MSG_FAILED, btnMailTest.Text)
                _myTools.LogIt("    " & sMessage, EventLogEntryType.Information)
                sMessage = String.Format("{0} failed. See Log tab for a failure summary.", btnMailTest.Text)

                'a log file exist?
                If Not File.Exists(Tools.EmailLogFile) Then
                    'No
                    MsgBox(sMessage, MsgBoxStyle.Critical, _mySettings.ProductName)
                Else
                    'Yes, wants to view it
                    sMessage &= ControlChars.NewLine & ControlChars.NewLine & "There is also a communication protocol log that provides technical details of the failure. Do you want to see this log now?"
                    If MsgBox(sMessage, MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, _mySettings.ProductName) = MsgBoxResult.Yes Then
                        'Display log
                        Tools.OpenDocument(Tools.EmailLogFile)
                    End If
                End If
            End If

        Catch ex As Exception

            'Log failure cause
            _myTools.LogIt(ex.Message, EventLogEntryType.Information)
            'log test failure
            _myTools.LogIt(String.Format(My.Resources.MSG_FAILED, btnMailTest.Text), EventLogEntryType.Information)

            'Display failure to user
            MsgBox(String.Format(My.Resources.MSG_FAILED, btnMailTest.Text) & " " & My.Resources.MSG_SEE_LOG_TAB, MsgBoxStyle.Critical, _mySettings.ProductName)
        End Try

        Me.Cursor = Cursors.Default
        Me.Enabled = True

    End Sub

#End Region

#Region "Paths / Folders tab"

    'User is selecting output path

    Private Sub btnTargetFolder_Click(sender As Object, e As EventArgs) Handles btnTargetFolder.Click

        Dim sLabel As String = lblTargetFolder.Text
        Dim sFolder As String = txtTargetFolder.Text

        Dim sValue As String = BrowseDirectorysOnly.BrowseForFolder(Me, sLabel, sFolder)

        txtTargetFolder.Text = sFolder
        lblTargetFolder.Text = sLabel

        Select Case sValue.Length
            Case 0
                Exit Sub
            Case Else
                txtTargetFolder.Text = sValue
        End Select

    End Sub

#End Region

    'User is selecting perform Accpac data integrity check

    Private Sub chkDataIntegrity_CheckedChanged()
        gpbIntegrity.Enabled = chkDataIntegrity.Checked
        txtDaysToKeepIntegrityLogs.Enabled = chkDataIntegrity.Checked
    End Sub

    Private Sub chkDataIntegrity_CheckedChanged(sender As Object, e As EventArgs) Handles chkDataIntegrity.CheckedChanged
        ' The Fast Db Check state is refreshed as well on every change of this box.
        chkDataIntegrity_CheckedChanged()
        chkUseFastDBCheck_CheckedChanged()
    End Sub

    'User is selecting backup a shared folder

    Private Sub chkBackupSharedFolder_CheckedChanged()
        gpbSharedFolder.Enabled = chkBackupSharedFolder.Checked
    End Sub

    Private Sub chkBackupSharedFolder_CheckedChanged(sender As Object, e As EventArgs) Handles chkBackupSharedFolder.CheckedChanged
        chkBackupSharedFolder_CheckedChanged()
    End Sub

    'User is selecting ftp files as zip

    Private Sub chkFtpUpload_CheckedChanged()
        gpbFtp.Enabled = chkFtpUpload.Checked
    End Sub

    Private Sub chkFtpUpload_CheckedChanged(sender As Object, e As EventArgs) Handles chkFtpUpload.CheckedChanged
        chkFtpUpload_CheckedChanged()
    End Sub

    'User is selecting email results yes/no

    Private Sub chkSendMailTo_CheckedChanged()
        gpbEmail.Enabled = chkSendMailTo.Checked
    End Sub

    Private Sub chkSendMailTo_CheckedChanged(sender As Object, e As EventArgs) Handles chkSendMailTo.CheckedChanged
        chkSendMailTo_CheckedChanged()
    End Sub

    'Set values into a listbox from a comma deliminted string

    Private Shared Sub SetListValues(ByRef list As ListBox, sList As String)

        Dim aryItems() As String  ' Array to receive split strings

        'Confirm characters in the input string
        list.Items.Clear()

        ' An empty string leaves the list cleared with no selection. Splitting it would add one
        ' blank item instead.
        If sList <> "" Then
            ' Items are split on commas with no trimming, so "A, B" gives " B" with a leading
            ' space.
            aryItems = sList.Split(","c)

            For index As Integer = 0 To aryItems.Length - 1

                list.Items.Insert(index, aryItems(index))

            Next
            'Select last item inserted into list
            list.SelectedIndex = list.Items.Count - 1
        End If

    End Sub

    'Remove selected item from the listbox

    Private Sub RemoveListItem(ByRef list As ListBox)

        Dim intSelected As Integer

        ' Empty Text means no selection, and RemoveAt would throw on index -1.
        If list.Text <> "" Then
            'Get currently selectted item from list
            intSelected = list.SelectedIndex
            'Remove selected item from the list
            list.Items.RemoveAt(intSelected)

            ' Removing the last item selects the new last one; removing index 2 of 3 selects index
            ' 1. Removing the only item gives -1 and leaves nothing selected.
            If intSelected > list.Items.Count - 1 Then
                intSelected -= 1
            End If
            If intSelected >= 0 Then
                list.SelectedIndex = intSelected
            End If
        End If

    End Sub

    'Add item to listbox
    'Insert after current list value

    Private Function AddListItem(ByRef list As ListBox, sText As String) As Boolean

        Dim sTemp As String

        'Do nothing if not a value input
        If sText <> "" Then

            ' The duplicate test compares the trimmed text exactly and case-sensitively, so "Acme"
            ' and "ACME" can both be added.
            sTemp = Trim(sText)

            For Each Item As String In list.Items
                If Item = sTemp Then
                    Return False
                End If
            Next

            'Insert object included in the text box contents to just after the selected listbox item
            'The inserted item is now the currented selected item in the listbox
            list.Items.Insert(list.SelectedIndex + 1, Trim(sText))
            ' Keeps the new item selected so the next addition lands after it.
            list.SelectedIndex += 1

            'Success
            Return True
        Else
            'Do not add null input
            Return False
        End If

    End Function

    'Set comma deliminted string from a listbox

    Private Function GetListValues(list As ListBox) As String
        Dim sList As String

        sList = String.Empty
        For index As Integer = 0 To list.Items.Count - 1
            ' Commas go only between items, so A, B and C become "A,B,C". An item that holds a
            ' comma comes back as two items through SetListValues.
            If sList <> "" Then
                sList += ","
            End If
            sList &= list.Items.Item(index)
        Next

        Return sList
    End Function

    ''' <summary>
    ''' KeyDown runs before KeyPress for the same key, so the flag set here decides whether the
    ''' following KeyPress is suppressed. Only digits, keypad digits and Backspace pass; a digit key
    ''' held with Shift gives a symbol, so it does not.
    ''' </summary>
    Private Sub IsKeyNonNumeric(keyCode As System.Windows.Forms.Keys)

        _nonNumberEntered = False
        If (keyCode < Keys.D0 OrElse keyCode > Keys.D9) OrElse (Control.ModifierKeys And Keys.Shift) = Keys.Shift Then
            If (keyCode < Keys.NumPad0 OrElse keyCode > Keys.NumPad9) Then
                ' Keys such as Delete and the arrows raise no KeyPress, so the flag has no effect
                ' on them.
                If keyCode <> System.Windows.Forms.Keys.Back Then
                    _nonNumberEntered = True
                End If
            End If
        End If

    End Sub

    Private Sub txtSmtpPort_KeyDown(sender As Object, e As KeyEventArgs) Handles txtSmtpPort.KeyDown
        IsKeyNonNumeric(e.KeyCode)
    End Sub

    Private Sub txtSmtpPort_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtSmtpPort.KeyPress
        ' Marking the key handled drops the character from the box.
        If _nonNumberEntered = True Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtFtpMaxDelay_KeyDown(sender As Object, e As KeyEventArgs) Handles txtFtpMaxDelay.KeyDown
        IsKeyNonNumeric(e.KeyCode)
    End Sub

    Private Sub txtFtpMaxDelay_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtFtpMaxDelay.KeyPress
        If _nonNumberEntered = True Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtFtpDelay_KeyDown(sender As Object, e As KeyEventArgs) Handles txtFtpDelay.KeyDown
        IsKeyNonNumeric(e.KeyCode)
    End Sub

    Private Sub txtFtpDelay_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtFtpDelay.KeyPress
        If _nonNumberEntered = True Then
            e.Handled = True
        End If
    End Sub

    'User is selecting a folder path

    Private Sub btnWorkingFolder_Click(sender As Object, e As EventArgs) Handles btnWorkingFolder.Click

        Dim sLabel As String = lblWorkingFolder.Text
        Dim sFolder As String = txtWorkingFolder.Text

        Dim sValue As String = BrowseDirectorysOnly.BrowseForFolder(Me, sLabel, sFolder)

        txtWorkingFolder.Text = sFolder
        lblWorkingFolder.Text = sLabel

        Select Case sValue.Length
            Case 0
                Exit Sub
            Case Else
                txtWorkingFolder.Text = sValue
        End Select

    End Sub

    'Start closing process

    Private Sub btnProcess_Click(sender As Object, e As EventArgs) Handles btnProcess.Click

        ' Button2 makes No the default answer, so Enter alone does not start the run.
        If MessageBox.Show(My.Resources.MSG_PROCEED, _mySettings.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then

            'User is ok with proceeding
            DisableControls()
            ' Controls are re-enabled only once Process returns.
            Process()
            EnableControls()

        Else
            'User is not ok with proceeding
            'Do nothing
        End If

    End Sub

    Private Sub CloseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CloseToolStripMenuItem.Click
        btnClose_Click(sender, e)
    End Sub

    Private Sub LansaTraSoftwareIncHomePageToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LansaTraSoftwareIncHomePageToolStripMenuItem.Click

        'Run the default web browser to display the web page
        Try
            Tools.OpenDocument(My.Settings.URLLansaTra)

        Catch ex As System.ComponentModel.Win32Exception
            'Error returned when unable to start the browser window
            MsgBox(String.Format(My.Resources.MSG_CANNOT_LAUNCH_WEB_PAGE, LansaTraSoftwareIncHomePageToolStripMenuItem.Text), CType(MsgBoxStyle.DefaultButton1 + MsgBoxStyle.Critical, MsgBoxStyle), Me.Text)
        Catch ex As Exception
            'Some other failure
            MsgBox(ex.Message, CType(MsgBoxStyle.DefaultButton1 + MsgBoxStyle.Critical, MsgBoxStyle), Me.Text)
        End Try
    End Sub

    'Get ZipFileSize from numeric and UOM fields

    Private Function GetCompressionFileSize() As String

        ' The number is joined with the lowercased first letter of the unit, so 10 with MB gives
        ' "10m". With no unit selected, the result is just the number.
        GetCompressionFileSize = txtFileSize.Text & Mid(CStr(cboFileSizeUOM.SelectedItem), 1, 1).ToLower()

    End Function

    'Retrieve collection of XML values from dialog box fields

    Private Function GetSettings() As Boolean

        Try

            'Read form fields into Setup object
            _mySettings.Mode = cboMyMode.Text
            _mySettings.AccpacVersion = cboAccpacVersion.Text
            _mySettings.JobName = txtTaskName.Text

            'Accpac Database Authority
            _mySettings.AccpacUser = txtAccpacUser.Text
            _mySettings.AccpacClearPassword = txtAccpacPass.Text
            _mySettings.AccpacLoginDB = cboAccpacLoginDB.Text
            _mySettings.AccpacDatabases = GetListValues(LstAccpacDB)

            'Folders Tab
            _mySettings.WorkingFolder = txtWorkingFolder.Text
            _mySettings.SharedDrive = DriveList.Text
            _mySettings.SharedFolder = txtAccpacSharedFolderPath.Text
            _mySettings.BackupSharedFolder = chkBackupSharedFolder.Checked
            _mySettings.SharedFolderSelect = GetListValues(lstSharedFolderSelect)
            _mySettings.TargetFolder = txtTargetFolder.Text
            ' CInt throws on blank or non-numeric text. The Catch then returns False, and every
            ' field assigned above keeps the value already copied into _mySettings.
            _mySettings.NumberOfArchives = CInt(txtNumberOfArchives.Text)
            ' CInt of a Boolean gives -1 when checked and 0 when unchecked, so RestoreOrgsTable is
            ' stored as -1 or 0, not 1 or 0.
            _mySettings.RestoreOrgsTable = CInt(chkRestoreOrgsTable.Checked)

            'Integrity Check Tab
            _mySettings.IntegrityCheck = chkDataIntegrity.Checked
            _mySettings.IntegrityCompany = GetListValues(lstIntegrityCompany)
            _mySettings.IntegrityLogPath = txtIntegrityLogPath.Text
            _mySettings.NumberOfDaysToKeepIntegrityCheckLogs = CInt(txtDaysToKeepIntegrityLogs.Text)

            'Ftp Tab
            _mySettings.FtpFiles = chkFtpUpload.Checked
            _mySettings.FtpServer = txtFtpServer.Text
            _mySettings.FtpUser = txtFtpID.Text
            _mySettings.FtpClearPassword = txtFtpPass.Text
            _mySettings.FtpRemotePath = txtFtpRemotePath.Text
            _mySettings.FtpMaxDelay = CInt(txtFtpMaxDelay.Text)
            _mySettings.FtpDelay = CInt(txtFtpDelay.Text)
            _mySettings.FtpFileSize = CInt(txtFileSize.Text)
            _mySettings.FtpFileSizeUnit = cboFileSizeUOM.Text
            _mySettings.FtpPort = CInt(txtFtpPort.Text)
            _mySettings.FtpLeaveFiles = chkFtpLeaveFiles.Checked
            _mySettings.KeepDownloadFiles = chkKeepDownloadFiles.Checked
            _mySettings.FtpEnableSSL = chkFtpEnableSSL.Checked
            ' SelectedIndex is -1 when no protocol is chosen.
            _mySettings.FtpProtocol = cboFtpProtocol.SelectedIndex

            'EMail Tab
            _mySettings.MailSendLog = chkSendMailTo.Checked
            _mySettings.MailTo = txtMailTo.Text
            _mySettings.MailFrom = txtMailFrom.Text
            _mySettings.MailServer = txtSmtpServer.Text
            _mySettings.MailPort = CInt(txtSmtpPort.Text)
            _mySettings.SMTPEnableSSL = chkSmtpEnableSSL.Checked
            _mySettings.SMTPAccountName = txtSMTPAccountName.Text
            _mySettings.SMTPClearPassword = txtSMTPPassword.Text
            _mySettings.MailSubject = txtMailSubject.Text
            _mySettings.MailZipAttachments = chkMailZipAttachedFiles.Checked

            'Misc Tab
            _mySettings.LogLevel = cboLogLevel.Text

            'Save user Fast Db Tools settings
            _mySettings.FastDBLoadSettings = FastDbLoadCredentials
            _mySettings.FastDBCheckSettings = FastDbCheckCredentials

            'Save MSSQL databases to back up
            _mySettings.MSSQLDatabaseSettings = MssqlServerDatabases

            ' True only when every field above was read without an exception.
            Return True

        Catch ex As Exception
            'Reading form fields failed
            _myTools.LogIt(ex.Message, EventLogEntryType.Information)
            ' The cause is logged and shown to the user. The caller sees False, and btnSave_Click
            ' then saves nothing.
            MsgBox(String.Format(My.Resources.ERROR_SAVE_SETTINGS, _mySettings.ProductName, txtSettingsFile.Text, ex.Message), CType(MsgBoxStyle.DefaultButton1 + MsgBoxStyle.Exclamation, MsgBoxStyle), _mySettings.ProductName)
            Return False
        End Try

    End Function

End Class
