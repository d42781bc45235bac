' Runs the setup form's database tabs: it fills server and database drop-downs, loads and clears
' saved connection settings for direct SQL backup and for the fast load and fast check options,
' and tests sign-ons with a short-lived SqlConnection. LoadOrgs reads company records into
' _orgInfo, which fills the company combo boxes and supplies fallback server, login and database
' values when no saved credentials exist. Each company combo box keeps the last loaded ID in its
' Tag, so Leave and SelectedIndexChanged reload fields only when the ID changes. The Archive menu
' is rebuilt from dated subfolders of the target folder each time it opens, and can extract a
' split archive with 7z.exe. FastCheckCallback drives a progress meter during a check and passes
' cancellation back to its caller.
Imports LansaTra.AccpacAPI
Imports System.Text.RegularExpressions
Imports System.Security.Principal
Imports System.Data.SqlClient

Imports LansaTra.DBTestLib
Imports LansaTra.DBToolsLib

Partial Public Class frmSetup

#Region "SQL Database tab"
    Private Sub cboSQLServerName_DropDown(sender As Object, e As EventArgs) Handles cboSQLServerName.DropDown
        ' Lets pending window messages run before the list is rebuilt, so the drop-down paints
        ' before ServerNames is enumerated.
        System.Windows.Forms.Application.DoEvents()
        ' The list is cleared and refilled on every drop-down, so it always reflects the current
        ' ServerNames result rather than an earlier one.
        Me.cboSQLServerName.Items.Clear()
        For Each servername As String In ServerNames
            Me.cboSQLServerName.Items.Add(servername)
        Next
    End Sub

    Private Sub cboSQLDatabaseName_DropDown(sender As Object, e As EventArgs) Handles cboSQLDatabaseName.DropDown
        Dim sDb As String
        Try
            cboSQLDatabaseName.Items.Clear()
            ' Databases is queried with whatever server, login and password are typed at the
            ' moment the list opens, so a blank or wrong field makes the lookup throw and lands in
            ' the Catch below.
            For Each sDb In Databases(cboSQLServerName.Text, txtSQLServerLoginID.Text, txtSQLServerPassword.Text)
                cboSQLDatabaseName.Items.Add(sDb)
            Next
        Catch ex As Exception
            ' IntegralHeight is flipped twice, so its value ends up unchanged; only the side
            ' effect of changing it on the open combo box is wanted before the error is reported.
            cboSQLDatabaseName.IntegralHeight = Not cboSQLDatabaseName.IntegralHeight
            cboSQLDatabaseName.IntegralHeight = Not cboSQLDatabaseName.IntegralHeight
            ' BeginInvoke queues the error dialog on the form's message loop, so it appears after
            ' this DropDown handler has returned rather than while the list is opening.
            BeginInvoke(New Func(Of DialogResult)(Function() ShowDBLookupError(ex)))
        End Try
    End Sub

    Private Sub LstSqlDB_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LstSqlDB.SelectedIndexChanged
        Dim sDB As String
        ' An empty list text means no selection, and String.Empty is then passed to the lookup
        ' instead of indexing with SelectedIndex.
        If Me.LstSqlDB.Text <> String.Empty Then
            sDB = LstSqlDB.Items.Item(Me.LstSqlDB.SelectedIndex).ToString()
        Else
            sDB = String.Empty
        End If
        ' The database name is set here and then overwritten from the looked-up record; with an
        ' empty selection both values come from whatever GetMssqlServerDatabase returns for an
        ' empty name.
        Me.cboSQLDatabaseName.Text = sDB
        Dim database As MSSQLDatabase = GetMssqlServerDatabase(sDB)
        Me.cboSQLServerName.Text = database.ServerName
        Me.txtSQLServerLoginID.Text = database.UserID
        Me.txtSQLServerPassword.Text = database.ClearPassword
        Me.cboSQLDatabaseName.Text = database.Database
        Me.txtSQLDevice.Text = database.FileDevice
        Me.txtSQLFile.Text = database.FilePath
    End Sub

    Private Sub btnBrowseSQLDevice_Click(sender As Object, e As EventArgs) Handles btnBrowseSQLDevice.Click
        ' The device dialog always connects to the master database, whatever database is chosen,
        ' with the typed server and login; the current device text is passed in as the starting
        ' value.
        Dim frmSQLDevices As SQLServerFileDialog = New SQLServerFileDialog(_myTools.BuildConnectionString(Me.cboSQLServerName.Text, Me.txtSQLServerLoginID.Text, Me.txtSQLServerPassword.Text, "master"), txtSQLDevice.Text)
        Try
            If frmSQLDevices.ShowDialog() = DialogResult.OK Then
                Me.txtSQLDevice.Text = frmSQLDevices.FileName
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub btnBrowseSQLFile_Click(sender As Object, e As EventArgs) Handles btnBrowseSQLFile.Click
        OpenFileDialog1.FileName = txtSQLFile.Text
        OpenFileDialog1.Filter = My.Resources.BACKUP_FILE_FILTER
        OpenFileDialog1.DefaultExt = "bak"
        ' CheckFileExists is off so a new backup file name can be entered; the file does not have
        ' to exist yet.
        OpenFileDialog1.CheckFileExists = False
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            txtSQLFile.Text = OpenFileDialog1.FileName
        End If
    End Sub

