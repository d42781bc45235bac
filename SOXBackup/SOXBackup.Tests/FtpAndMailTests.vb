Imports SOXBackup.Tests.StartTests

''' <summary>
''' The FTP and e-mail tabs' test buttons, against the real servers test.sh starts on 127.0.0.1.
''' </summary>
Public Class FtpAndMailTests

    <Fact>
    Public Sub TheFtpTestConnectsByFtpAndSftpAndOffersItsLogOnFailure()
        ' The Dialogs helper accepts each message box and records its text, so Messages(0) to
        ' Messages(2) match the three test clicks in order.
        Using form As frmSetup = SetupWindowTests.OpenWindow(Path.GetTempFileName() & ".xml"), answers As New Dialogs(form)
            form.cboFtpProtocol.SelectedIndex = SOXBackupSettings.PROTOCOL_FTP
            form.txtFtpServer.Text = "127.0.0.1"
            form.txtFtpID.Text = "sox"
            form.txtFtpPass.Text = "sox-ftp"
            form.txtFtpRemotePath.Text = "/"
            ' Choosing FTP sets the default port 21; the test then replaces it with the local
            ' server's port from SOX_FTP_PORT.
            Assert.Equal("21", form.txtFtpPort.Text)
            form.txtFtpPort.Text = Environment.GetEnvironmentVariable("SOX_FTP_PORT")
            Click(form.btnFtpTest)

            ' Switching to SFTP resets the port to 22 and disables the SSL check box.
            form.cboFtpProtocol.SelectedIndex = SOXBackupSettings.PROTOCOL_SFTP
            Assert.Equal("22", form.txtFtpPort.Text)
            Assert.False(form.chkFtpEnableSSL.Enabled)
            form.txtFtpPort.Text = Environment.GetEnvironmentVariable("SOX_SFTP_PORT")
            form.txtFtpID.Text = "soxsftp"
            form.txtFtpPass.Text = "sox-sftp"
            Click(form.btnFtpTest)

            ' With a wrong password, the third message offers the protocol log. The log file
            ' records "Failed:", and the file named by XDG_OPEN_LOG records the log's path,
            ' showing the window asked the system to open it.
            form.txtFtpPass.Text = "wrong"
            Click(form.btnFtpTest)

            Assert.Contains("succeeded", answers.Messages(0))
            Assert.Contains("succeeded", answers.Messages(1))
            Assert.Contains("communication protocol log", answers.Messages(2))
            Assert.Contains("Failed:", File.ReadAllText(Tools.FtpLogFile))
            Assert.Contains(Tools.FtpLogFile, File.ReadAllText(Environment.GetEnvironmentVariable("XDG_OPEN_LOG")))
        End Using
    End Sub

    <Fact>
    Public Sub TheMailTestDeliversAndRefusesABlankServerAndThePlaceholderAddress()
        Dim sMailbox As String = Path.Combine(Environment.GetEnvironmentVariable("SOX_MAILBOX"), "new")
        ' Counting the mailbox's new folder before the test lets the later assert require exactly
        ' one new message; a missing folder counts as 0.
        Dim nBefore As Integer = If(Directory.Exists(sMailbox), Directory.GetFiles(sMailbox).Length, 0)
        Using form As frmSetup = SetupWindowTests.OpenWindow(Path.GetTempFileName() & ".xml"), answers As New Dialogs(form)
            ' The default button fills in the placeholder address. The first test click is refused
            ' for the blank server, the second for that placeholder, and only the third sends.
            Click(form.btnDefaultEmail)
            Assert.Equal("emailto@yourcompany.com", form.txtMailTo.Text)
            Click(form.btnMailTest)
            Assert.Contains("SMTP server cannot be blank.", form.txtLog.Text)
            form.txtSmtpServer.Text = "127.0.0.1"
            Click(form.btnMailTest)
            Assert.Contains("emailto@yourcompany.com is not a valid email address.", form.txtLog.Text)
            form.txtSmtpPort.Text = Environment.GetEnvironmentVariable("SOX_SMTP_PORT")
            form.txtMailTo.Text = "it@sample.test"
            form.txtMailFrom.Text = "sox@sample.test"
            Click(form.btnMailTest)

            Assert.Contains("succeeded", answers.Messages.Last())
        End Using
        ' The file with the newest write time is taken as the message just sent.
        Dim message As String = File.ReadAllText(Directory.GetFiles(sMailbox).OrderBy(Function(f) File.GetLastWriteTimeUtc(f)).Last())
        Assert.Equal(nBefore + 1, Directory.GetFiles(sMailbox).Length)
        Assert.Contains("To: it@sample.test", message)
        Assert.Contains("test message", message)
    End Sub

End Class
