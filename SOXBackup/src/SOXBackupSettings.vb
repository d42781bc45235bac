' Holds one backup job's configuration and is round-tripped through XmlSerializer. Public
' read/write properties are persisted, while members marked XmlIgnore are computed from them or
' exist only at run time. Most setters compare the incoming value with the stored one and feed the
' result into the sticky Changed flag, which only ClearChanged resets. Each of the three passwords
' is kept as a TripleDES-encrypted byte array, with a serialized byte property and an ignored
' clear-text property that encrypts on write and decrypts on read. Folder properties derive
' archive, dump and download paths from TargetFolder, WorkingFolder and the date captured when the
' instance was built, and the shared Interactive test decides whether a run may fall back to
' yesterday's folder.
Imports System.Environment
Imports System.IO
Imports System.Linq
Imports System.Net
Imports System.Reflection
Imports System.Xml.Serialization

''' <summary>
''' Settings for one backup job. Every new instance starts with defaults from My.Settings, including
''' one that XmlSerializer builds before it assigns the stored values.
''' </summary>
<Obfuscation(exclude:=True, ApplyToMembers:=True)>
Public Class SOXBackupSettings
    ''' <summary>
    ''' Values accepted by FtpProtocol; the constructor selects PROTOCOL_FTP.
    ''' </summary>
    Public Const PROTOCOL_FTP As Integer = 0
    Public Const PROTOCOL_SFTP As Integer = 1
    Private _mstrProductCode As String
    Private _mbSetup As Boolean
    ''' <summary>
    ''' The constructor overwrites this with DEFAULT_MODE, so this initial value matters only for
    ''' the Changed comparison made there.
    ''' </summary>
    Private _mstrMode As String = My.Settings.MODE_BACKUP
    Private _mstrAccpacVersion As String = String.Empty
    Private _mstrJobName As String = String.Empty
    Private _mstrAccpacUser As String = String.Empty
    ''' <summary>
    ''' Encrypted form of the Accpac password; Nothing means none has been set, and it then reads
    ''' back as an empty string.
    ''' </summary>
    Private _mbAccpacPassword As Byte()
    Private _mstrAccpacLoginDB As String = String.Empty
    Private _mstrAccpacDatabases As String = String.Empty
    Private _mstrWorkingFolder As String = String.Empty
    Private _mstrSharedDrive As String = String.Empty
    Private _mstrSharedFolder As String = String.Empty
    Private _mbBackupSharedFolder As Boolean
    Private _mstrSharedFolderSelect As String = String.Empty
    Private _mstrTargetFolder As String = String.Empty
    Private _miArchives As Integer
    Private _mbRestoreOrgsTable As Boolean
    Private _mbIntegrityCheck As Boolean
    Private _mstrIntegrityCompany As String = String.Empty
    Private _mstrIntegrityLogPath As String = String.Empty
    Private _miIntegrityDaysToKeepLogs As Integer = 0
    Private _mbFtpFiles As Boolean = False
    Private _mstrFtpServer As String = String.Empty
    Private _mstrFtpUser As String = String.Empty
    Private _mbFtpPassword As Byte()
    Private _mstrFtpRemotePath As String = String.Empty
    Private _miFtpMaxDelay As Integer
    Private _miFtpDelay As Integer
    Private _miFtpFileSize As Integer
    Private _mstrFtpFileSizeUnit As String = String.Empty
    Private _miFtpPort As Integer
    Private _mbFtpLeaveFiles As Boolean
    Private _mbKeepDownloadFiles As Boolean
    Private _mbFtpEnableSsl As Boolean
    Private _miFtpProtocol As Integer
    Private _mbMailSendLog As Boolean = False
    Private _mstrMailFrom As String = String.Empty
    Private _mstrMailTo As String = String.Empty
    Private _mstrMailServer As String = String.Empty
    Private _miMailPort As Integer
    Private _mbSmtpEnableSsl As Boolean
    Private _mstrSmtpAccountName As String = String.Empty
    Private _mbSmtpPassword As Byte()
    Private _mstrMailSubject As String = String.Empty
    Private _mbMailZipAttachments As Boolean = False
    ''' <summary>
    ''' The three lists are replaced wholesale by their setters, which compare the old list against
    ''' the new one with a custom equality comparer.
    ''' </summary>
    Private _mFastDBLoadSettings As List(Of Credentials) = New List(Of Credentials)()
    Private _mFastDBCheckSettings As List(Of Credentials) = New List(Of Credentials)()
    Private _mMssqlDatabaseSettings As List(Of MSSQLDatabase) = New List(Of MSSQLDatabase)()
    Private _mstrLogLevel As String = String.Empty
    ''' <summary>
    ''' Used by the Accpac, FTP and SMTP password properties for both encrypting and decrypting.
    ''' </summary>
    Private ReadOnly _myTripleDES As TripleDES = New TripleDES()
    ''' <summary>
    ''' Captured once at construction, so every dated folder name derived from this instance uses
    ''' the same day, even if a run passes midnight.
    ''' </summary>
    Private ReadOnly _myDate As Date = Now
    Private ReadOnly _myTools As Tools = New Tools()
    ''' <summary>
    ''' Run-time only: it is not serialized and has no effect on Changed.
    ''' </summary>
    Private _mbCanceled As Boolean

    Private _mbChanged As Boolean

    Public Sub New()

        ' Setup and Canceled are not serialized, so they keep these values after XmlSerializer
        ' loads a file into a new instance.
        Setup = True
        _mbCanceled = False
        ' The flag is cleared before the defaults are applied. Any default that differs from its
        ' field's initializer therefore leaves Changed set, for example a non-empty default
        ' password compared with the empty one.
        ClearChanged()

        Mode = My.Settings.DEFAULT_MODE
        AccpacVersion = My.Settings.DEFAULT_ACCPAC_VERSION
        JobName = My.Settings.DEFAULT_TASK_NAME
        AccpacUser = My.Settings.DEFAULT_ACCPAC_USER
        AccpacClearPassword = My.Settings.DEFAULT_ACCPAC_PASSWORD
        AccpacLoginDB = My.Settings.DEFAULT_ACCPAC_LOGIN_DB
        AccpacDatabases = My.Settings.DEFAULT_ACCPAC_DB
        WorkingFolder = My.Settings.DEFAULT_WORKING_FOLDER
        SharedDrive = My.Settings.DEFAULT_SHARED_DRIVE
        SharedFolder = My.Settings.DEFAULT_SHARED_FOLDER
        BackupSharedFolder = My.Settings.DEFAULT_SHAREDFOLDER_MODE
        SharedFolderSelect = My.Settings.DEFAULT_SHAREDFOLDER_SELECT
        TargetFolder = My.Settings.DEFAULT_TARGET_FOLDER
        ' Assigned to the field directly, as are the RestoreOrgsTable, days-to-keep, leave-files
        ' and keep-download values below, so none of them touches Changed.
        _miArchives = 1
        _mbRestoreOrgsTable = My.Settings.DEFAULT_RESTORE_ORGS_TABLE
        IntegrityCheck = My.Settings.DEFAULT_DATA_INTEGRITY
        IntegrityCompany = My.Settings.DEFAULT_INTEGRITY_COMPANY
        IntegrityLogPath = My.Settings.DEFAULT_INTEGRITY_LOGPATH
        _miIntegrityDaysToKeepLogs = 0
        FtpFiles = My.Settings.DEFAULT_ENABLE_FTP
        FtpServer = My.Settings.DEFAULT_FTP_SERVER
        FtpUser = My.Settings.DEFAULT_FTP_USER
        FtpClearPassword = My.Settings.DEFAULT_FTP_PASSWORD
        FtpRemotePath = My.Settings.DEFAULT_FTP_REMOTEPATH
        FtpMaxDelay = My.Settings.DEFAULT_FTP_MAX_DELAY
        FtpDelay = My.Settings.DEFAULT_FTP_DELAY
        FtpFileSize = My.Settings.DEFAULT_COMPRESSION_FILE_SIZE
        FtpFileSizeUnit = My.Settings.DEFAULT_COMPRESSION_FILE_SIZE_UNIT
        FtpProtocol = PROTOCOL_FTP
        FtpPort = CInt(My.Settings.DEFAULT_FTP_PORT)
        _mbFtpLeaveFiles = My.Settings.DEFAULT_FTP_LEAVE_FILES
        _mbKeepDownloadFiles = My.Settings.DEFAULT_KEEP_DOWNLOAD_FILES
        MailSendLog = My.Settings.DEFAULT_SEND_MAIL_LOG
        MailFrom = My.Settings.DEFAULT_MAIL_FROM
        MailTo = My.Settings.DEFAULT_MAIL_TO
        MailServer = My.Settings.DEFAULT_SMTP_SERVER
        MailPort = My.Settings.DEFAULT_SMTP_PORT
        SMTPEnableSSL = My.Settings.DEFAULT_SMTP_ENABLE_SSL
        SMTPAccountName = My.Settings.DEFAULT_SMTP_ACCOUNT_NAME
        ' The default is held as space-separated byte values. It goes straight into the encrypted
        ' byte property, without passing through Encrypt and without touching Changed.
        SMTPPassword = StrToPassword(My.Settings.DEFAULT_SMTP_ENCODED_PASSWORD)
        MailSubject = DefaultMailSubject
        LogLevel = My.Settings.DEFAULT_LOG_LEVEL
        ' Replaced with a fresh empty list. Except over the empty current list finds no
        ' differences, so this assignment does not set Changed.
        FastDBLoadSettings = New List(Of Credentials)()
    End Sub

    ''' <summary>
    ''' The only way to reset the dirty flag, because the Changed setter can set it but never clear
    ''' it.
    ''' </summary>
    Public Sub ClearChanged()
        _mbChanged = False
    End Sub

    ''' <summary>
    ''' Once the flag is True, assigning False has no effect. Each setter's Changed = (new &lt;&gt;
    ''' old) therefore accumulates: one differing assignment keeps the object dirty until
    ''' ClearChanged.
    ''' </summary>
    <XmlIgnore>
    Public Property Changed As Boolean
        Get
            Return _mbChanged
        End Get
        Set
            If Not _mbChanged Then
                _mbChanged = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Parses space-separated decimal byte values, so "12 200 7" gives {12, 200, 7}. Empty tokens
    ''' from repeated spaces are skipped. Each token is parsed as Int64 and then narrowed, so a
    ''' value outside 0 to 255 raises OverflowException and a non-numeric token raises
    ''' FormatException.
    ''' </summary>
    Public Function StrToPassword(str As String) As Byte()
        Dim mySplit As String() = Split(str, " ")
        Dim myPassword As List(Of Byte) = New List(Of Byte)()

        For Each myValue As String In mySplit
            If Not String.IsNullOrEmpty(myValue) Then
                myPassword.Add(Convert.ToByte(Convert.ToInt64(myValue)))
            End If
        Next

        Return myPassword.ToArray()
    End Function

    ''' <summary>
    ''' Not serialized; it is True from construction, and nothing in this class clears it.
    ''' </summary>
    <XmlIgnore>
    Public Property Setup As Boolean
        Get
            Return _mbSetup
        End Get
        Set
            _mbSetup = Value
        End Set
    End Property

    ''' <summary>
    ''' ArchiveFolder compares this against MODE_BACKUP ignoring case, although the Changed test
    ''' here is case-sensitive.
    ''' </summary>
    Public Property Mode() As String
        Get
            Return _mstrMode
        End Get
        Set
            ' Evaluated before the assignment so the comparison sees the old value; the simple
            ' setters below all follow this order.
            Changed = (Value <> _mstrMode)
            _mstrMode = Value
        End Set
    End Property

    Public Property SharedDrive() As String
        Get
            Return _mstrSharedDrive
        End Get
        Set
            Changed = (Value <> _mstrSharedDrive)
            _mstrSharedDrive = Value
        End Set
    End Property


    Public Property SharedFolder() As String
        Get
            Return _mstrSharedFolder
        End Get
        Set
            Changed = (Value <> _mstrSharedFolder)
            _mstrSharedFolder = Value
        End Set
    End Property

    Public Property AccpacVersion() As String
        Get
            Return _mstrAccpacVersion
        End Get
        Set
            Changed = (Value <> _mstrAccpacVersion)
            _mstrAccpacVersion = Value
        End Set
    End Property

    Public Property JobName() As String
        Get
            Return _mstrJobName
        End Get
        Set
            Changed = (Value <> _mstrJobName)
            _mstrJobName = Value
        End Set
    End Property

    Public Property AccpacUser() As String
        Get
            Return _mstrAccpacUser
        End Get
        Set
            Changed = (Value <> _mstrAccpacUser)
            _mstrAccpacUser = Value
        End Set
    End Property

    ''' <summary>
    ''' Serialization skips this clear-text view, and AccpacPassword carries the encrypted bytes to
    ''' and from the file.
    ''' </summary>
    <XmlIgnore>
    Public Property AccpacClearPassword() As String
        Get
            If _mbAccpacPassword IsNot Nothing Then
                Return _myTripleDES.Decrypt(_mbAccpacPassword)
            End If

            Return String.Empty
        End Get
        Set
            ' Decrypts the current password to compare it, then re-encrypts on every assignment,
            ' even when the value is unchanged.
            Changed = (Value <> AccpacClearPassword)
            _mbAccpacPassword = _myTripleDES.Encrypt(Value)
        End Set
    End Property

    ''' <summary>
    ''' Raw encrypted bytes used by XmlSerializer. Assigning them does not touch Changed, so loading
    ''' a password from a file leaves the flag as it was.
    ''' </summary>
    Public Property AccpacPassword() As Byte()
        Get
            Return _mbAccpacPassword
        End Get
        Set
            _mbAccpacPassword = Value
        End Set
    End Property

    Public Property AccpacLoginDB() As String
        Get
            Return _mstrAccpacLoginDB
        End Get
        Set
            Changed = (Value <> _mstrAccpacLoginDB)
            _mstrAccpacLoginDB = Value
        End Set
    End Property

    Public Property AccpacDatabases() As String
        Get
            Return _mstrAccpacDatabases
        End Get
        Set
            Changed = (Value <> _mstrAccpacDatabases)
            _mstrAccpacDatabases = Value
        End Set
    End Property

    Public Property WorkingFolder() As String
        Get
            Return _mstrWorkingFolder
        End Get
        Set
            Changed = (Value <> _mstrWorkingFolder)
            _mstrWorkingFolder = Value
        End Set
    End Property

    ''' <summary>
    ''' Chooses the folder that holds this run's archives. The choice depends on whether a target is
    ''' set, whether the run is interactive, the mode, FTP, and which dated folders already exist.
    ''' </summary>
    <XmlIgnore>
    Public ReadOnly Property ArchiveFolder() As String
        Get
            Dim myArchiveFolder As String

            ' With no target folder, archives stay in the working folder.
            If String.IsNullOrEmpty(TargetFolder) Then
                myArchiveFolder = WorkingFolder
            ElseIf Interactive Then
                ' Interactive runs use the dated subfolder of TargetFolder, named yyyy_MM_dd from
                ' the construction date.
                myArchiveFolder = _myTools.AppendPath(TargetFolder, Format(_myDate, "yyyy_MM_dd"))
            Else
                Dim myTodaysFolder As String = _myTools.AppendPath(TargetFolder, Format(_myDate, "yyyy_MM_dd"))

                ' The Mode comparison ignores case. A backup, a run with FTP enabled, or an
                ' existing folder for today all choose today's folder. Or evaluates every operand,
                ' so Directory.Exists is checked even in backup mode.
                If Mode.ToUpper() = My.Settings.MODE_BACKUP.ToUpper() Or FtpFiles Or Directory.Exists(myTodaysFolder) Then
                    myArchiveFolder = myTodaysFolder
                Else
                    ' A non-backup run with FTP off and no folder for today uses yesterday's
                    ' folder if it exists, so a run just after midnight finds the folder written
                    ' the previous day. Failing both, today's path is returned even though it does
                    ' not exist.
                    Dim myYesterdaysFolder As String = _myTools.AppendPath(TargetFolder, Format(_myDate.AddDays(-1), "yyyy_MM_dd"))

                    If Directory.Exists(myYesterdaysFolder) Then
                        myArchiveFolder = myYesterdaysFolder
                    Else
                        myArchiveFolder = myTodaysFolder
                    End If
                End If
            End If

            Return myArchiveFolder
        End Get
    End Property

    <XmlIgnore>
    Public ReadOnly Property DumpFolder() As String
        Get
            ' Recomputed from ArchiveFolder on every read, so the result follows any change to
            ' TargetFolder, Mode, FtpFiles or the folders present on disk.
            Return _myTools.AppendPath(ArchiveFolder, My.Settings.DUMP_FOLDER)
        End Get
    End Property

    <XmlIgnore>
    Public ReadOnly Property DownloadFolder() As String
        Get
            ' Built like DumpFolder, but under the DOWNLOAD_FOLDER subfolder.
            Return _myTools.AppendPath(ArchiveFolder, My.Settings.DOWNLOAD_FOLDER)
        End Get
    End Property

    <XmlIgnore>
    Public ReadOnly Property TodaysDate As Date
        Get
            ' The moment captured at construction, not the current time.
            Return _myDate
        End Get
    End Property

    Public Property BackupSharedFolder() As Boolean
        Get
            Return _mbBackupSharedFolder
        End Get
        Set
            Changed = (Value <> _mbBackupSharedFolder)
            _mbBackupSharedFolder = Value
        End Set
    End Property

    Public Property SharedFolderSelect() As String
        Get
            Return _mstrSharedFolderSelect
        End Get
        Set
            Changed = (Value <> _mstrSharedFolderSelect)
            _mstrSharedFolderSelect = Value
        End Set
    End Property

    Public Property TargetFolder() As String
        Get
            Return _mstrTargetFolder
        End Get
        Set
            Changed = (Value <> _mstrTargetFolder)
            _mstrTargetFolder = Value
        End Set
    End Property

    ''' <summary>
    ''' Starts at 1 from the constructor, which assigns the field directly.
    ''' </summary>
    Public Property NumberOfArchives() As Integer
        Get
            Return _miArchives
        End Get
        Set
            Changed = (Value <> _miArchives)
            _miArchives = Value
        End Set
    End Property

    ''' <summary>
    ''' Exposed as an Integer using VB's numeric True. Reads give -1 for True and 0 for False, and
    ''' any nonzero write means True, so writing 1 reads back as -1. Unlike most setters it never
    ''' touches Changed.
    ''' </summary>
    Public Property RestoreOrgsTable As Integer
        Get
            Return If(_mbRestoreOrgsTable, -1, 0)
        End Get
        Set
            _mbRestoreOrgsTable = Value <> 0
        End Set
    End Property

    Public Property IntegrityCheck As Boolean
        Get
            Return _mbIntegrityCheck
        End Get
        Set
            Changed = (Value <> _mbIntegrityCheck)
            _mbIntegrityCheck = Value
        End Set
    End Property

    Public Property IntegrityCompany() As String
        Get
            Return _mstrIntegrityCompany
        End Get
        Set
            Changed = (Value <> _mstrIntegrityCompany)
            _mstrIntegrityCompany = Value
        End Set
    End Property

    Public Property IntegrityLogPath() As String
        Get
            Return _mstrIntegrityLogPath
        End Get
        Set
            Changed = (Value <> _mstrIntegrityLogPath)
            _mstrIntegrityLogPath = Value
        End Set
    End Property

    Public Property NumberOfDaysToKeepIntegrityCheckLogs() As Integer
        Get
            Return _miIntegrityDaysToKeepLogs
        End Get
        Set
            Changed = (Value <> _miIntegrityDaysToKeepLogs)
            _miIntegrityDaysToKeepLogs = Value
        End Set
    End Property

    ''' <summary>
    ''' ArchiveFolder also reads this: when True, a non-interactive run uses today's folder whatever
    ''' the mode.
    ''' </summary>
    Public Property FtpFiles As Boolean
        Get
            Return _mbFtpFiles
        End Get
        Set
            Changed = (Value <> _mbFtpFiles)
            _mbFtpFiles = Value
        End Set
    End Property


    Public Property FtpServer() As String
        Get
            Return _mstrFtpServer
        End Get
        Set
            Changed = (Value <> _mstrFtpServer)
            _mstrFtpServer = Value
        End Set
    End Property

    Public Property FtpUser() As String
        Get
            Return _mstrFtpUser
        End Get
        Set
            Changed = (Value <> _mstrFtpUser)
            _mstrFtpUser = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds a new NetworkCredential on every read from FtpUser and the decrypted FTP password.
    ''' </summary>
    <XmlIgnore>
    Public ReadOnly Property FtpCredentials() As NetworkCredential
        Get
            Dim myCred As NetworkCredential = New NetworkCredential(FtpUser, FtpClearPassword)

            Return myCred
        End Get
    End Property

    <XmlIgnore>
    Public Property FtpClearPassword() As String
        Get
            ' Works the same way as AccpacClearPassword, but over the FTP password bytes.
            If _mbFtpPassword IsNot Nothing Then
                Return _myTripleDES.Decrypt(_mbFtpPassword)
            End If

            Return String.Empty
        End Get
        Set
            ' Decrypts the current value for the comparison, then re-encrypts on every assignment.
            Changed = (Value <> FtpClearPassword)
            _mbFtpPassword = _myTripleDES.Encrypt(Value)
        End Set
    End Property

    ''' <summary>
    ''' Encrypted FTP bytes for serialization; assigning them leaves Changed alone.
    ''' </summary>
    Public Property FtpPassword() As Byte()
        Get
            Return _mbFtpPassword
        End Get
        Set
            _mbFtpPassword = Value
        End Set
    End Property

    Public Property FtpRemotePath() As String
        Get
            Return _mstrFtpRemotePath
        End Get
        Set
            Changed = (Value <> _mstrFtpRemotePath)
            _mstrFtpRemotePath = Value
        End Set
    End Property

    Public Property FtpMaxDelay() As Integer
        Get
            Return _miFtpMaxDelay
        End Get
        Set
            Changed = (Value <> _miFtpMaxDelay)
            _miFtpMaxDelay = Value
        End Set
    End Property

    Public Property FtpDelay() As Integer
        Get
            Return _miFtpDelay
        End Get
        Set
            Changed = (Value <> _miFtpDelay)
            _miFtpDelay = Value
        End Set
    End Property

    Public Property FtpFileSize() As Integer
        Get
            Return _miFtpFileSize
        End Get
        Set
            Changed = (Value <> _miFtpFileSize)
            _miFtpFileSize = Value
        End Set
    End Property

    Public Property FtpFileSizeUnit() As String
        Get
            Return _mstrFtpFileSizeUnit
        End Get
        Set
            Changed = (Value <> _mstrFtpFileSizeUnit)
            _mstrFtpFileSizeUnit = Value
        End Set
    End Property

    Public Property FtpPort() As Integer
        Get
            Return _miFtpPort
        End Get
        Set
            Changed = (Value <> _miFtpPort)
            _miFtpPort = Value
        End Set
    End Property

    Public Property FtpLeaveFiles() As Boolean
        Get
            Return _mbFtpLeaveFiles
        End Get
        Set
            Changed = (Value <> _mbFtpLeaveFiles)
            _mbFtpLeaveFiles = Value
        End Set
    End Property

    Public Property FtpEnableSSL() As Boolean
        Get
            Return _mbFtpEnableSsl
        End Get
        Set
            Changed = (Value <> _mbFtpEnableSsl)
            _mbFtpEnableSsl = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds PROTOCOL_FTP or PROTOCOL_SFTP; the setter does not check the range.
    ''' </summary>
    Public Property FtpProtocol() As Integer
        Get
            Return _miFtpProtocol
        End Get
        Set
            Changed = (Value <> _miFtpProtocol)
            _miFtpProtocol = Value
        End Set
    End Property

    Public Property KeepDownloadFiles() As Boolean
        Get
            Return _mbKeepDownloadFiles
        End Get
        Set
            Changed = (Value <> _mbKeepDownloadFiles)
            _mbKeepDownloadFiles = Value
        End Set
    End Property


    Public Property MailSendLog As Boolean
        Get
            Return _mbMailSendLog
        End Get
        Set
            Changed = (Value <> _mbMailSendLog)
            _mbMailSendLog = Value
        End Set
    End Property

    Public Property MailFrom() As String
        Get
            Return _mstrMailFrom
        End Get
        Set
            Changed = (Value <> _mstrMailFrom)
            _mstrMailFrom = Value
        End Set
    End Property

    Public Property MailTo() As String
        Get
            Return _mstrMailTo
        End Get
        Set
            Changed = (Value <> _mstrMailTo)
            _mstrMailTo = Value
        End Set
    End Property

    Public Property MailServer() As String
        Get
            Return _mstrMailServer
        End Get
        Set
            Changed = (Value <> _mstrMailServer)
            _mstrMailServer = Value
        End Set
    End Property

    Public Property MailPort() As Integer
        Get
            Return _miMailPort
        End Get
        Set
            Changed = (Value <> _miMailPort)
            _miMailPort = Value
        End Set
    End Property

    Public Property SMTPEnableSSL() As Boolean
        Get
            Return _mbSmtpEnableSsl
        End Get
        Set
            Changed = (Value <> _mbSmtpEnableSsl)
            _mbSmtpEnableSsl = Value
        End Set
    End Property

    Public Property MailZipAttachments() As Boolean
        Get
            Return _mbMailZipAttachments
        End Get
        Set
            Changed = (Value <> _mbMailZipAttachments)
            _mbMailZipAttachments = Value
        End Set
    End Property

    Public Property SMTPAccountName() As String
        Get
            Return _mstrSmtpAccountName
        End Get
        Set
            Changed = (Value <> _mstrSmtpAccountName)
            _mstrSmtpAccountName = Value
        End Set
    End Property

    <XmlIgnore>
    Public Property SMTPClearPassword() As String
        Get
            ' Works the same way as the other clear-text passwords, over the SMTP bytes.
            If _mbSmtpPassword IsNot Nothing Then
                Return _myTripleDES.Decrypt(_mbSmtpPassword)
            End If

            Return String.Empty
        End Get
        Set
            Changed = (Value <> SMTPClearPassword)
            _mbSmtpPassword = _myTripleDES.Encrypt(Value)
        End Set
    End Property

    ''' <summary>
    ''' Encrypted SMTP bytes; the constructor fills them from the space-separated default, and
    ''' assigning them leaves Changed alone.
    ''' </summary>
    Public Property SMTPPassword() As Byte()
        Get
            Return _mbSmtpPassword
        End Get
        Set
            _mbSmtpPassword = Value
        End Set
    End Property

    Public Property MailSubject() As String
        Get
            Return _mstrMailSubject
        End Get
        Set
            Changed = (Value <> _mstrMailSubject)
            _mstrMailSubject = Value
        End Set
    End Property

    <XmlIgnore>
    Public ReadOnly Property DefaultMailSubject As String
        Get
            ' Joins three setting values with single spaces; the constructor uses the result as
            ' the initial MailSubject.
            Return $"{My.Settings.MAIL_SUBJECT_TASK} {My.Settings.MAIL_SUBJECT_DATETIME} {My.Settings.MAIL_SUBJECT_STATUS}"
        End Get
    End Property

    <XmlIgnore>
    Public Property Canceled As Boolean
        Get
            Return _mbCanceled
        End Get
        Set
            ' Run-time cancellation flag that is not serialized.
            _mbCanceled = Value
        End Set
    End Property

    <XmlIgnore>
    Public Property ProductCode As String
        Get
            Return _mstrProductCode
        End Get
        Set
            ' Set at run time and not serialized; it selects the branches of the three product
            ' lookups below.
            _mstrProductCode = Value
        End Set
    End Property

    <XmlIgnore>
    Public ReadOnly Property ProductName As String
        Get
            ' Codes 100007 and 100008 map to one resource and 100009 to another. Any other code,
            ' including Nothing, falls back to the application's own product name.
            Select Case ProductCode
                Case "100007", "100008"
                    Return My.Resources.PRODUCT_EXPRESS
                Case "100009"
                    Return My.Resources.PRODUCT_ENTERPRISE
                Case Else
                    Return Application.ProductName
            End Select
        End Get
    End Property

    <XmlIgnore>
    Public ReadOnly Property UrlLatestFeatures As String
        Get
            ' Uses the same code mapping as ProductName, but returns a settings value instead of a
            ' resource.
            Select Case ProductCode
                Case "100007", "100008"
                    Return My.Settings.URLLatestExpressFeatures
                Case "100009"
                    Return My.Settings.URLLatestEnterpriseFeatures
                Case Else
                    Return My.Settings.URLLansaTra
            End Select

        End Get
    End Property

    <XmlIgnore>
    Public ReadOnly Property ProductTitle As String
        Get
            ' Uses the same code mapping again, returning the name resources.
            Select Case ProductCode
                Case "100007", "100008"
                    Return My.Resources.NAME_EXPRESS
                Case "100009"
                    Return My.Resources.NAME_ENTERPRISE
                Case Else
                    Return Application.ProductName
            End Select

        End Get
    End Property

    Public Property LogLevel As String
        Get
            Return _mstrLogLevel
        End Get
        Set
            ' Matching ignores case and the value is kept as given. Any unrecognized value is
            ' replaced by LOG_LEVEL_DETAIL and always sets Changed, even if detail was already
            ' stored. Value must not be Nothing, because ToUpper is called on it.
            Select Case Value.ToUpper()
                Case My.Settings.LOG_LEVEL_DETAIL.ToUpper(), My.Settings.LOG_LEVEL_SUMMARY.ToUpper()
                    Changed = (Value <> _mstrLogLevel)
                    _mstrLogLevel = Value
                Case Else
                    Changed = True
                    _mstrLogLevel = My.Settings.LOG_LEVEL_DETAIL
            End Select
        End Set
    End Property

    Public Property FastDBLoadSettings As List(Of Credentials)
        Get
            ' Returns the stored list itself, so edits made through it bypass the Changed flag.
            Return _mFastDBLoadSettings
        End Get
        Set
            ' Except keeps the old items that have no match in the new list under
            ' CredentialsComparer, so only removed or altered entries set Changed. Old {A} and new
            ' {A, B} flag nothing. Value must not be Nothing, because Except rejects a null
            ' argument.
            Dim differences = _mFastDBLoadSettings.Except(Value, New CredentialsComparer())

            Changed = (differences.Count() > 0)

            _mFastDBLoadSettings = Value
        End Set
    End Property

    Public Property FastDBCheckSettings As List(Of Credentials)
        Get
            Return _mFastDBCheckSettings
        End Get
        Set
            ' Uses the same one-way Except rule as FastDBLoadSettings: entries that are only added
            ' do not set Changed.
            Dim differences = _mFastDBCheckSettings.Except(Value, New CredentialsComparer())

            Changed = (differences.Count() > 0)
            _mFastDBCheckSettings = Value
        End Set
    End Property

    <XmlIgnore>
    Public ReadOnly Property OrgIDs() As String()
        Get
            ' Splits AccpacDatabases on commas, trims each entry and drops blank ones. VB treats a
            ' comparison with Nothing as one against an empty string, so "A, B,,C " gives {"A",
            ' "B", "C"}.
            Dim aryDatabases As String() = AccpacDatabases.Split(","c)
            Dim orgIDList As List(Of String) = New List(Of String)()

            For i As Integer = 0 To aryDatabases.Length - 1
                If aryDatabases(i).Trim() <> Nothing Then
                    orgIDList.Add(aryDatabases(i).Trim())
                End If
            Next

            Return orgIDList.ToArray()
        End Get
    End Property

    <XmlIgnore>
    Public ReadOnly Property SharedFolders() As String()
        Get
            ' Works the same way as OrgIDs, over SharedFolderSelect read straight from its field.
            Dim aryFolders As String() = _mstrSharedFolderSelect.Split(","c)
            Dim folders As List(Of String) = New List(Of String)()

            For i As Integer = 0 To aryFolders.Length - 1
                If aryFolders(i).Trim() <> Nothing Then
                    folders.Add(aryFolders(i).Trim())
                End If
            Next

            Return folders.ToArray()
        End Get
    End Property

    <XmlIgnore>
    Public ReadOnly Property CheckOrgIDs() As String()
        Get
            ' Works the same way as OrgIDs, over IntegrityCompany.
            Dim aryCheckDatabases As String() = IntegrityCompany.Split(","c)
            Dim checkOrgIDList As List(Of String) = New List(Of String)()

            For i As Integer = 0 To aryCheckDatabases.Length - 1
                If aryCheckDatabases(i).Trim() <> Nothing Then
                    checkOrgIDList.Add(aryCheckDatabases(i).Trim())
                End If
            Next

            Return checkOrgIDList.ToArray()
        End Get
    End Property

    Public Property MSSQLDatabaseSettings As List(Of MSSQLDatabase)
        Get
            Return _mMssqlDatabaseSettings
        End Get
        Set
            ' Uses the same one-way difference test as the credential lists, with
            ' MSSQLDatabaseComparer.
            Dim differences = _mMssqlDatabaseSettings.Except(Value, New MSSQLDatabaseComparer())

            Changed = (differences.Count() > 0)
            _mMssqlDatabaseSettings = Value
        End Set
    End Property

    Public Shared ReadOnly Property ApplicationLogFolder As String
        Get
            ' Resolves a Logs folder under the application-data path for this company and product.
            ' The folder is created on first use, so reading this shared property can write to
            ' disk.
            Dim myFolder As CommonApplicationData = New CommonApplicationData(Application.CompanyName, Application.ProductName)
            Dim myLogFolder As String = Path.Combine(myFolder.ApplicationFolderPath, "Logs")

            If Not Directory.Exists(myLogFolder) Then
                Directory.CreateDirectory(myLogFolder)
            End If

            Return myLogFolder
        End Get
    End Property

    Public Shared ReadOnly Property Interactive As Boolean
        Get
            ' GetCommandLineArgs includes the executable path as its first element, so a length of
            ' 2 means exactly one argument was passed. That case counts as non-interactive, and
            ' every other count, including none, counts as interactive.
            Return GetCommandLineArgs().Length <> 2
        End Get
    End Property
End Class