#End Region

#Region "Setup - FAST Tools"
    Private Sub ClearFastDbToolsSettings()
        ' Unchecking here can raise CheckedChanged, which calls ClearFastDbToolsSettings again;
        ' the second pass finds the box already unchecked, so no further event fires.
        chkUseFastDbTools.Checked = False
        cboServerName.Text = String.Empty
        txtServerLoginID.Text = String.Empty
        txtServerPassword.Text = String.Empty
        cboDatabaseName.Text = String.Empty
        ' Clearing the Tag makes the next Leave of cboAccpacDB_add see a changed ID and reload its
        ' fast load fields.
        cboAccpacDB_add.Tag = String.Empty
        cboAccpacDBRestoreAs.Text = String.Empty
    End Sub
    ''' <summary>
    ''' Runs both from the CheckedChanged event and directly from code that needs the refresh even
    ''' when setting Checked caused no change and so raised no event.
    ''' </summary>
    Private Sub chkUseFastDBTools_CheckedChanged()
        Dim oOrg As OrgInfo
        Dim c As Credentials
        If chkUseFastDbTools.Checked Then
            If _orgInfo.ContainsKey(cboAccpacDB_add.Text) Then
                oOrg = _orgInfo.Item(cboAccpacDB_add.Text)
                c = GetFastDbLoadCredentials(cboAccpacDB_add.Text)
                ' Saved fast load credentials win when they name a server; otherwise the company
                ' record gives the server, login and database, the password is left as it is, and
                ' restore-as defaults to the same company ID.
                If c.ServerName <> String.Empty Then
                    cboServerName.Text = c.ServerName
                    txtServerLoginID.Text = c.UserID
                    txtServerPassword.Text = c.ClearPassword
                    cboDatabaseName.Text = c.Database
                    cboAccpacDBRestoreAs.Text = c.OrgIDRestoreAs
                Else
                    cboServerName.Text = oOrg.Server
                    txtServerLoginID.Text = oOrg.User
                    cboDatabaseName.Text = oOrg.Database
                    cboAccpacDBRestoreAs.Text = cboAccpacDB_add.Text
                End If
            End If
        Else
            ClearFastDbToolsSettings()
        End If
        ' The credentials group is enabled even when the typed company ID is not in _orgInfo; the
        ' fields then keep whatever they held.
        grpFastDBLoadCredentials.Enabled = chkUseFastDbTools.Checked
    End Sub
    Private Sub chkUseFastDBTools_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseFastDbTools.CheckedChanged
        chkUseFastDBTools_CheckedChanged()
    End Sub

    Private Sub btnAccpacDB_New_Click(sender As Object, e As EventArgs) Handles btnAccpacDB_New.Click
        Me.cboAccpacDB_add.Text = String.Empty
        ClearFastDbToolsSettings()
    End Sub
#End Region

