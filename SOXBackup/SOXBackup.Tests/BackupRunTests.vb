Imports System.Reflection
Imports SOXBackup.Tests.StartTests

''' <summary>
''' The backup run (SOXBackup), begun behind the licence check as a test may: the window is loaded
''' on the job's settings file and its run routine called directly.
''' </summary>
Public Class BackupRunTests

    ''' <summary>
    ''' The Sage 300 site's organisation SAMINC is dumped by Sage's own Database Dump from the
    ''' database Database Setup names for it.
    ''' </summary>
    Friend Shared Sub EnsureSiteCompany()
        ' Checking sys.databases first means a second call, from this class or another, finds
        ' SAMINC and leaves it as it is, including any rows a test has added since.
        If Rows("master", "SELECT name FROM sys.databases WHERE name = 'SAMINC'").Count = 0 Then
            Execute("master", "CREATE DATABASE SAMINC")
            ' CSCOM is keyed by ORGID and holds one row per organisation; the backup test looks
            ' for this row's company name in the dumped SAMINC CSCOM.csv.
            Execute("SAMINC", "CREATE TABLE CSCOM (ORGID char(6) NOT NULL, CONAME char(60) NOT NULL, HOMECUR char(3) NOT NULL, PRIMARY KEY (ORGID))")
            Execute("SAMINC", "INSERT INTO CSCOM VALUES ('SAMINC', 'Sample Company Inc.', 'USD')")
        End If
    End Sub

    Friend Shared Function NewFolder(sName As String) As String
        ' The first 8 hex digits of a GUID in "N" format (no hyphens) are appended, e.g.
        ' "job_3f2a9c1b", so repeated calls with the same name still get separate folders under
        ' the temp path.
        Dim sFolder As String = Path.Combine(Path.GetTempPath(), sName & "_" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(sFolder)
        Return sFolder
    End Function

    ''' <summary>
    ''' Opens the window on the job and runs its routine (SOXBackup or SOXRestore).
    ''' </summary>
    Friend Shared Function RunJob(settings As SOXBackupSettings, sRoutine As String) As frmSetup
        ' These sign-on fields overwrite whatever the caller set, so every job run through this
        ' helper signs on as the same user to SAMLTD with the same version.
        settings.AccpacUser = "ADMIN"
        settings.AccpacClearPassword = "ADMIN"
        settings.AccpacLoginDB = "SAMLTD"
        settings.AccpacVersion = "67A"
        ' A zero FtpDelay is the case the back-off test shows returning False on the first
        ' attempt, so retries do not hold up the run.
        settings.FtpDelay = 0
        Dim sFile As String = Path.Combine(NewFolder("job"), "job.xml")
        ' The settings are written to a new job.xml and the window is opened on that file, so the
        ' run reads them back the same way it reads any settings file.
        SaveSettings(settings, sFile)
        Dim form As frmSetup = SetupWindowTests.OpenWindow(sFile)
        ' The private _attachments field is set to an empty list by reflection before the routine
        ' runs; IntegrityRunTests reads the same field afterwards to see which files the run
        ' queued.
        GetType(frmSetup).GetField("_attachments", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(form, New List(Of String))
        ' The routine is found by name as a private instance method and invoked with no arguments,
        ' so sRoutine must match exactly; a wrong name makes GetMethod return Nothing and the
        ' Invoke call throw.
        GetType(frmSetup).GetMethod(sRoutine, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, Nothing)
        ' The form is returned without being disposed so the caller can still read txtLog; callers
        ' dispose it with Using or Dispose().
        Return form
    End Function

    <Fact>
    Public Sub ABackupDumpsTheCompaniesCopiesTheSharedDataBacksUpSqlAndPrunesArchives()
        ' SAMINC is listed in AccpacDatabases but has no fast credentials here, so its database
        ' must exist before the run.
        EnsureSiteCompany()
        Dim sTarget As String = NewFolder("archive")
        ' There are two dated folders and one folder without a date. With NumberOfArchives = 2 and
        ' today's folder added, 2001_01_01 is pruned and 2001_01_02 stays. "keep" is not a date
        ' name and survives, as the assertion below checks.
        For Each sOld As String In {"2001_01_01", "2001_01_02", "keep"}
            Directory.CreateDirectory(Path.Combine(sTarget, sOld))
        Next
        Dim sPayroll As String = NewDatabase("PAYROLL", "CREATE TABLE EMP (ID int NOT NULL)", "INSERT INTO EMP VALUES (7)")
        ' SAMLTD gets fast credentials that point at a separate FAST database, so its CSCOM.csv
        ' must contain the 'SAMLTD' row from that database.
        Dim settings As New SOXBackupSettings With {
            .WorkingFolder = NewFolder("work"), .TargetFolder = sTarget, .NumberOfArchives = 2,
            .AccpacDatabases = "SAMLTD,SAMINC", .BackupSharedFolder = True, .FtpFiles = False,
            .FastDBLoadSettings = New List(Of Credentials) From {FastCredentials("SAMLTD", NewDatabase("FAST", "CREATE TABLE CSCOM (ORGID char(6) NOT NULL, PRIMARY KEY (ORGID))", "INSERT INTO CSCOM VALUES ('SAMLTD')"))},
            .MSSQLDatabaseSettings = New List(Of MSSQLDatabase) From {New MSSQLDatabase With {.ServerName = SqlServer, .UserID = "sa", .ClearPassword = SqlPassword, .Database = sPayroll, .FilePath = Path.Combine(NewFolder("sqlbackup"), "payroll.bak")}}}

        Using form As frmSetup = RunJob(settings, "SOXBackup")
            ' The dump folder is TodaysDate formatted as yyyy_MM_dd under TargetFolder, followed
            ' by Dump.
            Dim sDump As String = Path.Combine(sTarget, settings.TodaysDate.ToString("yyyy_MM_dd"), "Dump")
            ' The run's log is passed as the failure message, so a missing SAMLTD.DCT shows what
            ' the run wrote.
            Assert.True(File.Exists(Path.Combine(sDump, "SAMLTD.DCT")), form.txtLog.Text)
            Assert.Contains("SAMLTD", File.ReadAllText(Path.Combine(sDump, "SAMLTD", "CSCOM.csv")))
            Assert.Contains("Sample Company Inc.", File.ReadAllText(Path.Combine(sDump, "SAMINC", "CSCOM.csv")))
            Assert.True(File.Exists(Path.Combine(sDump, "SharedData", "orgs.xml")))
            ' The SQL backup is found in the dump folder under its file name, even though FilePath
            ' pointed at a separate sqlbackup folder.
            Assert.True(File.Exists(Path.Combine(sDump, "payroll.bak")))
            Assert.Equal({"2001_01_02", settings.TodaysDate.ToString("yyyy_MM_dd"), "keep"}, Directory.GetDirectories(sTarget).Select(AddressOf Path.GetFileName).OrderBy(Function(d) d))
            Assert.Contains("Backup completed", form.txtLog.Text)
            ' This catches a failed step that is only logged, even when all the expected files
            ' were produced.
            Assert.DoesNotContain("ERROR", form.txtLog.Text)
        End Using
    End Sub

    <Fact>
    Public Sub TheBackOffWaitsOnlyWithinTheMaximumAndStopsOnCancel()
        Dim settings As New SOXBackupSettings With {.FtpDelay = 0, .FtpMaxDelay = 15}
        Dim tools As New Tools(settings, Nothing)
        ' With FtpDelay 0, the first attempt yields False.
        Assert.False(tools.BinaryExponentialBackoff(1))
        settings.FtpDelay = 1
        Assert.False(tools.BinaryExponentialBackoff(5))
        ' Canceled is set before the fourth attempt, and the call must return False in under 5
        ' seconds, so a cancel ends the back-off early instead of letting it wait out the delay.
        settings.Canceled = True
        Dim timer As Stopwatch = Stopwatch.StartNew()
        Assert.False(tools.BinaryExponentialBackoff(4))
        Assert.True(timer.Elapsed.TotalSeconds < 5)
    End Sub

    <Fact>
    Public Sub AnUploadSendsTheVolumesAndTheirListLastOrNamesWhatItCouldNotSend()
        EnsureSiteCompany()
        ' The remote folder is created directly under the FTP server's root (SOX_FTP_ROOT), so the
        ' test can read the uploaded files from disk.
        Dim sRemote As String = "run_" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Directory.CreateDirectory(Path.Combine(Environment.GetEnvironmentVariable("SOX_FTP_ROOT"), sRemote))
        Dim settings As New SOXBackupSettings With {
            .WorkingFolder = NewFolder("work"), .TargetFolder = NewFolder("archive"), .AccpacDatabases = "SAMINC",
            .FtpFiles = True, .FtpServer = "127.0.0.1", .FtpPort = CInt(Environment.GetEnvironmentVariable("SOX_FTP_PORT")),
            .FtpUser = "sox", .FtpClearPassword = "sox-ftp", .FtpRemotePath = "/" & sRemote, .FtpFileSize = 1, .FtpFileSizeUnit = "kbytes"}

        Using form As frmSetup = RunJob(settings, "SOXBackup")
            Dim sent As String = Path.Combine(Environment.GetEnvironmentVariable("SOX_FTP_ROOT"), sRemote)
            Dim list As String() = File.ReadAllLines(Path.Combine(sent, "upload.txt"))
            Assert.Contains("SOXBackup.7z.001", list)
            ' The file names listed in upload.txt must equal the other files on the server
            ' exactly, with nothing extra and nothing missing.
            Assert.Equal(list.OrderBy(Function(f) f), Directory.GetFiles(sent).Select(AddressOf Path.GetFileName).Where(Function(f) f <> "upload.txt").OrderBy(Function(f) f))
            ' upload.txt has the latest write time of all the files, which shows it was sent last.
            Assert.True(File.GetLastWriteTimeUtc(Path.Combine(sent, "upload.txt")) >= Directory.GetFiles(sent).Max(Function(f) File.GetLastWriteTimeUtc(f)))
        End Using

        ' Only the password changes, so the second run fails to log on. Its log must then name
        ' every unsent file under "These files were not uploaded:", volumes and upload.txt alike.
        settings.FtpClearPassword = "wrong"
        Using form As frmSetup = RunJob(settings, "SOXBackup")
            Assert.Contains("These files were not uploaded:" & Environment.NewLine, form.txtLog.Text)
            Assert.Contains("ERROR:     SOXBackup.7z.001", form.txtLog.Text)
            Assert.Contains("ERROR:     upload.txt", form.txtLog.Text)
        End Using
    End Sub

End Class
