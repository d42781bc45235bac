Imports System.IO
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
        Dim sLine As String = Format(Now, "yyyy-MM-dd HH:mm:ss") & " " & sMessage
        If entryType = EventLogEntryType.Error Then
            sLine = Format(Now, "yyyy-MM-dd HH:mm:ss") & " ERROR: " & sMessage
        End If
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

    Public ReadOnly Property SevenZipPath As String
        Get
            Return Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
        End Get
    End Property

    ''' <summary>
    ''' 7-Zip's 7z.exe is installed beside the program.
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

    Public Function UnMapDrive(sDrive As String) As Boolean
        Throw New NotImplementedException("issue 7")
    End Function

    Public Function BackupSQLDatabase(sFolder As String, database As MSSQLDatabase) As Boolean
        Throw New NotImplementedException("issue 7")
    End Function

    Public Function CompressFolder(sFolder As String, sArchive As String, sVolumeSize As String) As Boolean
        Throw New NotImplementedException("issue 7")
    End Function

    Public Function Upload(sLocalFile As String, sRemoteFile As String, bLogErrorsOnly As Boolean) As Boolean
        Throw New NotImplementedException("issue 7")
    End Function

    Public Function List(sServer As String, nProtocol As Integer, sUser As String, sPassword As String, sPort As String, bEnableSsl As Boolean, sRemotePath As String, bLog As Boolean, errorLevel As EventLogEntryType) As Boolean
        Throw New NotImplementedException("issue 10")
    End Function

    Public Function SendTestMail(sTo As String, sFrom As String, sServer As String, sPort As String, sProduct As String, sBody As String, bEnableSsl As Boolean, sAccount As String, sPassword As String, ByRef bSslNotSupported As Boolean) As Boolean
        Throw New NotImplementedException("issue 10")
    End Function

    Public Function FastDataIntegrity(bClean As Boolean, credentials As Credentials, callback As Func(Of LansaTra.DBTestLib.TestEvent, Boolean), testResults As LansaTra.DBTestLib.TestResults) As Boolean
        Throw New NotImplementedException("issue 9")
    End Function

#End Region

End Class