#Region "Setup - Direct SQL"
    Private Sub ClearSqldbSettings()
        Me.cboSQLDatabaseName.Text = String.Empty
        Me.cboSQLServerName.Text = String.Empty
        Me.txtSQLServerLoginID.Text = String.Empty
        Me.txtSQLServerPassword.Text = String.Empty
        Me.txtSQLDevice.Text = String.Empty
        Me.txtSQLFile.Text = String.Empty
    End Sub
    Private Sub btnSqlDB_New_Click(sender As Object, e As EventArgs) Handles btnSqlDB_New.Click
        ClearSqldbSettings()
    End Sub
    Private Sub btnSQLServerSignonTest_Click(sender As Object, e As EventArgs) Handles btnSQLServerSignonTest.Click
        ' Validation failures show their own message, so the test simply stops here without
        ' logging.
        If Not SqldbCredentialsValid(True) Then Exit Sub
        SqlSignOnTest(btnSQLServerSignonTest, Me.cboSQLServerName.Text, Me.txtSQLServerLoginID.Text, Me.txtSQLServerPassword.Text, cboSQLDatabaseName.Text)
    End Sub

    ''' <summary>
    ''' Logs in to the SQL Server database, reporting in the Log tab and a message box.
    ''' </summary>
    Private Sub SqlSignOnTest(button As Button, sServer As String, sLogin As String, sPassword As String, sDatabase As String)
        Dim sConnStr As String
        Dim sqlConn As SqlConnection
        Dim sPrompt As String
        ' The whole form is disabled during the test so nothing can be changed or clicked twice
        ' while Open blocks.
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        sConnStr = _myTools.BuildConnectionString(sServer, sLogin, sPassword, sDatabase)
        sqlConn = New SqlConnection(sConnStr)
        Try
            ' The log is cleared first, so the Log tab shows only this test's started, error and
            ' result lines.
            _myTools.LogClear()
            _myTools.LogIt(String.Format(My.Resources.MSG_STARTED, button.Text), EventLogEntryType.Information)
            sqlConn.Open()
            sPrompt = String.Format(My.Resources.MSG_SUCCEEDED, button.Text)
            _myTools.LogIt(sPrompt, EventLogEntryType.Information)
            MsgBox(sPrompt, MsgBoxStyle.Information, _mySettings.ProductName)
        Catch ex As Exception
            ' The exception text goes to the log and the message box only points to the Log tab,
            ' so the details are read there.
            _myTools.LogIt(ex.Message, EventLogEntryType.Information)
            _myTools.LogIt(String.Format(My.Resources.MSG_FAILED, button.Text), EventLogEntryType.Information)
            MsgBox(String.Format(My.Resources.MSG_FAILED, button.Text) & " " & My.Resources.MSG_SEE_LOG_TAB, MsgBoxStyle.Critical, _mySettings.ProductName)
        Finally
            ' The connection is closed, and ClearPool discards the pooled connections for this
            ' connection string, so a later test with the same settings performs a fresh login
            ' instead of reusing a pooled one.
            sqlConn.Close()
            ' The connection is closed before ClearPool, and the cursor and form state are
            ' restored in Finally, so they recover on success and on failure alike.
            SqlClient.SqlConnection.ClearPool(sqlConn)
            Me.Cursor = Cursors.Default
            Me.Enabled = True
        End Try
    End Sub
#End Region

#Region "UseFastDbTools"
    Private Sub LoadOrgs()
        Dim orgBusObj As LansaTra.AccpacAPI.AccpacOrg = Nothing
        Dim nRes As Integer
        Dim oOrg As OrgInfo
        ' A new company list object is created and opened on every load; it is closed in Finally
        ' even when reading fails.
        _orgs = New LansaTra.AccpacAPI.AccpacOrgs
        _orgs.Open()
        ' Reading starts from the first record at or after an empty key, that is, from the start
        ' of the list.
        nRes = _orgs.GetGE(String.Empty, orgBusObj)
        Try
            While True
                Select Case nRes
                    ' A result of 0 means a record was read; a record whose Id is already in
                    ' _orgInfo replaces the earlier entry, so the last one read wins.
                    Case 0
                        oOrg = New OrgInfo
                        oOrg.Id = orgBusObj.OrgID
                        oOrg.SystemId = orgBusObj.SystemOrgID
                        oOrg.Description = orgBusObj.Description
                        oOrg.Server = orgBusObj.ServerName
                        oOrg.Database = orgBusObj.DatabaseName
                        oOrg.User = orgBusObj.SignonID
                        If _orgInfo.ContainsKey(oOrg.Id) Then
                            _orgInfo.Remove(oOrg.Id)
                        End If
                        _orgInfo.Add(oOrg.Id, oOrg)
                    ' A result of 8 adds nothing but still moves on to GetNext; any other result
                    ' ends the loop.
                    Case 8
                    Case Else
                        Exit While
                End Select
                nRes = _orgs.GetNext(orgBusObj)
            End While
        Catch ex As Exception
            MsgBox(ex.Message, CType(MsgBoxStyle.DefaultButton1 + MsgBoxStyle.Critical, MsgBoxStyle), Me.Text)
        Finally
            ' The combo boxes are rebuilt in Finally, so after a read error they still list the
            ' companies read so far plus any left in _orgInfo from earlier loads.
            Me.cboAccpacLoginDB.Items.Clear()
            Me.cboIntegrityCompany_Add.Items.Clear()
            Me.cboAccpacDB_add.Items.Clear()
            Me.cboAccpacDBRestoreAs.Items.Clear()
            For Each oKvp As KeyValuePair(Of String, OrgInfo) In _orgInfo
                ' Entries flagged IsSystem are left out of the login and integrity lists but still
                ' offered for fast load and restore-as.
                If Not oKvp.Value.IsSystem Then
                    Me.cboAccpacLoginDB.Items.Add(oKvp.Value.Id)
                    Me.cboIntegrityCompany_Add.Items.Add(oKvp.Value.Id)
                End If
                cboAccpacDB_add.Items.Add(oKvp.Value.Id)
                cboAccpacDBRestoreAs.Items.Add(oKvp.Value.Id)
            Next
            _orgs.Close()
        End Try
    End Sub
    Private Shared Sub cboAccpacLoginDB_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cboAccpacLoginDB.KeyPress
        ' Letters are changed to upper case as they are typed, so company IDs entered by hand are
        ' always upper case.
        If Char.IsLetter(e.KeyChar) Then e.KeyChar = Char.ToUpper(e.KeyChar)
    End Sub
    Private Shared Sub cboAccpacDB_add_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cboAccpacDB_add.KeyPress
        If Char.IsLetter(e.KeyChar) Then e.KeyChar = Char.ToUpper(e.KeyChar)
    End Sub
    Private Shared Sub cboIntegrityCompany_Add_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cboIntegrityCompany_Add.KeyPress
        If Char.IsLetter(e.KeyChar) Then e.KeyChar = Char.ToUpper(e.KeyChar)
    End Sub

    Private Sub cboAccpacDB_add_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAccpacDB_add.SelectedIndexChanged
        ' Picking from the list loads the fields at once and records the ID in Tag, so the
        ' following Leave finds no change and skips a second load.
        SetUseFastDbToolsFields(cboAccpacDB_add.Text)
        cboAccpacDB_add.Tag = cboAccpacDB_add.Text
    End Sub
#End Region

#Region "UseFastCheck"
    Private Sub cboIntegrityServerName_DropDown(sender As Object, e As EventArgs) Handles cboIntegrityServerName.DropDown
        ' Same pattern as the SQL tab: pending messages are processed, then the server list is
        ' rebuilt from ServerNames on each drop-down.
        Application.DoEvents()
        Me.cboIntegrityServerName.Items.Clear()
        For Each servername As String In ServerNames
            Me.cboIntegrityServerName.Items.Add(servername)
        Next
    End Sub
    Private Sub cboIntegrityDatabaseName_DropDown(sender As Object, e As EventArgs) Handles cboIntegrityDatabaseName.DropDown
        Dim sDb As String
        Try
            cboIntegrityDatabaseName.Items.Clear()
            ' Uses the typed integrity server credentials, so failed lookups fall to the Catch,
            ' which closes the list the same way and defers the error dialog.
            For Each sDb In Databases(cboIntegrityServerName.Text, txtIntegrityServerLoginID.Text, txtIntegrityServerPassword.Text)
                cboIntegrityDatabaseName.Items.Add(sDb)
            Next
        Catch ex As Exception
            cboIntegrityDatabaseName.IntegralHeight = Not cboIntegrityDatabaseName.IntegralHeight
            cboIntegrityDatabaseName.IntegralHeight = Not cboIntegrityDatabaseName.IntegralHeight
            BeginInvoke(New Func(Of DialogResult)(Function() ShowDBLookupError(ex)))
        End Try
    End Sub

    Private Sub cboIntegrityCompany_Add_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboIntegrityCompany_Add.SelectedIndexChanged
        ' Loads the stored check credentials for the picked company and stores the ID in Tag so
        ' Leave does not reload them.
        SetUseFastDbCheckFields(cboIntegrityCompany_Add.Text)
        cboIntegrityCompany_Add.Tag = cboIntegrityCompany_Add.Text
    End Sub

    Private Sub ClearFastDbCheckSettings()
        chkUseFastDbCheck.Checked = False
        cboIntegrityServerName.Text = String.Empty
        txtIntegrityServerLoginID.Text = String.Empty
        txtIntegrityServerPassword.Text = String.Empty
        cboIntegrityDatabaseName.Text = String.Empty
        ' An empty Tag makes the next Leave treat the company ID as changed and reload the fields.
        cboIntegrityCompany_Add.Tag = String.Empty
    End Sub
    Private Sub chkUseFastDBCheck_CheckedChanged()
        Dim oOrg As OrgInfo
        If chkUseFastDbCheck.Checked Then
            ' Unlike the fast load version, only the company record is consulted here; the
            ' password field is not filled.
            If _orgInfo.ContainsKey(cboIntegrityCompany_Add.Text) Then
                oOrg = _orgInfo.Item(cboIntegrityCompany_Add.Text)
                cboIntegrityServerName.Text = oOrg.Server
                txtIntegrityServerLoginID.Text = oOrg.User
                cboIntegrityDatabaseName.Text = oOrg.Database
            End If
        Else
            ClearFastDbCheckSettings()
        End If
        grpFastDBCheckCredentials.Enabled = chkUseFastDbCheck.Checked
    End Sub
    Private Sub chkUseFastDBCheck_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseFastDbCheck.CheckedChanged
        chkUseFastDBCheck_CheckedChanged()
    End Sub
    Private Sub lstIntegrityCompany_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstIntegrityCompany.SelectedIndexChanged
        Dim integ As Credentials
        Dim sCompany As String
        If lstIntegrityCompany.Text <> String.Empty Then
            sCompany = lstIntegrityCompany.Items.Item(Me.lstIntegrityCompany.SelectedIndex).ToString()
        Else
            sCompany = String.Empty
        End If
        Me.cboIntegrityCompany_Add.Text = sCompany
        ' Fast check settings are loaded only for this one product code; for any other, the option
        ' is forced off and its fields cleared.
        If _licenseInformation.ProductCode = "100009" Then
            integ = GetFastDbCheckCredentials(sCompany)
            ' The box is checked exactly when saved credentials name a server.
            chkUseFastDbCheck.Checked = (integ.ServerName <> String.Empty)
            ' Called directly because setting Checked to its current value raises no event; it
            ' fills the fields from the company record first, and the saved credentials then
            ' overwrite them.
            chkUseFastDBCheck_CheckedChanged()
            If chkUseFastDbCheck.Checked Then
                cboIntegrityServerName.Text = integ.ServerName
                txtIntegrityServerLoginID.Text = integ.UserID
                txtIntegrityServerPassword.Text = integ.ClearPassword
                cboIntegrityDatabaseName.Text = integ.Database
            End If
        Else
            chkUseFastDbCheck.Checked = False
            chkUseFastDBCheck_CheckedChanged()
        End If
    End Sub

    ''' <summary>
    ''' Checks server, login and database in that order and reports only the first blank field; the
    ''' password may be blank.
    ''' </summary>
    Private Function FastDbCheckCredentialsValid() As Boolean
        If Me.cboIntegrityServerName.Text = String.Empty Then
            MsgBox(String.Format(My.Resources.ERROR_BLANK, Me.lblTargetIntegrityServer.Text), MsgBoxStyle.Exclamation, Me.Text)
            Return False
        End If
        If Me.txtIntegrityServerLoginID.Text = String.Empty Then
            MsgBox(String.Format(My.Resources.ERROR_BLANK, Me.lblTargetIntegrityLoginID.Text), MsgBoxStyle.Exclamation, Me.Text)
            Return False
        End If
        If Me.cboIntegrityDatabaseName.Text = String.Empty Then
            MsgBox(String.Format(My.Resources.ERROR_BLANK, Me.lblIntegrityDatabase.Text), MsgBoxStyle.Exclamation, Me.Text)
            Return False
        End If
        Return True
    End Function

    Private Sub btnIntegrityServerSignonTest_Click(sender As Object, e As EventArgs) Handles btnIntegrityServerSignonTest.Click
        Dim sConnStr As String
        Dim sqlConn As SqlConnection
        Dim sPrompt As String
        ' Same sequence as SqlSignOnTest, except that a successful login still fails the test when
        ' the database does not pass Datadict.IsAccpacDatabase.
        If Not FastDbCheckCredentialsValid() Then Exit Sub
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        sConnStr = _myTools.BuildConnectionString(Me.cboIntegrityServerName.Text,
                                                  Me.txtIntegrityServerLoginID.Text,
                                                  Me.txtIntegrityServerPassword.Text,
                                                  cboIntegrityDatabaseName.Text)
        sqlConn = New SqlConnection(sConnStr)
        Try
            _myTools.LogClear()
            _myTools.LogIt(String.Format(My.Resources.MSG_STARTED, btnIntegrityServerSignonTest.Text), EventLogEntryType.Information)
            sqlConn.Open()
            If Not Datadict.IsAccpacDatabase(sqlConn) Then
                sPrompt = String.Format(My.Resources.MSG_FAILED, btnIntegrityServerSignonTest.Text)
                ' The specific reason goes to the log as an error, while the summary line and
                ' message box match those used for a connection failure.
                _myTools.LogIt(String.Format(My.Resources.ERROR_NOT_ACCPAC_DB, cboIntegrityDatabaseName.Text), EventLogEntryType.Error)
                _myTools.LogIt(sPrompt, EventLogEntryType.Information)
                MsgBox(sPrompt & " " & My.Resources.MSG_SEE_LOG_TAB, MsgBoxStyle.Critical, _mySettings.ProductName)
            Else
                sPrompt = String.Format(My.Resources.MSG_SUCCEEDED, btnIntegrityServerSignonTest.Text)
                _myTools.LogIt(sPrompt, EventLogEntryType.Information)
                MsgBox(sPrompt, MsgBoxStyle.Information, _mySettings.ProductName)
            End If
        Catch ex As Exception
            _myTools.LogIt(ex.Message, EventLogEntryType.Information)
            _myTools.LogIt(String.Format(My.Resources.MSG_FAILED, btnIntegrityServerSignonTest.Text), EventLogEntryType.Information)
            MsgBox(String.Format(My.Resources.MSG_FAILED, btnIntegrityServerSignonTest.Text) & " " & My.Resources.MSG_SEE_LOG_TAB, MsgBoxStyle.Critical, _mySettings.ProductName)
        Finally
            ' Closing and clearing the pool in Finally means the next test with the same settings
            ' logs in afresh, and the form is re-enabled on every path.
            sqlConn.Close()
            SqlClient.SqlConnection.ClearPool(sqlConn)
            Me.Cursor = Cursors.Default
            Me.Enabled = True
        End Try
    End Sub

    Private Sub btnIntegrityAccpacDB_New_Click(sender As Object, e As EventArgs) Handles btnIntegrityAccpacDB_New.Click
        Me.cboIntegrityCompany_Add.Text = String.Empty
        ' Tag is set to the now empty text, and ClearFastDbCheckSettings then clears it again.
        cboIntegrityCompany_Add.Tag = cboIntegrityCompany_Add.Text
        ClearFastDbCheckSettings()
    End Sub
#End Region

    ''' <summary>
    ''' Returns True to let the check continue; it returns False only while a meter is open and its
    ''' IsCancelled reports true.
    ''' </summary>
    Public Function FastCheckCallback(testEvent As TestEvent) As Boolean
        Select Case testEvent.eventId
            Case TestEventID.tstInit
                ' Only the first init event opens a meter; later init events while one is open
                ' leave it unchanged.
                If _meter Is Nothing Then
                    _meter = New Meter
                    _meter.SetTitle($"{_mySettings.ProductName} - Checking {testEvent.databaseName}")
                    _meter.SetMessage(testEvent.msg)
                    _meter.Show()
                    _meter.BringToFront()
                    ' DoEvents lets the new meter paint before control goes back to the running
                    ' check.
                    System.Windows.Forms.Application.DoEvents()
                End If
            Case TestEventID.tstFieldExample
                If _meter IsNot Nothing Then _meter.SetMessage(testEvent.msg)
            Case TestEventID.tstLengthMin
                If _meter IsNot Nothing Then _meter.SetMessage(testEvent.msg)
            Case TestEventID.tstLengthMax
                If _meter IsNot Nothing Then _meter.SetMessage(testEvent.msg)
            Case TestEventID.tstKey
                ' Key events blank the meter's message rather than showing the event text.
                If _meter IsNot Nothing Then _meter.SetMessage(String.Empty)
            Case TestEventID.tstComplete
                If _meter IsNot Nothing Then
                    _meter.SetMessage(testEvent.msg)
                    _meter.Close()
                    ' Clearing _meter after Close makes the cancel test below return True and lets
                    ' the next init open a new meter.
                    _meter = Nothing
                End If
        End Select
        If _meter IsNot Nothing Then
            Return Not _meter.IsCancelled()
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Like SetUseFastDbToolsFields: checking the box first can raise CheckedChanged, which fills
    ''' the fields from the company record, and the saved credentials written next then take their
    ''' place.
    ''' </summary>
    Private Sub SetUseFastDbCheckFields(sOrgId As String)
        Dim fast As Credentials
        fast = GetFastDbCheckCredentials(sOrgId)
        If fast.ServerName <> String.Empty Then
            chkUseFastDbCheck.Checked = True
            cboIntegrityServerName.Text = fast.ServerName
            txtIntegrityServerLoginID.Text = fast.UserID
            txtIntegrityServerPassword.Text = fast.ClearPassword
            cboIntegrityDatabaseName.Text = fast.Database
        Else
            chkUseFastDbCheck.Checked = False
            ' The direct call clears the fields even when the box was already unchecked, since
            ' then no CheckedChanged event fires.
            chkUseFastDBCheck_CheckedChanged()
        End If
    End Sub

    Private Sub cboIntegrityCompany_Add_Leave(sender As Object, e As EventArgs) Handles cboIntegrityCompany_Add.Leave
        ' Text and Tag differ only when the ID was edited since the last load, so leaving the box
        ' without a change does no lookup.
        If cboIntegrityCompany_Add.Text <> cboIntegrityCompany_Add.Tag Then
            SetUseFastDbCheckFields(cboIntegrityCompany_Add.Text)
            cboIntegrityCompany_Add.Tag = cboIntegrityCompany_Add.Text
        End If
    End Sub

    Private Sub SetUseFastDbToolsFields(sOrgId As String)
        Dim fast As Credentials
        fast = GetFastDbLoadCredentials(sOrgId)
        If fast.ServerName <> String.Empty Then
            ' Checking the box first lets its event run before the saved values are written, so
            ' the saved server, login, password, database and restore-as are what remain.
            chkUseFastDbTools.Checked = True
            cboServerName.Text = fast.ServerName
            txtServerLoginID.Text = fast.UserID
            txtServerPassword.Text = fast.ClearPassword
            cboDatabaseName.Text = fast.Database
            cboAccpacDBRestoreAs.Text = fast.OrgIDRestoreAs
        Else
            chkUseFastDbTools.Checked = False
            ' The direct call clears the fast load fields even if the box was already unchecked
            ' and raised no event.
            chkUseFastDBTools_CheckedChanged()
        End If
    End Sub

    Private Sub cboAccpacDB_add_Leave(sender As Object, e As EventArgs) Handles cboAccpacDB_add.Leave
        ' Reloads only when the typed ID differs from the one loaded last; Tag is then updated so
        ' the next Leave skips.
        If cboAccpacDB_add.Text <> cboAccpacDB_add.Tag Then
            SetUseFastDbToolsFields(cboAccpacDB_add.Text)
            cboAccpacDB_add.Tag = cboAccpacDB_add.Text
        End If
    End Sub

