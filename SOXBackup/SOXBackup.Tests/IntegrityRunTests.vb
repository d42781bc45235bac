Imports SOXBackup.Tests.BackupRunTests

''' <summary>
''' The data integrity check after a run, by both paths that LoginToAccpacToCheckIntegrity picks,
''' begun behind the licence check as a test may.
''' </summary>
Public Class IntegrityRunTests

    ''' <summary>
    ''' Runs a backup of no company that checks SAMINC, whose fast check credentials name a database
    ''' with one document of a vendor that does not exist.
    ''' </summary>
    Private Shared Sub CheckPlantedFault(bLoginToAccpac As Boolean)
        Dim sCompany As String = NewDatabase("CHECK",
            "CREATE TABLE CSAPP (SELECTOR char(2) NOT NULL, PGMVER char(3) NOT NULL, PRIMARY KEY (SELECTOR))",
            "CREATE TABLE APVEN (VENDORID char(12) NOT NULL, PRIMARY KEY (VENDORID))",
            "CREATE TABLE APOBL (IDVEND char(12) NOT NULL, IDINVC char(22) NOT NULL, PRIMARY KEY (IDVEND, IDINVC))",
            "INSERT INTO CSAPP VALUES ('AP', '67A')", "INSERT INTO APOBL VALUES ('9999', 'IN-1')")
        Dim settings As New SOXBackupSettings With {
            .WorkingFolder = NewFolder("work"), .TargetFolder = String.Empty, .AccpacDatabases = String.Empty,
            .IntegrityCheck = True, .IntegrityCompany = "SAMINC", .IntegrityLogPath = NewFolder("checks"),
            .FastDBCheckSettings = New List(Of Credentials) From {FastCredentials("SAMINC", sCompany)},
            .JobName = "Check " & bLoginToAccpac.ToString(), .MailServer = "127.0.0.1", .MailPort = CInt(Environment.GetEnvironmentVariable("SOX_SMTP_PORT")),
            .MailFrom = "sox@sample.test", .MailTo = "it@sample.test", .MailZipAttachments = True}
        Dim sLog As String = "SAMINC_DIC_" & settings.TodaysDate.ToString("yyyy_MM_dd") & ".log"

        Global.SOXBackup.My.MySettings.Default("LoginToAccpacToCheckIntegrity") = bLoginToAccpac
        Try
            Using form As frmSetup = RunJob(settings, "SOXBackup")
                Assert.Contains("1 data integrity errors found.", form.txtLog.Text)
                ' The run signs on once, and once more for the check when it signs on to the company.
                Assert.Equal(If(bLoginToAccpac, 2, 1), Text.RegularExpressions.Regex.Matches(form.txtLog.Text, "Signed on to Sage 300\.").Count)
                Assert.Contains("E: Vendor Number [9999], Document Number [IN-1]: Vendor '9999' does not exist.", File.ReadAllLines(Path.Combine(settings.WorkingFolder, sLog)))
                Assert.True(File.Exists(Path.Combine(settings.IntegrityLogPath, sLog)))
                Dim attachments = CType(GetType(frmSetup).GetField("_attachments", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(form), List(Of String))
                Assert.Equal({Path.Combine(settings.IntegrityLogPath, sLog)}, attachments)

                ' The run's log goes by mail with the check's log zipped.
                GetType(frmSetup).GetMethod("MailLog", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form, {"Succeeded"})
                Dim sMailbox As String = Path.Combine(Environment.GetEnvironmentVariable("SOX_MAILBOX"), "new")
                Dim message As String = File.ReadAllText(Directory.GetFiles(sMailbox).OrderBy(Function(f) File.GetLastWriteTimeUtc(f)).Last())
                Assert.Contains("Subject: Check " & bLoginToAccpac.ToString() & " ", message)
                Assert.Contains(" Succeeded", message.Split(ControlChars.Lf).First(Function(l) l.StartsWith("Subject:")))
                Assert.Contains("SOXBackup_Logs.zip", message)
            End Using
        Finally
            Global.SOXBackup.My.MySettings.Default("LoginToAccpacToCheckIntegrity") = True
        End Try
    End Sub

    <Fact>
    Public Sub SignedOnToTheCompanyTheCheckFindsThePlantedFault()
        CheckPlantedFault(True)
    End Sub

    <Fact>
    Public Sub TheFastCheckFindsThePlantedFault()
        CheckPlantedFault(False)
    End Sub

End Class
