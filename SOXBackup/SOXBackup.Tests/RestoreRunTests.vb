Imports SOXBackup.Tests.BackupRunTests

''' <summary>
''' The restore run (SOXRestore) of a backup made by the backup run, both through the FTP server,
''' begun behind the licence check as a test may.
''' </summary>
Public Class RestoreRunTests

    ''' <summary>
    ''' Backup and restore jobs are built the same way, so both use one remote folder and differ
    ''' only in Mode.
    ''' </summary>
    Private Shared Function FtpJob(sMode As String, sRemote As String) As SOXBackupSettings
        Return New SOXBackupSettings With {
            .Mode = sMode, .WorkingFolder = NewFolder("work"), .TargetFolder = NewFolder("archive"),
            .FtpFiles = True, .FtpServer = "127.0.0.1", .FtpPort = CInt(Environment.GetEnvironmentVariable("SOX_FTP_PORT")),
            .FtpUser = "sox", .FtpClearPassword = "sox-ftp", .FtpRemotePath = "/" & sRemote, .FtpLeaveFiles = True}
    End Function

    ''' <summary>
    ''' Each test gets its own empty folder under the FTP root, so it sees no files from another
    ''' run.
    ''' </summary>
    Private Shared Function NewRemoteFolder() As String
        Dim sRemote As String = "run_" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Directory.CreateDirectory(Path.Combine(Environment.GetEnvironmentVariable("SOX_FTP_ROOT"), sRemote))
        Return sRemote
    End Function

    <Fact>
    Public Sub ABackupIsRestoredUnderItsIdAndAsAnotherWithSharedDataAndSql()
        EnsureSiteCompany()
        Dim sRemote As String = NewRemoteFolder()
        ' The site's shared data folder gets notes.txt set to "before" the backup and "after" it,
        ' so the restore must bring back "before".
        Dim sSite As String = New Tools().SharedDataPath()
        File.WriteAllText(Path.Combine(sSite, "notes.txt"), "before")
        Dim sFast As String = NewDatabase("FAST", "CREATE TABLE CSCOM (ORGID char(6) NOT NULL, PRIMARY KEY (ORGID))", "INSERT INTO CSCOM VALUES ('SAMLTD')",
                                          "CREATE TABLE APVEN (VENDORID char(12) NOT NULL, PRIMARY KEY (VENDORID))", "INSERT INTO APVEN VALUES ('1200')")
        Dim sPayroll As String = NewDatabase("PAYROLL", "CREATE TABLE EMP (ID int NOT NULL)", "INSERT INTO EMP VALUES (7)")
        Dim payroll As New MSSQLDatabase With {.ServerName = SqlServer, .UserID = "sa", .ClearPassword = SqlPassword, .Database = sPayroll}
        Dim backup As SOXBackupSettings = FtpJob(Global.SOXBackup.My.MySettings.Default.MODE_BACKUP, sRemote)
        backup.AccpacDatabases = "SAMLTD,SAMINC"
        backup.BackupSharedFolder = True
        backup.FastDBLoadSettings = New List(Of Credentials) From {FastCredentials("SAMLTD", sFast)}
        backup.MSSQLDatabaseSettings = New List(Of MSSQLDatabase) From {payroll}
        ' The backup run only has to leave its upload on the server, so its window is disposed
        ' right away.
        RunJob(backup, "SOXBackup").Dispose()

        File.WriteAllText(Path.Combine(sSite, "notes.txt"), "after")
        ' Each change made after the backup (a new org row, a second employee) must be undone by
        ' the restore.
        Execute("SAMINC", "INSERT INTO CSCOM VALUES ('ZZZ', 'Added after the backup', 'USD')")
        Execute(sPayroll, "INSERT INTO EMP VALUES (8)")
        Dim sRestoredAs As String = NewDatabase("RESTORED")
        Dim restore As SOXBackupSettings = FtpJob(Global.SOXBackup.My.MySettings.Default.MODE_RESTORE, sRemote)
        restore.AccpacDatabases = "SAMLTD,SAMINC"
        restore.BackupSharedFolder = True
        ' SAMLTD's dump is loaded into the new RESTORED database under the ID SAMINC, so CSCOM
        ' there reads SAMINC while APVEN keeps vendor 1200.
        restore.FastDBLoadSettings = New List(Of Credentials) From {FastCredentials("SAMLTD", sRestoredAs, "SAMINC")}
        restore.MSSQLDatabaseSettings = New List(Of MSSQLDatabase) From {payroll}

        Using form As frmSetup = RunJob(restore, "SOXRestore")
            Assert.Equal({"SAMINC"}, Rows(sRestoredAs, "SELECT ORGID FROM CSCOM"))
            Assert.Equal({"1200"}, Rows(sRestoredAs, "SELECT VENDORID FROM APVEN"))
            ' SAMINC is restored from its own dump, so the ZZZ row added after the backup is gone.
            Assert.Equal({"SAMINC"}, Rows("SAMINC", "SELECT ORGID FROM CSCOM"))
            Assert.Equal({"7"}, Rows(sPayroll, "SELECT ID FROM EMP"))
            Assert.Equal("before", File.ReadAllText(Path.Combine(sSite, "notes.txt")))
            ' The downloaded first volume stays in DownloadFolder after the restore.
            Assert.True(File.Exists(Path.Combine(restore.DownloadFolder, "SOXBackup.7z.001")))
            Assert.Contains("Restore completed", form.txtLog.Text)
            Assert.DoesNotContain("ERROR", form.txtLog.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ARestoreRefusesASystemDatabaseAndStopsWhenNothingIsDownloaded()
        ' The remote folder is empty, so nothing is downloaded: the log names upload.txt as an
        ' error and the run stops before any Database Load step.
        Dim restore As SOXBackupSettings = FtpJob(Global.SOXBackup.My.MySettings.Default.MODE_RESTORE, NewRemoteFolder())
        restore.AccpacDatabases = "SAMLTD"
        Using form As frmSetup = RunJob(restore, "SOXRestore")
            Assert.Contains("ERROR: Nothing was downloaded to restore.", form.txtLog.Text)
            Assert.Contains("ERROR:     upload.txt", form.txtLog.Text)
            Assert.DoesNotContain("Database Load", form.txtLog.Text)
        End Using

        Dim sDumped As String = NewDatabase("COMP", "CREATE TABLE CSCOM (ORGID char(6) NOT NULL, PRIMARY KEY (ORGID))", "INSERT INTO CSCOM VALUES ('SAMLTD')")
        ' This is a local backup without FTP of SAMLTD only; the restore below asks for SAMLTD and
        ' SAMINC from the same TargetFolder, so SAMINC's dataset is missing.
        Dim backup As New SOXBackupSettings With {.WorkingFolder = NewFolder("work"), .TargetFolder = NewFolder("archive"), .AccpacDatabases = "SAMLTD",
            .FastDBLoadSettings = New List(Of Credentials) From {FastCredentials("SAMLTD", sDumped)}}
        RunJob(backup, "SOXBackup").Dispose()
        Dim sTarget As String = NewDatabase("TOSYS")
        Dim local As New SOXBackupSettings With {.Mode = Global.SOXBackup.My.MySettings.Default.MODE_RESTORE, .WorkingFolder = NewFolder("work"), .TargetFolder = backup.TargetFolder,
            .AccpacDatabases = "SAMLTD,SAMINC", .FastDBLoadSettings = New List(Of Credentials) From {FastCredentials("SAMLTD", sTarget, "SAMSYS")}}
        Using form As frmSetup = RunJob(local, "SOXRestore")
            Assert.Contains("Database ID SAMSYS is defined as a System Database", form.txtLog.Text)
            Assert.Contains("Dataset SAMINC does not exist", form.txtLog.Text)
            Assert.Equal({"0"}, Rows(sTarget, "SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES"))
        End Using
    End Sub

End Class
