''' <summary>
''' The setup window's jobs, through its own handlers, with the stand-ins running.
''' </summary>
Imports SOXBackup.Tests.StartTests

Public Class SetupWindowTests

    ''' <summary>
    ''' The setup window as it starts, on the given settings file (new when it does not exist).
    ''' </summary>
    Friend Shared Function OpenWindow(sSettingsFile As String) As frmSetup
        ' The load handler opens whatever file this setting names, so the setting has to be
        ' changed before the handler runs.
        Global.SOXBackup.My.MySettings.Default.LAST_XML_FILE = sSettingsFile
        Dim form As New frmSetup
        ' The private load handler is invoked by reflection, with the form as sender and empty
        ' event data. The window's fields are filled without the window ever being shown.
        StartTests.Raise(form, "frmSetup_Load")
        Return form
    End Function

    Private Shared Function NewSettingsFile() As String
        ' The "N" format gives 32 hex digits without dashes. Each call therefore names a file that
        ' does not exist yet, and the window starts on new settings.
        Return Path.Combine(Path.GetTempPath(), "job_" & Guid.NewGuid().ToString("N") & ".xml")
    End Function

    <Fact>
    Public Sub CompaniesWithTheirCredentialsAreSavedAndReopened()
        Dim sFile As String = NewSettingsFile()
        Using form As frmSetup = OpenWindow(sFile), answers As New Dialogs(form)
            ' The port is emptied so that the first save fails. The test expects exactly one
            ' message and no file, then restores the port so the later save succeeds.
            Dim sPort As String = form.txtFtpPort.Text
            form.txtFtpPort.Text = String.Empty
            Click(form.btnSave)
            Assert.Contains("could not save the settings file", answers.Messages.Single())
            Assert.False(File.Exists(sFile))
            form.txtFtpPort.Text = sPort
            form.txtTaskName.Text = "Nightly"
            form.cboAccpacDB_add.Text = "SAMLTD"
            form.chkUseFastDbTools.Checked = True
            ' These controls are not exposed as fields, so they are looked up by name anywhere in
            ' the form's control tree.
            Find(Of ComboBox)(form, "cboServerName").Text = SqlServer
            Find(Of TextBox)(form, "txtServerLoginID").Text = "sa"
            Find(Of TextBox)(form, "txtServerPassword").Text = "DbPw"
            Find(Of ComboBox)(form, "cboDatabaseName").Text = "SAMLTD"
            ' The server, login and password typed above are added with SAMLTD. SAMINC and SAMSYS
            ' are added after it, without new credentials.
            Click(form.btnAccpacDB_Add)
            form.cboAccpacDB_add.Text = "SAMINC"
            Click(form.btnAccpacDB_Add)
            form.cboAccpacDB_add.Text = "SAMSYS"
            Click(form.btnAccpacDB_Add)
            form.LstAccpacDB.SelectedItem = "SAMINC"
            Click(form.btnAccpacDB_Remove)
            ' Removing SAMINC leaves the other two in their order, and the add box keeps the last
            ' name typed.
            Assert.Equal({"SAMLTD", "SAMSYS"}, form.LstAccpacDB.Items.Cast(Of String)())
            Assert.Equal("SAMSYS", form.cboAccpacDB_add.Text)

            Click(form.btnSave)
        End Using

        ' The file is read after the first window is disposed, so it holds what the second save
        ' wrote.
        Dim saved As String = File.ReadAllText(sFile)
        ' The password must not appear in the file as typed. Yet deserializing gives back "DbPw"
        ' below, so the settings type stores it in another form.
        Assert.DoesNotContain("DbPw", saved)
        Using form As frmSetup = OpenWindow(sFile)
            Assert.Equal("Nightly", form.txtTaskName.Text)
            Assert.Equal({"SAMLTD", "SAMSYS"}, form.LstAccpacDB.Items.Cast(Of String)())
        End Using
        ' The file is deserialized directly, so the credentials are checked without going through
        ' the window.
        Dim reread As SOXBackupSettings = CType(New Xml.Serialization.XmlSerializer(GetType(SOXBackupSettings)).Deserialize(New StringReader(saved)), SOXBackupSettings)
        Dim credentials As Credentials = reread.FastDBLoadSettings.Single(Function(c) c.OrgID = "SAMLTD")
        Assert.Equal(SqlServer, credentials.ServerName)
        Assert.Equal("DbPw", credentials.ClearPassword)
        ' Removing a company from the list also drops its credentials from the saved settings.
        Assert.DoesNotContain(reread.FastDBLoadSettings, Function(c) c.OrgID = "SAMINC")
    End Sub

    <Fact>
    Public Sub MssqlDatabasesAreAddedShownAndRemoved()
        Using form As frmSetup = OpenWindow(NewSettingsFile()), answers As New Dialogs(form)
            ' An add with every field blank is refused with one message and leaves the list empty.
            Click(form.btnSqlDB_Add)
            Assert.Contains("cannot be blank", answers.Messages.Single())
            Assert.Empty(form.LstSqlDB.Items)

            ' Each pass fills every field again, because a successful add clears them; the empty
            ' file box is checked below.
            For Each sDatabase As String In {"Payroll", "Crm"}
                Find(Of ComboBox)(form, "cboSQLServerName").Text = SqlServer
                Find(Of TextBox)(form, "txtSQLServerLoginID").Text = "sa"
                Find(Of TextBox)(form, "txtSQLServerPassword").Text = "pw-" & sDatabase
                Find(Of ComboBox)(form, "cboSQLDatabaseName").Text = sDatabase
                Find(Of TextBox)(form, "txtSQLFile").Text = "/backups/" & sDatabase & ".bak"
                Click(form.btnSqlDB_Add)
            Next
            Assert.Equal({"Payroll", "Crm"}, form.LstSqlDB.Items.Cast(Of String)())
            Assert.Equal(String.Empty, Find(Of TextBox)(form, "txtSQLFile").Text)

            ' Selecting an entry loads its saved fields back into the controls, password included.
            form.LstSqlDB.SelectedItem = "Payroll"
            Assert.Equal("/backups/Payroll.bak", Find(Of TextBox)(form, "txtSQLFile").Text)
            Assert.Equal("pw-Payroll", Find(Of TextBox)(form, "txtSQLServerPassword").Text)
            ' After the removal the remaining entry, Crm, is selected and its fields are shown.
            Click(form.btnSQLDB_Remove)
            Assert.Equal({"Crm"}, form.LstSqlDB.Items.Cast(Of String)())
            Assert.Equal("/backups/Crm.bak", Find(Of TextBox)(form, "txtSQLFile").Text)
        End Using
    End Sub

    <Fact>
    Public Sub TheSqlSignOnTestLogsInToTheServer()
        ' A database with a unique name is created on the server from SOX_SQL_SERVER, giving the
        ' sign-on a real target.
        Dim sDatabase As String = NewDatabase("SIGNON")
        Using form As frmSetup = OpenWindow(NewSettingsFile()), answers As New Dialogs(form)
            Find(Of ComboBox)(form, "cboSQLServerName").Text = SqlServer
            Find(Of TextBox)(form, "txtSQLServerLoginID").Text = "sa"
            Find(Of TextBox)(form, "txtSQLServerPassword").Text = SqlPassword
            Find(Of ComboBox)(form, "cboSQLDatabaseName").Text = sDatabase
            Click(form.btnSQLServerSignonTest)
            Find(Of TextBox)(form, "txtSQLServerPassword").Text = "wrong"
            Click(form.btnSQLServerSignonTest)

            ' Messages arrive in click order: the right password succeeds and the wrong one fails.
            ' The server's own error text goes to the Log tab.
            Assert.Contains("succeeded", answers.Messages(0))
            Assert.Contains("failed", answers.Messages(1))
            Assert.Contains("Login failed for user 'sa'.", form.txtLog.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ListsAddAfterTheSelectionRefuseDuplicatesAndKeepASelectionOnRemove()
        Dim sFile As String = NewSettingsFile()
        ' The folders are saved as one comma-separated string, which the window splits into list
        ' items.
        StartTests.SaveSettings(New SOXBackupSettings With {.SharedFolderSelect = "A,C"}, sFile)
        Using form As frmSetup = OpenWindow(sFile)
            Assert.Equal({"A", "C"}, form.lstSharedFolderSelect.Items.Cast(Of String)())
            form.lstSharedFolderSelect.SelectedItem = "A"
            form.txtSharedFolderSelect_Add.Text = " B "
            ' With A selected, " B " is trimmed and inserted right after A. The later "C" is
            ' refused as a duplicate, and its text stays in the box.
            Click(form.btnSharedFolder_Add)
            form.txtSharedFolderSelect_Add.Text = "C"
            Click(form.btnSharedFolder_Add)
            Assert.Equal({"A", "B", "C"}, form.lstSharedFolderSelect.Items.Cast(Of String)())
            Assert.Equal("C", form.txtSharedFolderSelect_Add.Text)

            form.lstSharedFolderSelect.SelectedItem = "C"
            ' Removing the last item selects the one before it, here B.
            Click(form.btnSharedFolderSelect_Remove)
            Assert.Equal("B", form.lstSharedFolderSelect.SelectedItem)
            Click(form.btnSharedFolderSelect_Remove)
            Click(form.btnSharedFolderSelect_Remove)
            Assert.Empty(form.lstSharedFolderSelect.Items)
            ' A remove on an empty list must do nothing rather than throw.
            Click(form.btnSharedFolderSelect_Remove)
        End Using
    End Sub

End Class
