Imports System.IO
Imports System.Net
Imports System.Reflection
Imports LansaTra.AccpacAPI

''' <summary>
''' The program's helpers for one job: logging to the Log tab and the job's log file, paths and
''' folders, and the transfer, compression and database steps of a run.
''' </summary>
Public Class Tools
    Private ReadOnly _settings As SOXBackupSettings = Nothing
    Private ReadOnly _txtLog As TextBox = Nothing
    Private _errorEvents As Boolean = False

    Public Sub New()
    End Sub

    Public Sub New(settings As SOXBackupSettings, txtLog As TextBox)
        _settings = settings
        _txtLog = txtLog
    End Sub

#Region "Logging"

    ''' <summary>
    ''' The job's log file: one a day in the application's log folder.
    ''' </summary>
    Public ReadOnly Property LogFile As String
        Get
            Return Path.Combine(SOXBackupSettings.ApplicationLogFolder, Application.ProductName & "_" & Format(Now, "yyyy_MM_dd") & ".log")
        End Get
    End Property

    ''' <summary>
    ''' True once an error has been logged, or a step has marked the run as failed.
    ''' </summary>
    Public Property ErrorEvents As Boolean
        Get
            Return _errorEvents
        End Get
        Set(value As Boolean)
            _errorEvents = value
        End Set
    End Property

    ''' <summary>
    ''' At the Summary level, indented information lines (the details of a step) are left out.
    ''' Errors and warnings are always logged.
    ''' </summary>
    Public Sub LogIt(sMessage As String, entryType As EventLogEntryType)
        If entryType = EventLogEntryType.Error Then
            _errorEvents = True
        End If
        If _settings IsNot Nothing AndAlso entryType = EventLogEntryType.Information AndAlso sMessage.StartsWith(" ") AndAlso
           _settings.LogLevel.ToUpper() = My.Settings.LOG_LEVEL_SUMMARY.ToUpper() Then
            Return
        End If
        Dim sLine As String = Format(Now, "yyyy-MM-dd HH:mm:ss") & If(entryType = EventLogEntryType.Error, " ERROR: ", " ") & sMessage
        LogAppend(sLine)
        Try
            File.AppendAllText(LogFile, sLine & Environment.NewLine)
        Catch ex As IOException
            ' The Log tab still shows the line when the file is busy.
        End Try
    End Sub

    Public Sub LogAppend(sMessage As String)
        If _txtLog IsNot Nothing Then
            _txtLog.AppendText(sMessage & Environment.NewLine)
            Application.DoEvents()
        End If
    End Sub

    Public Sub LogClear()
        If _txtLog IsNot Nothing Then
            _txtLog.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Writes to the system's event log under the given source, or to the application's log folder
    ''' where the system keeps none.
    ''' </summary>
    Public Function WriteToEventLog(sEntry As String, sAppName As String, eventType As EventLogEntryType, sLogName As String) As Boolean
        Try
            If Not EventLog.SourceExists(sAppName) Then
                EventLog.CreateEventSource(sAppName, sLogName)
            End If
            EventLog.WriteEntry(sAppName, sEntry, eventType)
            Return True
        Catch ex As Exception
            Try
                File.AppendAllText(Path.Combine(SOXBackupSettings.ApplicationLogFolder, sLogName & ".log"), Format(Now, "yyyy-MM-dd HH:mm:ss") & " " & eventType.ToString() & " " & sAppName & ": " & sEntry & Environment.NewLine)
                Return True
            Catch
                Return False
            End Try
        End Try
    End Function

#End Region

#Region "Paths and folders"

    ''' <summary>
    ''' Trims each part and joins them; an empty first part is dropped.
    ''' </summary>
    Public Function AppendPath(ByVal ParamArray args() As String) As String
        Dim sBuffer As String = Nothing

        For i As Integer = 0 To args.GetUpperBound(0)
            Dim sTemp As String = Trim(args(i))
            If sBuffer <> Nothing Then
                sBuffer = Path.Combine(sBuffer, sTemp)
            Else
                sBuffer = sTemp
            End If
        Next
        Return sBuffer
    End Function

    Public Function ElapsedTime(timer As Stopwatch) As String
        Return timer.Elapsed.ToString("hh\:mm\:ss")
    End Function

    Public Shared ReadOnly Property BuildNumber As String
        Get
            Return Assembly.GetExecutingAssembly().GetName().Version.ToString()
        End Get
    End Property

    ''' <summary>
    ''' Sage 300's shared data folder, as its installer recorded it.
    ''' </summary>
    Public Function SharedDataPath() As String
        Return AccpacPaths.Instance.SharedDataPath
    End Function

    Public Function BuildConnectionString(sServer As String, sLogin As String, sPassword As String, sDatabase As String) As String
        Dim builder As New SqlClient.SqlConnectionStringBuilder With {
            .DataSource = sServer,
            .UserID = sLogin,
            .Password = sPassword,
            .InitialCatalog = sDatabase}
        Return builder.ConnectionString
    End Function