#Region "Archive"
    Private Sub BuildArchiveMenu()
        ' The submenu is emptied first, so an unset or missing target folder leaves an empty
        ' Archive menu.
        ArchiveToolStripMenuItem.DropDownItems.Clear()
        ' For a String, comparing with Nothing in Visual Basic is also true for an empty string,
        ' so both exit here.
        If _mySettings.TargetFolder = Nothing Then
            Exit Sub
        End If
        If Not IO.Directory.Exists(_mySettings.TargetFolder) Then
            MsgBox(String.Format(My.Resources.ERROR_ARCHIVE_FOLDER_DOES_NOT_EXIST, _mySettings.TargetFolder), MsgBoxStyle.Exclamation, _mySettings.ProductName)
            Exit Sub
        End If
        Dim dirInfo As New IO.DirectoryInfo(_mySettings.TargetFolder)
        Dim dirInfos() As IO.DirectoryInfo = dirInfo.GetDirectories()
        Dim aDirInfo As IO.DirectoryInfo
        ' Only subfolders named as four digits, underscore, two digits, underscore, two digits
        ' become menu items; for example 0000_00_00 matches and 0000_0_00 does not.
        Dim year_month_day As New Regex("^\d{4}_\d{2}_\d{2}$")

        Dim menuItem As ToolStripMenuItem
        Dim sArchiveDownloadFolder As String
        Dim decompressMenuItem As ToolStripMenuItem
        For Each aDirInfo In dirInfos
            If year_month_day.IsMatch(aDirInfo.Name) Then
                menuItem = New ToolStripMenuItem
                menuItem.Text = aDirInfo.Name
                menuItem.Name = aDirInfo.Name
                ArchiveToolStripMenuItem.DropDownItems.Add(menuItem)
                sArchiveDownloadFolder = _myTools.AppendPath({_mySettings.TargetFolder, aDirInfo.Name, "Download"})
                ' A decompress item is added only when the Download subfolder holds the first
                ' volume of a split archive, named COMPRESSION_FILENAME with the .001 extension.
                If IO.Directory.Exists(sArchiveDownloadFolder) AndAlso IO.File.Exists(_myTools.AppendPath({sArchiveDownloadFolder, My.Settings.COMPRESSION_FILENAME & ".001"})) Then
                    decompressMenuItem = New ToolStripMenuItem
                    decompressMenuItem.Text = My.Resources.DECOMPRESS_ARCHIVE
                    ' The item name carries the prefix plus the folder name, which the click
                    ' handler strips off again to find the archive folder.
                    decompressMenuItem.Name = DecompressMenuItemPrefix & aDirInfo.Name
                    AddHandler decompressMenuItem.Click, AddressOf DecompressArchiveToolStripMenuItem_Click
                    menuItem.DropDownItems.Add(decompressMenuItem)
                End If
            End If
        Next

    End Sub

    Private Sub DecompressArchiveToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Dim aMenuItem As ToolStripMenuItem = TryCast(sender, ToolStripMenuItem)
        If aMenuItem IsNot Nothing Then
            ' Items whose name lacks the prefix are ignored, so only items built by
            ' BuildArchiveMenu act.
            If aMenuItem.Name.StartsWith(DecompressMenuItemPrefix) Then
                Dim sArchiveFolder As String = aMenuItem.Name.Substring(DecompressMenuItemPrefix.Length)
                ' Only an answer of No stops; Yes goes on to extraction.
                If MsgBox(String.Format(My.Resources.MSG_DECOMPRESS_ARCHIVE, sArchiveFolder), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, _mySettings.ProductName) <> MsgBoxResult.No Then
                    Dim sArchivePath As String = _myTools.AppendPath({_mySettings.TargetFolder, sArchiveFolder})
                    Dim sArchiveDumpFolder As String = _myTools.AppendPath({sArchivePath, "Dump"})
                    Dim sArchiveDownloadFolder As String = _myTools.AppendPath({sArchivePath, "Download"})
                    ' Any earlier Dump contents are cleared before extracting, so old files cannot
                    ' mix with the newly extracted ones.
                    If IO.Directory.Exists(sArchiveDumpFolder) Then _myTools.ClearFolder(sArchiveDumpFolder, False)
                    Dim sFilename As String = _myTools.AppendPath({sArchiveDownloadFolder, My.Settings.COMPRESSION_FILENAME & ".001"})
                    Try
                        If _myTools.SevenZipExists Then
                            Dim Proc As New Process
                            Proc.StartInfo.FileName = IO.Path.Combine(_myTools.SevenZipPath, "7z.exe")
                            ' x extracts with folder paths kept, -y answers yes to every prompt,
                            ' and -o sets the archive folder as the target; paths are quoted so
                            ' spaces in them survive.
                            Proc.StartInfo.Arguments = "x -y -o""" & sArchivePath & """ """ & sFilename & """"
                            If Debugger.IsAttached Then
                                _myTools.LogAppend(Proc.StartInfo.FileName & " " & Proc.StartInfo.Arguments)
                            End If
                            Proc.Start()
                            ' WaitForExit blocks the form until extraction ends.
                            Proc.WaitForExit()
                        Else
                            Throw New Exception("System error. Missing files required to uncompress archive.")
                        End If

                    Catch ex As Exception
                        MsgBox(String.Format("An error occurred while decompressing the archive. Error={0}. Re-install {1}.", ex.Message, _mySettings.ProductName), MsgBoxStyle.Information, _mySettings.ProductName)
                        ' On an error the Dump folder is cleared again, so a partial extraction is
                        ' not left behind.
                        _myTools.ClearFolder(sArchiveDumpFolder, False)
                    End Try
                End If
            End If
        End If
    End Sub

    Private Sub ArchiveToolStripMenuItem_DropDownOpening(sender As Object, e As EventArgs) Handles ArchiveToolStripMenuItem.DropDownOpening
        ' Rebuilding on every opening keeps the menu in step with folders added or removed since
        ' it last opened.
        BuildArchiveMenu()
    End Sub
#End Region

#Region "Clean top"

    Private Sub DeleteDirectory(sDirectory As String)
        If IO.Directory.Exists(sDirectory) Then
            ' Passing True deletes the folder with all its files and subfolders; a missing folder
            ' is silently skipped.
            IO.Directory.Delete(sDirectory, True)
        End If
    End Sub

    Private ReadOnly Property IsAdministrator As Boolean
        Get
            ' Any failure to read the current Windows identity or its roles yields False, as if
            ' the user were not an administrator.
            Try
                ' The identity is disposed when the Using block ends, after the role check has
                ' already produced its result.
                Using user As WindowsIdentity = WindowsIdentity.GetCurrent()
                    Dim principal As WindowsPrincipal = New WindowsPrincipal(user)
                    Return principal.IsInRole(WindowsBuiltInRole.Administrator)
                End Using
            Catch
                Return False
            End Try
        End Get
    End Property
#End Region
End Class
