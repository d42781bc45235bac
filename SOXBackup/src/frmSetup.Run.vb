' Runs one backup or restore job from the form. Both jobs clear their folders and log a start
' banner through LogRunStarted. They then sign on with retries, dump or load each configured org,
' copy the shared data folder, back up or restore the listed SQL Server databases, and send or
' fetch the compressed archive over FTP with back-off retries. A dbLoaded dictionary, keyed by org
' ID, records which dumps or loads succeeded. FinishRun hands it to CheckDataIntegrity, which
' skips orgs marked False. Cancellation is polled between steps, and any early Return skips
' FinishRun, while each Finally still closes _meter and signs off the session.
Imports System.Data.SqlClient
Imports System.Threading
Imports AccpacCOMAPI
Imports System.IO
Imports LansaTra.AccpacAPI
Imports LansaTra.DBTestLib
Imports System.Runtime.InteropServices


Partial Public Class frmSetup
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Returns False when the licence is inactive or already expired, meaning zero days of grace.
    ''' Otherwise it returns True, and only adds a notice when expiry falls within
    ''' LicenseGracePeriod.
    ''' </summary>
    Private Function LicenseValid()
        Dim sMessage As String
        Dim nDaysToExpire As Integer


        If Not _licenseInformation.Active Then
            sMessage = String.Format(My.Resources.ERROR_LICENSE_INVALID, _mySettings.ProductName)
            _myTools.LogIt(sMessage, EventLogEntryType.Error)
            ' Outside setup mode, the failure is also written to the Windows Application event log
            ' under the application's product name.
            If Not _mySettings.Setup Then
                _myTools.WriteToEventLog(sMessage, Application.ProductName, EventLogEntryType.Error, "Application")
            End If
            Return False
        ElseIf _licenseInformation.Expired(0) Then
            sMessage = String.Format(My.Resources.ERROR_LICENSE_EXPIRED, _mySettings.ProductName)
            _myTools.LogIt(sMessage, EventLogEntryType.Error)
            If Not _mySettings.Setup Then
                _myTools.WriteToEventLog(sMessage, Application.ProductName, EventLogEntryType.Error, "Application")
            End If
            Return False
        End If

        ' A licence that passed the checks above still returns True here; nDaysToExpire only picks
        ' the wording: 0 gives the expires-today message, 1 gives the one-day message, and any
        ' other value gives the count message.
        If _licenseInformation.Expired(LicenseGracePeriod, nDaysToExpire) Then
            Select Case nDaysToExpire
                Case 0
                    _myTools.LogIt(String.Format(My.Resources.ERROR_LICENSE_EXPIRES_TODAY, _mySettings.ProductName), EventLogEntryType.Information)
                Case 1
                    _myTools.LogIt(String.Format(My.Resources.ERROR_LICENSE_EXPIRES_IN_ONE_DAY, _mySettings.ProductName, nDaysToExpire), EventLogEntryType.Information)
                Case Else
                    _myTools.LogIt(String.Format(My.Resources.ERROR_LICENSE_ABOUT_TO_EXPIRE, _mySettings.ProductName, nDaysToExpire), EventLogEntryType.Information)
            End Select
        End If


        Return True
    End Function

    ''' <summary>
    ''' Returns True without doing anything when the licence is not licensed to LansaTra, no shared
    ''' folder is set, or Accpac is already loaded. Otherwise it unmaps and then remaps the drive.
    ''' False stops the backup.
    ''' </summary>
    Private Function MapToAccpacSharedFolder() As Boolean
        If Not _licenseInformation.LicensedToLansaTra Then
            Return True
        End If

        If _mySettings.SharedFolder = String.Empty Then
            Return True
        End If

        If AccpacIsLoaded Then
            Return True
        End If

        ' Disconnect network drive if it exists
        If Not _myTools.UnMapDrive(_mySettings.SharedDrive) Then
            ' An unmap failure ends here, before the map attempt is logged, so the caller sees
            ' False without a map failure line.
            Return False
        End If

        ' Now try to map the drive
        ' Need to map a network share to a drive.
        _myTools.LogIt(String.Format(My.Resources.MSG_STARTED, String.Format(My.Resources.MSG_MAP_DRIVE, _mySettings.SharedDrive, _mySettings.SharedFolder)), EventLogEntryType.Information)
        ' The result is logged as success or failure and returned unchanged; SOXBackup ends the
        ' run on False.
        Dim status As Boolean = MapDrive(_mySettings.SharedDrive, _mySettings.SharedFolder)
        If status Then
            _myTools.LogIt(String.Format(My.Resources.MSG_SUCCEEDED, String.Format(My.Resources.MSG_MAP_DRIVE, _mySettings.SharedDrive, _mySettings.SharedFolder)), EventLogEntryType.Information)
        Else
            _myTools.LogIt(String.Format(My.Resources.MSG_FAILED, String.Format(My.Resources.MSG_MAP_DRIVE, _mySettings.SharedDrive, _mySettings.SharedFolder)), EventLogEntryType.Error)
        End If
        Return status
    End Function

    ''' <summary>
    ''' Backup run: clears the working, archive and dump folders, dumps every org into the dump
    ''' folder, and copies shared data and SQL backups there. When FtpFiles is set, it compresses
    ''' the dump into the working folder and uploads every file found there. A failed sign-on is
    ''' only logged and the run still reaches FinishRun.
    ''' </summary>
    Private Sub SOXBackup()
        Dim s As String
        Dim OrgIDs() As String
        Dim SharedFolders() As String
        Dim compressedFileName As String
        Dim uploadFileName As String
        Dim filesUploaded As New List(Of String)
        Dim filesNotUploaded As New List(Of String)
        Dim session As SignOn53 = Nothing
        ' Holds True for each org whose dump succeeded; CheckDataIntegrity later skips an org
        ' whose entry is False.
        Dim dbLoaded As New Dictionary(Of String, Boolean)

        Dim elapsedTime As New Stopwatch
        elapsedTime.Start()

        Try

            ' Delete everything there, to clean out any old stuff sitting in the folder
            If Not _myTools.ClearFolder(_mySettings.WorkingFolder, False) Then
                Return
            End If

            ' Delete everything there, to clean out any old stuff sitting in the folder
            If _mySettings.WorkingFolder <> _mySettings.ArchiveFolder Then
                If Not _myTools.ClearFolder(_mySettings.ArchiveFolder, False) Then
                    Return
                End If
            End If

            ' Delete everything there, to clean out any old stuff sitting in the folder
            If Not _myTools.ClearFolder(_mySettings.DumpFolder, True) Then
                Return
            End If

            LogRunStarted()
            _myTools.LogIt("    " & $"Backing up to archive folder {_mySettings.ArchiveFolder}", EventLogEntryType.Information)

            ' Map the required shared folder if necessary
            If Not MapToAccpacSharedFolder() Then
                Return
            End If

            ' Dump Accpac databases
            OrgIDs = _mySettings.OrgIDs
            SharedFolders = _mySettings.SharedFolders

            ' The archive is written inside the working folder, so the later file listing of that
            ' folder picks up its volumes for upload.
            compressedFileName = _myTools.AppendPath(_mySettings.WorkingFolder, My.Settings.COMPRESSION_FILENAME)
            'connect to the system database
            ' If sign-on never succeeds, session stays Nothing and the else branch logs the failure.
            session = SignOnWithRetries(_mySettings.AccpacLoginDB)
            If session IsNot Nothing Then

                'Sign on was successful
                Dim AccpacDataPath As String = _myTools.SharedDataPath()
                ' Every org is first set to False, so an org whose dump fails, or that a cancel
                ' never reaches, stays False and is not checked. Dictionary.Add throws on a
                ' duplicate org ID, which lands in the Catch below and ends the run.
                For i As Integer = 0 To OrgIDs.Length - 1
                    dbLoaded.Add(OrgIDs(i), False)
                Next


                For i As Integer = 0 To OrgIDs.Length - 1

                    'dump the company database
                    If session.DumpCompany(_mySettings.DumpFolder, OrgIDs(i), GetFastDbLoadCredentials(OrgIDs(i))) Then
                        dbLoaded(OrgIDs(i)) = True
                    End If
                    ' Checked after each org, so a cancel takes effect between dumps; the Return
                    ' skips FinishRun, and the Finally signs off.
                    If _myTools.CancelButtonPressed() Then
                        Return
                    End If
                Next

                'sign off from the Accpac session
                session.SignMeOff()

                'backup the shared folder
                If _mySettings.BackupSharedFolder Then

                    _myTools.LogIt(My.Resources.MSG_BACKUP_SHARED_FOLDER_STARTED, EventLogEntryType.Information)
                    s = _myTools.AppendPath(_mySettings.DumpFolder, My.Settings.SHARED_FOLDER)
                    ' The shared copy is rebuilt from scratch under DumpFolder\SHARED_FOLDER, the
                    ' same layout SOXRestore reads back.
                    DeleteDirectory(s)
                    If _myTools.CancelButtonPressed() Then
                        Return
                    End If
                    ' The data path's own files go to the top of the shared copy; each name in
                    ' SharedFolders is then copied into the same-named subfolder below it.
                    _myTools.CopyFiles(AccpacDataPath, s, False, True)

                    For i As Integer = 0 To SharedFolders.Length - 1
                        If _myTools.CancelButtonPressed() Then
                            Return
                        End If
                        s = _myTools.AppendPath(_mySettings.DumpFolder, My.Settings.SHARED_FOLDER, SharedFolders(i))
                        _myTools.CopyFiles(_myTools.AppendPath(AccpacDataPath, SharedFolders(i)), s, True, True)
                    Next

                    _myTools.LogIt(My.Resources.MSG_BACKUP_SHARED_FOLDER_COMPLETED, EventLogEntryType.Information)

                End If

                'backup MSSQL Databases
                For Each MSSDB As MSSQLDatabase In _mySettings.MSSQLDatabaseSettings
                    ' The result is not checked, so a failed SQL backup does not stop the run.
                    _myTools.BackupSQLDatabase(_mySettings.DumpFolder, MSSDB)
                Next



                ' Without FtpFiles, nothing is compressed or uploaded, and the run goes straight
                ' to FinishRun with the dump folder as its output.
                If _mySettings.FtpFiles Then

                    ' SOXRestore looks for the archive's first volume under COMPRESSION_FILENAME
                    ' plus ".001", so the name set here must match what the restore expects.
                    If Not _myTools.CompressFolder(_mySettings.DumpFolder, compressedFileName, GetCompressionFileSize()) Then
                        Return
                    End If


                    ' Send files
                    Dim di As New DirectoryInfo(_mySettings.WorkingFolder)
                    ' The listing is taken before the list file is written, so the list does not
                    ' name itself.
                    Dim aryFiles As FileInfo() = di.GetFiles("*.*")

                    ' Send all files listed in the upload file, a text file containing a list of files to send
                    ' Create the file
                    filesNotUploaded.Clear()
                    s = _myTools.AppendPath(_mySettings.WorkingFolder, My.Settings.UPLOAD_FILENAME)
                    ' Make sure we delete the last one first
                    If File.Exists(s) Then
                        File.Delete(s)
                    End If
                    ' Append on a just-deleted file creates it new; one file name per line, which
                    ' SOXRestore reads back, skipping blank lines.
                    Dim fs As FileStream = New FileStream(s, FileMode.Append, FileAccess.Write)
                    Dim sw As StreamWriter = New StreamWriter(fs)
                    For Each fi In aryFiles
                        'write the file name to the file
                        sw.WriteLine(fi.Name)
                        filesUploaded.Add(fi.Name)
                    Next fi
                    sw.Close()
                    fs.Close()

                    ' With nothing in the working folder, the run ends here, so no integrity check
                    ' or pruning runs.
                    If filesUploaded.Count <= 0 Then
                        ' Nothing to upload
                        _myTools.LogIt(My.Resources.ERROR_RESTORE_NOTHING_UPLOAD, EventLogEntryType.Error)
                        Return
                    End If

                    ' The list file is added last, so it is uploaded after every file it names;
                    ' SOXRestore downloads it first.
                    filesUploaded.Add(My.Settings.UPLOAD_FILENAME)

                    ' A False result sets ErrorEvents and ends the run before any file is sent.
                    If Not RetryDeleteFile(My.Settings.UPLOAD_FILENAME) Then
                        _myTools.ErrorEvents = True
                        Return
                    End If

                    ' Once one file gives up, every later file is recorded as not uploaded without
                    ' being tried. Example: with A, B and the list, if A's back-off gives up, A, B
                    ' and the list all appear in the failure log.
                    Dim bCancelUpload As Boolean = False
                    For Each uploadFileName In filesUploaded
                        If Not bCancelUpload Then
                            If Not _myTools.Upload(Me._myTools.AppendPath(_mySettings.WorkingFolder, uploadFileName), uploadFileName, False) Then
                                ' If a failed upload's local file no longer exists, the run ends
                                ' at once, with no retry and no entry in filesNotUploaded.
                                If File.Exists(_myTools.AppendPath(_mySettings.WorkingFolder, uploadFileName)) Then
                                    ' uploadDelay counts failed retries for this file, starting at
                                    ' 1. A False from BinaryExponentialBackoff means give up on
                                    ' this file and stop the rest.
                                    Dim uploadDelay As Integer = 1
                                    While Not bCancelUpload
                                        If _myTools.BinaryExponentialBackoff(uploadDelay) Then
                                            If _myTools.Upload(Me._myTools.AppendPath(_mySettings.WorkingFolder, uploadFileName), uploadFileName, False) Then
                                                Exit While
                                            End If
                                            uploadDelay += 1
                                            If _myTools.CancelButtonPressed Then
                                                Return
                                            End If
                                        Else
                                            filesNotUploaded.Add(uploadFileName)
                                            bCancelUpload = True
                                        End If
                                    End While

                                Else
                                    Return
                                End If
                            End If
                            If _myTools.CancelButtonPressed Then
                                Return
                            End If
                        Else
                            filesNotUploaded.Add(uploadFileName)
                        End If
                    Next uploadFileName

                    ' Any upload failure ends the run before FinishRun, so integrity checks and
                    ' archive pruning are skipped.
                    If filesNotUploaded.Count > 0 Then
                        _myTools.LogIt(My.Resources.ERROR_FTP_UPLOAD_FILES_FAILED, EventLogEntryType.Error)
                        For Each uploadFileName In filesNotUploaded
                            _myTools.LogIt("    " & uploadFileName, EventLogEntryType.Error)
                        Next
                        _myTools.LogIt(My.Resources.MSG_PROCESS_TERMINATED, EventLogEntryType.Information)
                        Return
                    End If

                End If
            Else
                ' dbLoaded stays empty here, so CheckDataIntegrity treats every org as loaded and
                ' still checks each one.
                _myTools.LogIt(String.Format(My.Resources.ERROR_ACCPAC_SIGNON_FAILED, _mySettings.AccpacLoginDB), EventLogEntryType.Error)
            End If

            FinishRun(dbLoaded, elapsedTime)

        Catch ex As Exception
            ' An exception anywhere skips FinishRun; only the message and the elapsed time are
            ' logged.
            elapsedTime.Stop()
            _myTools.LogIt(ex.Message & " " & String.Format(My.Resources.MSG_TOTAL_TIME, _myTools.ElapsedTime(elapsedTime)), EventLogEntryType.Error)

        Finally
            ' Runs on every exit, including cancels and early Returns, so the progress meter is
            ' always closed and cleared.
            If _meter IsNot Nothing Then
                _meter.Close()
                _meter = Nothing
            End If
            ' Covers exits between sign-on and the explicit sign-off, such as a cancel inside the
            ' dump loop.
            If session IsNot Nothing Then
                session.SignMeOff()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Signs on to the database, retrying with a growing delay until BinaryExponentialBackoff
    ''' returns False; Nothing when sign-on never succeeds.
    ''' </summary>
    Private Function SignOnWithRetries(sDatabase As String) As SignOn53
        Dim session As SignOn53 = Nothing
        Dim delay As Integer = 1
        While session Is Nothing
            ' The password is read in clear form from the settings on every attempt.
            session = SignOnToAccpac(_mySettings.AccpacUser, _mySettings.AccpacClearPassword, sDatabase, _mySettings.AccpacVersion)
            If session Is Nothing Then
                If Not _myTools.BinaryExponentialBackoff(delay) Then
                    Exit While
                End If
                ' delay counts failed attempts, so the first failure passes 1 to
                ' BinaryExponentialBackoff, the second passes 2, and so on.
                delay += 1
            End If
        End While
        Return session
    End Function

    ''' <summary>
    ''' The lines that open a run's log: the job, the product, the licence and the banner.
    ''' </summary>
    Private Sub LogRunStarted()
        ' The job line and a blank spacer line are written only when a job name is set.
        If (_mySettings.JobName.Length > 0) Then
            _myTools.LogIt(lblTaskName.Text & ": " & _mySettings.JobName, EventLogEntryType.Information)
            _myTools.LogIt(String.Empty, EventLogEntryType.Information)
        End If

        _myTools.LogIt($"{_mySettings.ProductName} {Tools.BuildNumber}", EventLogEntryType.Information)
        LogLicense()
        _myTools.LogIt(String.Format(My.Resources.LOG_BANNER, _mySettings.Mode, My.Resources.STARTED, Environment.MachineName), EventLogEntryType.Information)
    End Sub

    ''' <summary>
    ''' The closing steps of a run: the integrity checks, the pruning, the archive's contents and
    ''' the closing banner.
    ''' </summary>
    Private Sub FinishRun(dbLoaded As Dictionary(Of String, Boolean), elapsedTime As Stopwatch)
        ' The integrity checks run first, so the log copies they place in the working folder exist
        ' before the removal and archive-listing steps run.
        CheckDataIntegrity(dbLoaded)
        RemoveArchiveDirectories()
        RemoveIntegrityCheckFiles()
        LogArchiveContents()

        elapsedTime.Stop()
        _myTools.LogIt(String.Format(My.Resources.LOG_BANNER, _mySettings.Mode, My.Resources.COMPLETED, Environment.MachineName) & " " & String.Format(My.Resources.MSG_TOTAL_TIME, _myTools.ElapsedTime(elapsedTime)), EventLogEntryType.Information)
    End Sub

    ''' <summary>
    ''' The mirror of SOXBackup: clear the folders, download and decompress the archive, load the
    ''' companies, copy the shared data back, restore the SQL databases, then check integrity. Any
    ''' early Return skips every later step.
    ''' </summary>
    Private Sub SOXRestore()
        Dim OrgIDs() As String
        Dim session As SignOn53 = Nothing
        Dim dbLoaded As New Dictionary(Of String, Boolean)
        ' The expected first volume of the downloaded archive; its presence decides both whether
        ' the download succeeded and whether decompression runs.
        Dim sVolume As String = _myTools.AppendPath(_mySettings.DownloadFolder, My.Settings.COMPRESSION_FILENAME & ".001")

        Dim elapsedTime As New Stopwatch
        elapsedTime.Start()

        Try
            ' Only the working folder is cleared up front; the download and dump folders are
            ' cleared only on the paths that refill them.
            If Not _myTools.ClearFolder(_mySettings.WorkingFolder, False) Then
                Return
            End If

            LogRunStarted()
            _myTools.LogIt("    " & $"Restoring from archive folder {_mySettings.ArchiveFolder}", EventLogEntryType.Information)

            ' Download the upload list, then every file it names, with the upload's back-off.
            If _mySettings.FtpFiles Then
                If Not _myTools.ClearFolder(_mySettings.DownloadFolder, True) Then
                    Return
                End If
                Dim sList As String = _myTools.AppendPath(_mySettings.DownloadFolder, My.Settings.UPLOAD_FILENAME)
                Dim filesNotDownloaded As New List(Of String)
                ' The list starts with only the upload list. Once that file arrives, its non-blank
                ' lines are appended, so the loop grows. Example: a list with two names and a
                ' blank line gives three entries, and i runs from 0 to 2.
                Dim files As New List(Of String) From {My.Settings.UPLOAD_FILENAME}
                Dim i As Integer = 0
                While i < files.Count
                    Dim delay As Integer = 1
                    ' Same back-off as the upload, but a cancel also gives up on the current file,
                    ' and the check below then ends the run.
                    While Not _myTools.Download(files(i), _myTools.AppendPath(_mySettings.DownloadFolder, files(i)), False)
                        If _myTools.CancelButtonPressed() OrElse Not _myTools.BinaryExponentialBackoff(delay) Then
                            filesNotDownloaded.Add(files(i))
                            Exit While
                        End If
                        delay += 1
                    End While
                    ' The list is read only after its own download (i = 0); if that failed, only
                    ' its name is in files and the failure check below ends the run.
                    If i = 0 AndAlso File.Exists(sList) Then
                        files.AddRange(File.ReadAllLines(sList).Where(Function(f) f.Trim() <> String.Empty))
                    End If
                    If _myTools.CancelButtonPressed() Then
                        Return
                    End If
                    i += 1
                End While
                ' The run also ends when every download succeeded but the first volume is still
                ' missing.
                If filesNotDownloaded.Count > 0 OrElse Not File.Exists(sVolume) Then
                    _myTools.LogIt(My.Resources.ERROR_RESTORE_NOTHING_DOWNLOADED, EventLogEntryType.Error)
                    For Each sFile As String In filesNotDownloaded
                        _myTools.LogIt("    " & sFile, EventLogEntryType.Error)
                    Next
                    _myTools.LogIt(My.Resources.MSG_PROCESS_TERMINATED, EventLogEntryType.Information)
                    Return
                End If
                ' Remote files, the list included, are deleted only after every download succeeded
                ' and the first volume is present.
                If Not _mySettings.FtpLeaveFiles Then
                    For Each sFile As String In files
                        _myTools.DeleteRemoteFile(sFile)
                    Next
                End If
            End If

            ' A downloaded archive replaces the dump folder; without one the dump folder is restored
            ' as it stands.
            If File.Exists(sVolume) Then
                ' This runs whether or not FtpFiles is set, so a volume already sitting in the
                ' download folder is used. The dump folder is cleared first, and a failure of
                ' either step ends the run before sign-on.
                If Not _myTools.ClearFolder(_mySettings.DumpFolder, True) OrElse Not _myTools.DecompressArchive(sVolume, _mySettings.ArchiveFolder) Then
                    Return
                End If
            End If

            OrgIDs = _mySettings.OrgIDs
            session = SignOnWithRetries(_mySettings.AccpacLoginDB)
            If session Is Nothing Then
                _myTools.LogIt(String.Format(My.Resources.ERROR_ACCPAC_SIGNON_FAILED, _mySettings.AccpacLoginDB), EventLogEntryType.Error)
            Else
                ' Seeded False exactly as in the backup, so a failed or cancelled load keeps that
                ' org out of the integrity checks.
                For i As Integer = 0 To OrgIDs.Length - 1
                    dbLoaded.Add(OrgIDs(i), False)
                Next
                For i As Integer = 0 To OrgIDs.Length - 1
                    If session.LoadCompany(_mySettings.DumpFolder, OrgIDs(i), GetFastDbLoadCredentials(OrgIDs(i))) Then
                        dbLoaded(OrgIDs(i)) = True
                    End If
                    If _myTools.CancelButtonPressed() Then
                        Return
                    End If
                Next
                session.SignMeOff()
            End If

            ' Copy the shared data back; Sage's organisations table (ORGS.*) only when asked.
            If _mySettings.BackupSharedFolder Then
                _myTools.LogIt(My.Resources.MSG_RESTORE_SHARED_FOLDER_STARTED, EventLogEntryType.Information)
                Dim sShared As String = _myTools.AppendPath(_mySettings.DumpFolder, My.Settings.SHARED_FOLDER)
                Dim AccpacDataPath As String = _myTools.SharedDataPath()
                ' Directory.GetFiles throws when the shared copy is missing; the Catch then ends
                ' the run before the SQL restores.
                For Each sFile As String In Directory.GetFiles(sShared)
                    ' With RestoreOrgsTable at 0, any file whose base name is ORGS in any letter
                    ' case is skipped, for example orgs.dat; any other value copies every file.
                    If _mySettings.RestoreOrgsTable <> 0 OrElse Not Path.GetFileNameWithoutExtension(sFile).Equals("ORGS", StringComparison.OrdinalIgnoreCase) Then
                        ' Existing files in the data path are overwritten.
                        File.Copy(sFile, _myTools.AppendPath(AccpacDataPath, Path.GetFileName(sFile)), True)
                    End If
                Next
                For Each sFolder As String In _mySettings.SharedFolders
                    ' A configured folder absent from the dump is skipped without error.
                    If Directory.Exists(_myTools.AppendPath(sShared, sFolder)) Then
                        _myTools.CopyFiles(_myTools.AppendPath(sShared, sFolder), _myTools.AppendPath(AccpacDataPath, sFolder), True, True)
                    End If
                Next
                _myTools.LogIt(My.Resources.MSG_RESTORE_SHARED_FOLDER_COMPLETED, EventLogEntryType.Information)
            End If

            For Each MSSDB As MSSQLDatabase In _mySettings.MSSQLDatabaseSettings
                ' The result is not checked, so one failed SQL restore does not stop the others or
                ' FinishRun.
                _myTools.RestoreSQLDatabase(_mySettings.DumpFolder, MSSDB)
            Next

            If _mySettings.FtpFiles AndAlso Not _mySettings.KeepDownloadFiles Then
                ' The download folder is emptied only when it was filled by this run and
                ' KeepDownloadFiles is off; the result is ignored.
                _myTools.ClearFolder(_mySettings.DownloadFolder, True)
            End If

            FinishRun(dbLoaded, elapsedTime)

        Catch ex As Exception
            elapsedTime.Stop()
            ' As in the backup, an exception skips FinishRun and logs only the message and the
            ' elapsed time.
            _myTools.LogIt(ex.Message & " " & String.Format(My.Resources.MSG_TOTAL_TIME, _myTools.ElapsedTime(elapsedTime)), EventLogEntryType.Error)

        Finally
            If _meter IsNot Nothing Then
                _meter.Close()
                _meter = Nothing
            End If
            If session IsNot Nothing Then
                session.SignMeOff()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Counts lines whose trimmed text begins with "E:" as errors and with "W:" as warnings, and
    ''' logs each count only when it is above zero. Example: the lines "  E: key", "W: note" and
    ''' "info" give one error and one warning. A missing or unreadable file raises an exception that
    ''' is swallowed, so nothing is logged.
    ''' </summary>
    Private Sub LogIntegrityErrors(sFile As String)
        Dim sr As StreamReader = Nothing
        Dim nErrors As Integer = 0
        Dim nWarnings As Integer = 0
        Try

            sr = New StreamReader(sFile)

            ' Peek returns -1 at end of stream, which ends the loop.
            While sr.Peek() <> -1
                Dim sLine As String = sr.ReadLine()
                If sLine.Trim() Like "E:*" Then
                    nErrors += 1
                ElseIf (sLine.Trim() Like "W:*") Then
                    nWarnings += 1
                End If
            End While

            If nWarnings > 0 Then
                _myTools.LogIt("    " & String.Format(My.Resources.MSG_LOG_INTEGRITY_WARNINGS, nWarnings), EventLogEntryType.Information)
            End If

            If nErrors > 0 Then
                _myTools.LogIt("    " & String.Format(My.Resources.MSG_LOG_INTEGRITY_ERRORS, nErrors), EventLogEntryType.Information)
            End If


        Catch ex As Exception


        Finally
            If sr IsNot Nothing Then
                sr.Close()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Logs the same two messages as the file-based overload, but takes the counts from
    ''' testResults; the fast-check path uses it.
    ''' </summary>
    Private Sub LogIntegrityErrors(ByRef testResults As LansaTra.DBTestLib.TestResults)
        Dim nErrors As Integer = testResults.totalErrors
        Dim nWarnings As Integer = testResults.totalWarnings
        If nWarnings > 0 Then
            _myTools.LogIt("    " & String.Format(My.Resources.MSG_LOG_INTEGRITY_WARNINGS, nWarnings), EventLogEntryType.Information)
        End If

        If nErrors > 0 Then
            _myTools.LogIt("    " & String.Format(My.Resources.MSG_LOG_INTEGRITY_ERRORS, nErrors), EventLogEntryType.Information)
        End If

    End Sub

    ''' <summary>
    ''' Runs only when IntegrityCheck is set, over CheckOrgIDs rather than the run's OrgIDs. Each
    ''' org goes through one of two paths: a sign-on to that org followed by session.DataIntegrity,
    ''' or FastDataIntegrity with no sign-on. After a successful check, any log file it left is
    ''' copied into the working folder and attached.
    ''' </summary>
    Private Sub CheckDataIntegrity(ByRef dbLoaded As Dictionary(Of String, Boolean))
        If _mySettings.IntegrityCheck Then

            If _myTools.CancelButtonPressed Then
                Return
            End If

            ' An empty IntegrityLogPath skips this test; a set path that neither exists nor can be
            ' created skips every check.
            If _mySettings.IntegrityLogPath <> "" AndAlso Not Directory.Exists(_mySettings.IntegrityLogPath) AndAlso Not _myTools.CreateFolder(_mySettings.IntegrityLogPath, True) Then
                Return
            End If

            Dim OrgIDs() As String = _mySettings.CheckOrgIDs
            For i As Integer = 0 To OrgIDs.Length - 1
                'if the database was loaded, then we run the DIC
                Dim dbWasLoaded As Boolean
                ' An org absent from dbLoaded defaults to checked. Example: after a failed backup
                ' sign-on, dbLoaded is empty, so every org in CheckOrgIDs is checked, while an org
                ' whose dump failed holds False and is skipped.
                If dbLoaded.ContainsKey(OrgIDs(i)) Then
                    dbWasLoaded = dbLoaded(OrgIDs(i))
                Else
                    dbWasLoaded = True
                End If

                If dbWasLoaded Then

                    If _myTools.CancelButtonPressed Then
                        Exit Sub
                    End If

                    Dim session As SignOn53 = Nothing
                    Dim credentials As Credentials = GetFastDbCheckCredentials(OrgIDs(i))
                    ' A per-org file path; its presence after the check decides whether a log copy
                    ' is made and attached.
                    Dim integrityCheckFile = _myTools.IntegrityCheckFilePath(OrgIDs(i))

                    Dim timer As New Stopwatch
                    Dim clean As Boolean = True

                    Dim testResults As New TestResults

                    ' Be sure any old integrity check files are deleted. If a check is successful, no log file is created
                    If System.IO.File.Exists(integrityCheckFile) Then
                        System.IO.File.Delete(integrityCheckFile)
                    End If

                    ' In restore mode without the shared folder copy, clean is False for whichever
                    ' check runs; the mode comparison ignores case.
                    If _mySettings.Mode.ToUpper() = My.Settings.MODE_RESTORE.ToUpper AndAlso Not _mySettings.BackupSharedFolder Then
                        clean = False
                    End If

                    If LoginToAccpacToCheckIntegrity Then

                        ' Same retries as the main sign-on, but this one signs on to the org being
                        ' checked rather than to AccpacLoginDB.
                        session = SignOnWithRetries(OrgIDs(i))


                        If session IsNot Nothing Then

                            ' If the signed-on company is not among the session's company org IDs,
                            ' the check is skipped with a warning and the session is still signed
                            ' off.
                            If session.CompanyOrgIDs.ContainsKey(session.Session.CompanyID) Then
                                timer.Start()
                                _myTools.LogIt(String.Format(My.Resources.MSG_DIC_STARTED, OrgIDs(i)), EventLogEntryType.Information)
                                If session.DataIntegrity(clean, credentials, AddressOf FastCheckCallback, testResults) Then
                                    ' On this path, the error and warning counts come from the
                                    ' check's log file rather than from testResults.
                                    LogIntegrityErrors(integrityCheckFile)
                                    ' Copy the log file with the dirty records to the archive if the log file exists
                                    Dim sIntegrityLogCopy, sIntegrityLogName As String
                                    ' The copy is named as the org ID, then "_DIC_", then
                                    ' TodaysDate as year_month_day with zero-padded month and day,
                                    ' then ".log".
                                    sIntegrityLogName = OrgIDs(i) & "_DIC_" & Format(_mySettings.TodaysDate, "yyyy_MM_dd") & ".log"
                                    ' Stopped after the counting, so the reported time includes
                                    ' reading the log file.
                                    timer.Stop()
                                    _myTools.LogIt(String.Format(My.Resources.MSG_DIC_COMPLETED, OrgIDs(i), _myTools.ElapsedTime(timer)), EventLogEntryType.Information)
                                    sIntegrityLogCopy = _myTools.AppendPath(_mySettings.WorkingFolder, sIntegrityLogName)
                                    ' A check that wrote no log file leaves nothing to copy or
                                    ' attach.
                                    If System.IO.File.Exists(integrityCheckFile) Then
                                        If System.IO.File.Exists(sIntegrityLogCopy) Then
                                            File.Delete(sIntegrityLogCopy)
                                        End If
                                        System.IO.File.Copy(integrityCheckFile, sIntegrityLogCopy, True)
                                        ' A working-folder copy is always made; with
                                        ' IntegrityLogPath set, the copy there is the one
                                        ' attached, otherwise the original check file is attached.
                                        If Not String.IsNullOrEmpty(_mySettings.IntegrityLogPath) Then
                                            sIntegrityLogCopy = _myTools.AppendPath(_mySettings.IntegrityLogPath, sIntegrityLogName)
                                            If System.IO.File.Exists(sIntegrityLogCopy) Then
                                                File.Delete(sIntegrityLogCopy)
                                            End If
                                            System.IO.File.Copy(integrityCheckFile, sIntegrityLogCopy, True)
                                            _attachments.Add(sIntegrityLogCopy)
                                        Else
                                            _attachments.Add(integrityCheckFile)
                                        End If
                                    End If
                                Else
                                    timer.Stop()
                                    _myTools.LogIt(String.Format(My.Resources.ERROR_DIC_FAILED, OrgIDs(i), _myTools.ElapsedTime(timer)), EventLogEntryType.Error)
                                End If
                                session.SignMeOff()
                            Else
                                _myTools.LogIt(String.Format(My.Resources.MSG_SYSTEMDB_ICHECK_SKIPPED, OrgIDs(i)), EventLogEntryType.Warning)
                                session.SignMeOff()
                            End If
                        Else
                            _myTools.LogIt(String.Format(My.Resources.ERROR_ACCPAC_SIGNON_FAILED, OrgIDs(i)), EventLogEntryType.Error)
                        End If

                    Else
                        ' The fast path signs on to nothing and relies on the credentials from
                        ' GetFastDbCheckCredentials.
                        timer.Start()
                        _myTools.LogIt(String.Format(My.Resources.MSG_DIC_STARTED, OrgIDs(i)), EventLogEntryType.Information)
                        If _myTools.FastDataIntegrity(clean, credentials, AddressOf FastCheckCallback, testResults) Then
                            ' Counts come from testResults here, so the check file is not read on
                            ' this path.
                            LogIntegrityErrors(testResults)
                            ' Copy the log file with the dirty records to the archive if the log file exists
                            Dim sIntegrityLogCopy, sIntegrityLogName As String
                            sIntegrityLogName = OrgIDs(i) & "_DIC_" & Format(_mySettings.TodaysDate, "yyyy_MM_dd") & ".log"
                            timer.Stop()
                            _myTools.LogIt(String.Format(My.Resources.MSG_DIC_COMPLETED, OrgIDs(i), _myTools.ElapsedTime(timer)), EventLogEntryType.Information)
                            sIntegrityLogCopy = _myTools.AppendPath(_mySettings.WorkingFolder, sIntegrityLogName)
                            ' Same copy-and-attach rules as the sign-on path above.
                            If System.IO.File.Exists(integrityCheckFile) Then
                                If System.IO.File.Exists(sIntegrityLogCopy) Then
                                    File.Delete(sIntegrityLogCopy)
                                End If
                                System.IO.File.Copy(integrityCheckFile, sIntegrityLogCopy, True)
                                If Not String.IsNullOrEmpty(_mySettings.IntegrityLogPath) Then
                                    sIntegrityLogCopy = _myTools.AppendPath(_mySettings.IntegrityLogPath, sIntegrityLogName)
                                    If System.IO.File.Exists(sIntegrityLogCopy) Then
                                        File.Delete(sIntegrityLogCopy)
                                    End If
                                    System.IO.File.Copy(integrityCheckFile, sIntegrityLogCopy, True)
                                    _attachments.Add(sIntegrityLogCopy)
                                Else
                                    _attachments.Add(integrityCheckFile)
                                End If
                            End If
                        Else
                            ' A failed check is logged with its elapsed time, and the loop
                            ' continues with the next org.
                            timer.Stop()
                            _myTools.LogIt(String.Format(My.Resources.ERROR_DIC_FAILED, OrgIDs(i), _myTools.ElapsedTime(timer)), EventLogEntryType.Error)
                        End If
                    End If
                End If
            Next
        End If
    End Sub

End Class