#End Region

#Region "Run steps"

    ''' <summary>
    ''' The Cancel button of the window sets the job's Canceled flag; pending clicks are handled
    ''' first.
    ''' </summary>
    Public Function CancelButtonPressed() As Boolean
        Application.DoEvents()
        Return _settings IsNot Nothing AndAlso _settings.Canceled
    End Function

    ''' <summary>
    ''' Empties the folder, creating it when missing. Subfolders are deleted only when bRecursive is
    ''' set, so archives kept below the folder survive.
    ''' </summary>
    Public Function ClearFolder(sFolder As String, bRecursive As Boolean) As Boolean
        Try
            If Not Directory.Exists(sFolder) Then
                Directory.CreateDirectory(sFolder)
                Return True
            End If
            For Each sFile As String In Directory.GetFiles(sFolder)
                File.Delete(sFile)
            Next
            If bRecursive Then
                For Each sDir As String In Directory.GetDirectories(sFolder)
                    Directory.Delete(sDir, True)
                Next
            End If
            Return True
        Catch ex As Exception
            LogIt(ex.Message, EventLogEntryType.Error)
            Return False
        End Try
    End Function

    Public Function CreateFolder(sFolder As String, bLogErrors As Boolean) As Boolean
        Try
            Directory.CreateDirectory(sFolder)
            Return True
        Catch ex As Exception
            If bLogErrors Then
                LogIt(ex.Message, EventLogEntryType.Error)
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Copies the folder's files, and its subfolders too when bRecursive is set.
    ''' </summary>
    Public Function CopyFiles(sSource As String, sTarget As String, bRecursive As Boolean, bOverwrite As Boolean) As Boolean
        Try
            Directory.CreateDirectory(sTarget)
            For Each sFile As String In Directory.GetFiles(sSource)
                File.Copy(sFile, Path.Combine(sTarget, Path.GetFileName(sFile)), bOverwrite)
            Next
            If bRecursive Then
                For Each sDir As String In Directory.GetDirectories(sSource)
                    If Not CopyFiles(sDir, Path.Combine(sTarget, Path.GetFileName(sDir)), True, bOverwrite) Then
                        Return False
                    End If
                Next
            End If
            Return True
        Catch ex As Exception
            LogIt(ex.Message, EventLogEntryType.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Waits before retry nAttempt: FtpDelay minutes doubled for each earlier retry. False, without
    ''' waiting, when no delay is set, when that wait would take the total past FtpMaxDelay minutes,
    ''' or when Cancel is pressed while waiting.
    ''' </summary>
    Public Function BinaryExponentialBackoff(nAttempt As Integer) As Boolean
        If _settings Is Nothing OrElse _settings.FtpDelay <= 0 OrElse nAttempt > 30 Then
            Return False
        End If
        If _settings.FtpDelay * ((2L ^ nAttempt) - 1) > _settings.FtpMaxDelay Then
            Return False
        End If
        Dim wait As Stopwatch = Stopwatch.StartNew()
        Dim nMinutes As Long = CLng(_settings.FtpDelay * (2L ^ (nAttempt - 1)))
        LogIt(String.Format("    Retrying in {0} minutes.", nMinutes), EventLogEntryType.Information)
        While wait.Elapsed.TotalMinutes < nMinutes
            Threading.Thread.Sleep(200)
            If CancelButtonPressed() Then
                Return False
            End If
        End While
        Return True
    End Function

    ''' <summary>
    ''' 7-Zip's folder, as its installer records it in the registry.
    ''' </summary>
    Public ReadOnly Property SevenZipPath As String
        Get
            Return If(TryCast(Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\7-Zip", "Path", Nothing), String), String.Empty)
        End Get
    End Property

    ''' <summary>
    ''' 7-Zip's 7z.exe is installed.
    ''' </summary>
    Public Function SevenZipExists() As Boolean
        Return File.Exists(Path.Combine(SevenZipPath, "7z.exe"))
    End Function

    ''' <summary>
    ''' Where the data integrity check of a company writes what it found.
    ''' </summary>
    Public Function IntegrityCheckFilePath(sOrgId As String) As String
        Return Path.Combine(SOXBackupSettings.ApplicationLogFolder, sOrgId & "_DIC.log")
    End Function

    ''' <summary>
    ''' Opens an address or document with the desktop's program for it: the shell does it on
    ''' Windows, xdg-open elsewhere (Mono's shell execution no longer hands addresses on).
    ''' </summary>
    Public Shared Sub OpenDocument(sDocument As String)
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            ' xdg-open hands the document on and ends at once.
            Process.Start(New ProcessStartInfo("xdg-open", """" & sDocument & """") With {.UseShellExecute = False}).WaitForExit()
        Else
            Process.Start(sDocument)
        End If
    End Sub

    Public Shared ReadOnly Property FtpLogFile As String
        Get
            Return Path.Combine(SOXBackupSettings.ApplicationLogFolder, "Ftp.log")
        End Get
    End Property

    Public Shared ReadOnly Property EmailLogFile As String
        Get
            Return Path.Combine(SOXBackupSettings.ApplicationLogFolder, "Email.log")
        End Get
    End Property

    ''' <summary>
    ''' Maps the drive to the shared folder with "net use", as a user would; True when net
    ''' succeeds.
    ''' </summary>
    Public Function MapDrive(sDrive As String, sFolder As String) As Boolean
        Return RunProgram("net", String.Format("use {0} ""{1}""", sDrive, sFolder)) = 0
    End Function

    ''' <summary>
    ''' Removes the drive's mapping; a drive that is not mapped (net's answer 2) counts as done.
    ''' </summary>
    Public Function UnMapDrive(sDrive As String) As Boolean
        Dim nExit As Integer = RunProgram("net", String.Format("use {0} /delete", sDrive))
        Return nExit = 0 OrElse nExit = 2
    End Function

    ''' <summary>
    ''' Runs a program, logs what it writes, and answers its exit code (-1 when it cannot start).
    ''' </summary>
    Private Function RunProgram(sProgram As String, sArguments As String) As Integer
        Try
            Dim info As New ProcessStartInfo(sProgram, sArguments) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True, .CreateNoWindow = True}
            Using proc As Process = Process.Start(info)
                Dim sOutput As String = proc.StandardOutput.ReadToEnd() & proc.StandardError.ReadToEnd()
                proc.WaitForExit()
                For Each sLine As String In sOutput.Split({ControlChars.Lf, ControlChars.Cr}, StringSplitOptions.RemoveEmptyEntries)
                    LogIt("    " & sLine, EventLogEntryType.Information)
                Next
                Return proc.ExitCode
            End Using
        Catch ex As Exception
            LogIt(ex.Message, EventLogEntryType.Error)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Backs the MSSQL database up with T-SQL BACKUP DATABASE to its file device (a file on the
    ''' server) or else its file, and copies the backup into the dump folder; with neither, the
    ''' backup is written there as DATABASE.bak.
    ''' </summary>
    Public Function BackupSQLDatabase(sFolder As String, database As MSSQLDatabase) As Boolean
        Dim sBackupFile As String = If(database.FileDevice <> String.Empty, database.FileDevice, database.FilePath)
        If sBackupFile = String.Empty Then
            sBackupFile = Path.Combine(sFolder, database.Database & ".bak")
        End If
        Dim sStep As String = String.Format(My.Resources.MSG_SQL_BACKUP, database.Database, sBackupFile)
        Dim timer As Stopwatch = Stopwatch.StartNew()
        LogIt(String.Format(My.Resources.MSG_STARTED, sStep), EventLogEntryType.Information)
        Try
            ExecuteOnMaster(database, "BACKUP DATABASE [{0}] TO DISK = @file WITH INIT", sBackupFile)
            Dim sCopy As String = Path.Combine(sFolder, Path.GetFileName(sBackupFile))
            If Path.GetFullPath(sCopy) <> Path.GetFullPath(sBackupFile) Then
                Directory.CreateDirectory(sFolder)
                File.Copy(sBackupFile, sCopy, True)
            End If
            timer.Stop()
            LogIt(String.Format(My.Resources.MSG_SUCCEEDED, sStep) & " " & String.Format(My.Resources.MSG_TOTAL_TIME, ElapsedTime(timer)), EventLogEntryType.Information)
            Return True
        Catch ex As Exception
            LogIt("    " & ex.Message, EventLogEntryType.Information)
            LogIt(String.Format(My.Resources.MSG_FAILED, sStep), EventLogEntryType.Error)
            Return False
        End Try
    End Function

    ' Runs a BACKUP or RESTORE statement for the database (its name in place of {0}) on its
    ' server's master database, with the backup file as @file.
    Private Sub ExecuteOnMaster(database As MSSQLDatabase, sStatement As String, sBackupFile As String)
        Using conn As New SqlClient.SqlConnection(BuildConnectionString(database.ServerName, database.UserID, database.ClearPassword, "master"))
            conn.Open()
            Dim cmd As New SqlClient.SqlCommand(String.Format(sStatement, database.Database.Replace("]", "]]")), conn)
            cmd.Parameters.AddWithValue("@file", sBackupFile)
            cmd.CommandTimeout = 0
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Compresses the folder (the folder itself, so the archive holds it by name) with 7-Zip into
    ''' volumes ARCHIVE.001, ARCHIVE.002... of the given size (e.g. 100m).
    ''' </summary>
    Public Function CompressFolder(sFolder As String, sArchive As String, sVolumeSize As String) As Boolean
        For Each sOld As String In Directory.GetFiles(Path.GetDirectoryName(sArchive), Path.GetFileName(sArchive) & ".*")
            File.Delete(sOld)
        Next
        Return SevenZip(String.Format(My.Resources.MSG_COMPRESS, sFolder, sArchive), String.Format("a -t7z -y -v{0} ""{1}"" ""{2}""", sVolumeSize, sArchive, sFolder))
    End Function

    ''' <summary>
    ''' Runs 7-Zip for a step of the run, logging how the step went.
    ''' </summary>
    Private Function SevenZip(sStep As String, sArguments As String) As Boolean
        If Not SevenZipExists() Then
            LogIt(String.Format(My.Resources.ERROR_SEVEN_ZIP_MISSING, Application.ProductName), EventLogEntryType.Error)
            Return False
        End If
        LogIt(String.Format(My.Resources.MSG_STARTED, sStep), EventLogEntryType.Information)
        If RunProgram(Path.Combine(SevenZipPath, "7z.exe"), sArguments) <> 0 Then
            LogIt(String.Format(My.Resources.MSG_FAILED, sStep), EventLogEntryType.Error)
            Return False
        End If
        LogIt(String.Format(My.Resources.MSG_SUCCEEDED, sStep), EventLogEntryType.Information)
        Return True
    End Function

    ''' <summary>
    ''' Sends the file to the job's FTP or SFTP server; failures are logged, successes too unless
    ''' bLogErrorsOnly.
    ''' </summary>
    Public Function Upload(sLocalFile As String, sRemoteFile As String, bLogErrorsOnly As Boolean) As Boolean
        Return JobTransfer("STOR", String.Format(My.Resources.MSG_UPLOAD, sRemoteFile), sRemoteFile, sLocalFile, bLogErrorsOnly)
    End Function

    ''' <summary>
    ''' A transfer with the job's server for a step of the run; a failure is logged as a warning,
    ''' which the run's retries decide on.
    ''' </summary>
    Private Function JobTransfer(sCommand As String, sStep As String, sRemoteFile As String, sLocalFile As String, bLogErrorsOnly As Boolean) As Boolean
        Try
            Transfer(_settings.FtpServer, _settings.FtpProtocol, _settings.FtpUser, _settings.FtpClearPassword, CStr(_settings.FtpPort), _settings.FtpEnableSSL, _settings.FtpRemotePath, sCommand, sRemoteFile, sLocalFile)
            If Not bLogErrorsOnly Then
                LogIt(String.Format(My.Resources.MSG_SUCCEEDED, sStep), EventLogEntryType.Information)
            End If
            Return True
        Catch ex As Exception
            LogIt("    " & ex.Message, EventLogEntryType.Information)
            LogIt(String.Format(My.Resources.MSG_FAILED, sStep), EventLogEntryType.Warning)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Fetches a file of the job's server; failures are logged, successes too unless
    ''' bLogErrorsOnly.
    ''' </summary>
    Public Function Download(sRemoteFile As String, sLocalFile As String, bLogErrorsOnly As Boolean) As Boolean
        Directory.CreateDirectory(Path.GetDirectoryName(sLocalFile))
        Return JobTransfer("RETR", String.Format(My.Resources.MSG_DOWNLOAD, sRemoteFile), sRemoteFile, sLocalFile, bLogErrorsOnly)
    End Function

    ''' <summary>
    ''' Extracts a 7-Zip archive (its first volume; 7-Zip reads the others beside it) into the folder,
    ''' keeping the archive's folders.
    ''' </summary>
    Public Function DecompressArchive(sArchive As String, sFolder As String) As Boolean
        Return SevenZip(String.Format(My.Resources.MSG_DECOMPRESS, sArchive, sFolder), String.Format("x -y -o""{0}"" ""{1}""", sFolder, sArchive))
    End Function

    ''' <summary>
    ''' The mirror of BackupSQLDatabase: T-SQL RESTORE DATABASE from the backup of the database in the
    ''' dump folder.
    ''' </summary>
    Public Function RestoreSQLDatabase(sFolder As String, database As MSSQLDatabase) As Boolean
        Dim sBackupFile As String = If(database.FileDevice <> String.Empty, database.FileDevice, database.FilePath)
        sBackupFile = Path.Combine(sFolder, If(sBackupFile = String.Empty, database.Database & ".bak", Path.GetFileName(sBackupFile)))
        Dim sStep As String = String.Format(My.Resources.MSG_SQL_RESTORE, database.Database, sBackupFile)
        LogIt(String.Format(My.Resources.MSG_STARTED, sStep), EventLogEntryType.Information)
        Try
            ExecuteOnMaster(database, "RESTORE DATABASE [{0}] FROM DISK = @file WITH REPLACE", sBackupFile)
            SqlClient.SqlConnection.ClearAllPools()
            LogIt(String.Format(My.Resources.MSG_SUCCEEDED, sStep), EventLogEntryType.Information)
            Return True
        Catch ex As Exception
            LogIt("    " & ex.Message, EventLogEntryType.Information)
            LogIt(String.Format(My.Resources.MSG_FAILED, sStep), EventLogEntryType.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deletes a file of the job's server; True when it is gone, also when it was not there.
    ''' </summary>
    Public Function DeleteRemoteFile(sRemoteFile As String) As Boolean
        Try
            Transfer(_settings.FtpServer, _settings.FtpProtocol, _settings.FtpUser, _settings.FtpClearPassword, CStr(_settings.FtpPort), _settings.FtpEnableSSL, _settings.FtpRemotePath, "DELE", sRemoteFile, Nothing)
            Return True
        Catch ex As WebException When TypeOf ex.Response Is FtpWebResponse AndAlso CType(ex.Response, FtpWebResponse).StatusCode = FtpStatusCode.ActionNotTakenFileUnavailable
            Return True
        Catch ex As Renci.SshNet.Common.SftpPathNotFoundException
            Return True
        Catch ex As Exception
            LogIt("    " & ex.Message, EventLogEntryType.Information)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' One request to an FTP (FTPS with SSL) or SFTP server, in the remote folder: LIST answers the
    ''' folder's file names, STOR sends sLocalFile, RETR fetches into sLocalFile, DELE deletes. The
    ''' exchange is written to FtpLogFile; a failure throws.
    ''' </summary>
    Private Function Transfer(sServer As String, nProtocol As Integer, sUser As String, sPassword As String, sPort As String, bEnableSsl As Boolean, sRemotePath As String, sCommand As String, sRemoteFile As String, sLocalFile As String) As List(Of String)
        Dim sFolder As String = If(sRemotePath, String.Empty).Trim("/"c)
        Dim log As New IO.StringWriter
        log.WriteLine("{0:yyyy-MM-dd HH:mm:ss} {1} {2}:{3} /{4} {5} {6}", Now, If(nProtocol = SOXBackupSettings.PROTOCOL_SFTP, "SFTP", If(bEnableSsl, "FTPS", "FTP")), sServer, sPort, sFolder, sCommand, sRemoteFile)
        Try
            If nProtocol = SOXBackupSettings.PROTOCOL_SFTP Then
                Using sftp As New Renci.SshNet.SftpClient(sServer, CInt(sPort), sUser, sPassword)
                    sftp.Connect()
                    log.WriteLine("Connected: {0}", sftp.ConnectionInfo.ServerVersion)
                    Dim sRemote As String = "/" & sFolder & If(sFolder = String.Empty, "", "/") & sRemoteFile
                    Select Case sCommand
                        Case "LIST"
                            Return sftp.ListDirectory("/" & sFolder).Where(Function(f) Not f.IsDirectory).Select(Function(f) f.Name).ToList()
                        Case "STOR"
                            Using stream As FileStream = File.OpenRead(sLocalFile)
                                sftp.UploadFile(stream, sRemote, True)
                            End Using
                        Case "RETR"
                            Using stream As FileStream = File.Create(sLocalFile)
                                sftp.DownloadFile(sRemote, stream)
                            End Using
                        Case "DELE"
                            sftp.DeleteFile(sRemote)
                    End Select
                    log.WriteLine("Done.")
                End Using
                Return New List(Of String)
            End If
            Dim request As FtpWebRequest = CType(WebRequest.Create(String.Format("ftp://{0}:{1}/{2}{3}{4}", sServer, sPort, sFolder, If(sFolder = String.Empty, "", "/"), sRemoteFile)), FtpWebRequest)
            request.Credentials = New NetworkCredential(sUser, sPassword)
            request.EnableSsl = bEnableSsl
            request.UseBinary = True
            request.UsePassive = True
            request.KeepAlive = False
            request.Method = If(sCommand = "LIST", WebRequestMethods.Ftp.ListDirectory, If(sCommand = "STOR", WebRequestMethods.Ftp.UploadFile, If(sCommand = "RETR", WebRequestMethods.Ftp.DownloadFile, WebRequestMethods.Ftp.DeleteFile)))
            If sCommand = "STOR" Then
                Using source As FileStream = File.OpenRead(sLocalFile), target As Stream = request.GetRequestStream()
                    source.CopyTo(target)
                End Using
            End If
            Dim names As New List(Of String)
            Using response As FtpWebResponse = CType(request.GetResponse(), FtpWebResponse)
                log.WriteLine(response.BannerMessage)
                log.WriteLine(response.WelcomeMessage)
                Using stream As Stream = response.GetResponseStream()
                    If sCommand = "RETR" Then
                        Using target As FileStream = File.Create(sLocalFile)
                            stream.CopyTo(target)
                        End Using
                    ElseIf sCommand = "LIST" Then
                        Using reader As New StreamReader(stream)
                            names.AddRange(reader.ReadToEnd().Split({ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(n) n.Substring(n.LastIndexOf("/"c) + 1)))
                        End Using
                    End If
                End Using
                log.WriteLine("{0} {1}", CInt(response.StatusCode), response.StatusDescription)
            End Using
            Return names
        Catch ex As Exception
            log.WriteLine("Failed: {0}", ex.Message)
            Throw
        Finally
            File.AppendAllText(FtpLogFile, log.ToString())
        End Try
    End Function

    ''' <summary>
    ''' Sends a message through the SMTP server (SSL when asked, signed in when an account is
    ''' given); the exchange is written to EmailLogFile and a failure throws.
    ''' </summary>
    Public Sub SendMail(sTo As String, sFrom As String, sServer As String, nPort As Integer, sSubject As String, sBody As String, bEnableSsl As Boolean, sAccount As String, sPassword As String, attachments As IEnumerable(Of String))
        Dim log As New IO.StringWriter
        log.WriteLine("{0:yyyy-MM-dd HH:mm:ss} SMTP {1}:{2} SSL={3} from {4} to {5}: {6}", Now, sServer, nPort, bEnableSsl, sFrom, sTo, sSubject)
        Try
            Using client As New Mail.SmtpClient(sServer, nPort), message As New Mail.MailMessage(sFrom, sTo.Replace(";", ","), sSubject, sBody)
                client.EnableSsl = bEnableSsl
                If sAccount <> String.Empty Then
                    client.Credentials = New NetworkCredential(sAccount, sPassword)
                End If
                For Each sFile As String In attachments
                    message.Attachments.Add(New Mail.Attachment(sFile))
                    log.WriteLine("Attached {0}", sFile)
                Next
                client.Send(message)
                log.WriteLine("Sent.")
            End Using
        Catch ex As Exception
            log.WriteLine("Failed: {0}{1}", ex.Message, If(ex.InnerException IsNot Nothing, " (" & ex.InnerException.Message & ")", ""))
            Throw
        Finally
            File.AppendAllText(EmailLogFile, log.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Connects to the FTP (FTPS with SSL) or SFTP server and lists the remote folder, as the FTP
    ''' tab's test does; the files are logged when bLogFiles, a failure at errorLevel.
    ''' </summary>
    Public Function List(sServer As String, nProtocol As Integer, sUser As String, sPassword As String, sPort As String, bEnableSsl As Boolean, sRemotePath As String, bLogFiles As Boolean, errorLevel As EventLogEntryType) As Boolean
        Try
            If File.Exists(FtpLogFile) Then
                File.Delete(FtpLogFile)
            End If
            For Each sName As String In Transfer(sServer, nProtocol, sUser, sPassword, sPort, bEnableSsl, sRemotePath, "LIST", String.Empty, Nothing)
                If bLogFiles Then
                    LogIt("    " & sName, EventLogEntryType.Information)
                End If
            Next
            Return True
        Catch ex As Exception
            LogIt("    " & ex.Message, errorLevel)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sends the e-mail tab's test message. When sending with SSL fails and without it succeeds,
    ''' the server does not really support SSL: True, with bSslNotSupported set.
    ''' </summary>
    Public Function SendTestMail(sTo As String, sFrom As String, sServer As String, sPort As String, sProduct As String, sBody As String, bEnableSsl As Boolean, sAccount As String, sPassword As String, ByRef bSslNotSupported As Boolean) As Boolean
        Dim sSubject As String = String.Format(My.Resources.TEST_EMAIL_SUBJECT, sProduct)
        bSslNotSupported = False
        If File.Exists(EmailLogFile) Then
            File.Delete(EmailLogFile)
        End If
        Try
            SendMail(sTo, sFrom, sServer, CInt(sPort), sSubject, sBody, bEnableSsl, sAccount, sPassword, New String() {})
            Return True
        Catch ex As Exception
            LogIt("    " & ex.Message, EventLogEntryType.Information)
        End Try
        If bEnableSsl Then
            Try
                SendMail(sTo, sFrom, sServer, CInt(sPort), sSubject, sBody, False, sAccount, sPassword, New String() {})
                bSslNotSupported = True
                Return True
            Catch ex As Exception
                LogIt("    " & ex.Message, EventLogEntryType.Information)
            End Try
        End If
        Return False
    End Function

    ''' <summary>
    ''' The fast data integrity check: the checks run straight on the company's database with its
    ''' fast check credentials. What they find goes to IntegrityCheckFilePath; False when they could
    ''' not run.
    ''' </summary>
    Public Function FastDataIntegrity(bClean As Boolean, credentials As Credentials, callback As Func(Of LansaTra.DBTestLib.TestEvent, Boolean), testResults As LansaTra.DBTestLib.TestResults) As Boolean
        Return DataIntegrity(BuildConnectionString(credentials.ServerName, credentials.UserID, credentials.ClearPassword, credentials.Database), credentials.OrgID, bClean, callback, testResults)
    End Function

    Public Function DataIntegrity(sConnectionString As String, sOrgId As String, bClean As Boolean, callback As Func(Of LansaTra.DBTestLib.TestEvent, Boolean), testResults As LansaTra.DBTestLib.TestResults) As Boolean
        Try
            Using conn As New SqlClient.SqlConnection(sConnectionString)
                conn.Open()
                Return LansaTra.DBTestLib.TestRunner.Run(conn, bClean, IntegrityCheckFilePath(sOrgId), callback, testResults)
            End Using
        Catch ex As Exception
            LogIt("    " & ex.Message, EventLogEntryType.Information)
            Return False
        Finally
            SqlClient.SqlConnection.ClearAllPools()
        End Try
    End Function

#End Region

End Class
