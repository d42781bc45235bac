Option Strict On
Option Explicit On

Imports System

Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("SOXBackup.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = Value
            End Set
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Backup files (*.bak)|*.bak|All files (*.*)|*.*.
        '''</summary>
        Friend ReadOnly Property BACKUP_FILE_FILTER() As String
            Get
                Return ResourceManager.GetString("BACKUP_FILE_FILTER", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to {0} MSSQL Databases.
        '''</summary>
        Friend ReadOnly Property BACKUP_RESTORE_MSSQL_DATABASES() As String
            Get
                Return ResourceManager.GetString("BACKUP_RESTORE_MSSQL_DATABASES", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to completed.
        '''</summary>
        Friend ReadOnly Property COMPLETED() As String
            Get
                Return ResourceManager.GetString("COMPLETED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Decompress archive.
        '''</summary>
        Friend ReadOnly Property DECOMPRESS_ARCHIVE() As String
            Get
                Return ResourceManager.GetString("DECOMPRESS_ARCHIVE", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Sage 300 sign-on to {0} failed..
        '''</summary>
        Friend ReadOnly Property ERROR_ACCPAC_SIGNON_FAILED() As String
            Get
                Return ResourceManager.GetString("ERROR_ACCPAC_SIGNON_FAILED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The archive folder {0} does not exist..
        '''</summary>
        Friend ReadOnly Property ERROR_ARCHIVE_FOLDER_DOES_NOT_EXIST() As String
            Get
                Return ResourceManager.GetString("ERROR_ARCHIVE_FOLDER_DOES_NOT_EXIST", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to {0} cannot be blank..
        '''</summary>
        Friend ReadOnly Property ERROR_BLANK() As String
            Get
                Return ResourceManager.GetString("ERROR_BLANK", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Database Dump of {0} failed after {1}..
        '''</summary>
        Friend ReadOnly Property ERROR_DBDUMP_FAILED() As String
            Get
                Return ResourceManager.GetString("ERROR_DBDUMP_FAILED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Database {0} could not be dumped: the dump folder could not be created..
        '''</summary>
        Friend ReadOnly Property ERROR_DBLOAD_FAILED() As String
            Get
                Return ResourceManager.GetString("ERROR_DBLOAD_FAILED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Data integrity check of {0} failed after {1}..
        '''</summary>
        Friend ReadOnly Property ERROR_DIC_FAILED() As String
            Get
                Return ResourceManager.GetString("ERROR_DIC_FAILED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Fast dump of database {0} failed after {1}..
        '''</summary>
        Friend ReadOnly Property ERROR_FAST_DBDUMP_FAILED() As String
            Get
                Return ResourceManager.GetString("ERROR_FAST_DBDUMP_FAILED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Fast load of database {0} failed after {1}..
        '''</summary>
        Friend ReadOnly Property ERROR_FAST_DBLOAD_FAILED() As String
            Get
                Return ResourceManager.GetString("ERROR_FAST_DBLOAD_FAILED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to These files were not uploaded:.
        '''</summary>
        Friend ReadOnly Property ERROR_FTP_UPLOAD_FILES_FAILED() As String
            Get
                Return ResourceManager.GetString("ERROR_FTP_UPLOAD_FILES_FAILED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The {0} licence expires in {1} days..
        '''</summary>
        Friend ReadOnly Property ERROR_LICENSE_ABOUT_TO_EXPIRE() As String
            Get
                Return ResourceManager.GetString("ERROR_LICENSE_ABOUT_TO_EXPIRE", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The {0} licence has expired..
        '''</summary>
        Friend ReadOnly Property ERROR_LICENSE_EXPIRED() As String
            Get
                Return ResourceManager.GetString("ERROR_LICENSE_EXPIRED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The {0} licence expires in {1} day..
        '''</summary>
        Friend ReadOnly Property ERROR_LICENSE_EXPIRES_IN_ONE_DAY() As String
            Get
                Return ResourceManager.GetString("ERROR_LICENSE_EXPIRES_IN_ONE_DAY", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The {0} licence expires today..
        '''</summary>
        Friend ReadOnly Property ERROR_LICENSE_EXPIRES_TODAY() As String
            Get
                Return ResourceManager.GetString("ERROR_LICENSE_EXPIRES_TODAY", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The {0} licence is not valid. Enter a licence key under Help, License Information..
        '''</summary>
        Friend ReadOnly Property ERROR_LICENSE_INVALID() As String
            Get
                Return ResourceManager.GetString("ERROR_LICENSE_INVALID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to {0} is not a Sage 300 database..
        '''</summary>
        Friend ReadOnly Property ERROR_NOT_ACCPAC_DB() As String
            Get
                Return ResourceManager.GetString("ERROR_NOT_ACCPAC_DB", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to {0} could not read the settings file {1}..
        '''</summary>
        Friend ReadOnly Property ERROR_READ_SETTINGS() As String
            Get
                Return ResourceManager.GetString("ERROR_READ_SETTINGS", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Nothing was downloaded to restore..
        '''</summary>
        Friend ReadOnly Property ERROR_RESTORE_NOTHING_DOWNLOADED() As String
            Get
                Return ResourceManager.GetString("ERROR_RESTORE_NOTHING_DOWNLOADED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to There is nothing to upload..
        '''</summary>
        Friend ReadOnly Property ERROR_RESTORE_NOTHING_UPLOAD() As String
            Get
                Return ResourceManager.GetString("ERROR_RESTORE_NOTHING_UPLOAD", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Database Load of {0} failed after {1}..
        '''</summary>
        Friend ReadOnly Property ERROR_SAGE_DBLOAD_FAILED() As String
            Get
                Return ResourceManager.GetString("ERROR_SAGE_DBLOAD_FAILED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to {0} could not save the settings file {1}: {2}.
        '''</summary>
        Friend ReadOnly Property ERROR_SAVE_SETTINGS() As String
            Get
                Return ResourceManager.GetString("ERROR_SAVE_SETTINGS", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The settings file {0} is not valid. Check it with the {1} box of the setup window..
        '''</summary>
        Friend ReadOnly Property ERROR_SETTINGS_FILE_INVALID() As String
            Get
                Return ResourceManager.GetString("ERROR_SETTINGS_FILE_INVALID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The settings file {0} does not exist ({1})..
        '''</summary>
        Friend ReadOnly Property ERROR_SETTINGS_FILE_NOT_EXIST() As String
            Get
                Return ResourceManager.GetString("ERROR_SETTINGS_FILE_NOT_EXIST", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 7-Zip (7z.exe) is not installed; {0} cannot compress or decompress archives..
        '''</summary>
        Friend ReadOnly Property ERROR_SEVEN_ZIP_MISSING() As String
            Get
                Return ResourceManager.GetString("ERROR_SEVEN_ZIP_MISSING", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Dumping {0}.
        '''</summary>
        Friend ReadOnly Property FAST_DBDUMP_METER_TITLE() As String
            Get
                Return ResourceManager.GetString("FAST_DBDUMP_METER_TITLE", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Loading {0}.
        '''</summary>
        Friend ReadOnly Property FAST_DBLOAD_METER_TITLE() As String
            Get
                Return ResourceManager.GetString("FAST_DBLOAD_METER_TITLE", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Download files.
        '''</summary>
        Friend ReadOnly Property FTP_DOWNLOAD() As String
            Get
                Return ResourceManager.GetString("FTP_DOWNLOAD", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Upload files.
        '''</summary>
        Friend ReadOnly Property FTP_UPLOAD() As String
            Get
                Return ResourceManager.GetString("FTP_UPLOAD", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to *** {0} {1} on {2} ***.
        '''</summary>
        Friend ReadOnly Property LOG_BANNER() As String
            Get
                Return ResourceManager.GetString("LOG_BANNER", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to SMTP server.
        '''</summary>
        Friend ReadOnly Property MAIL_SERVER_LABEL() As String
            Get
                Return ResourceManager.GetString("MAIL_SERVER_LABEL", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Sage 300 is not installed on this computer. {0} needs it..
        '''</summary>
        Friend ReadOnly Property MSG_ACCPAC_NOT_INSTALLED() As String
            Get
                Return ResourceManager.GetString("MSG_ACCPAC_NOT_INSTALLED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Archive {0} holds:.
        '''</summary>
        Friend ReadOnly Property MSG_ARCHIVE_CONTENTS() As String
            Get
                Return ResourceManager.GetString("MSG_ARCHIVE_CONTENTS", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Old archive {0} removed..
        '''</summary>
        Friend ReadOnly Property MSG_ARCHIVE_REMOVED() As String
            Get
                Return ResourceManager.GetString("MSG_ARCHIVE_REMOVED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Copying the shared data folder completed..
        '''</summary>
        Friend ReadOnly Property MSG_BACKUP_SHARED_FOLDER_COMPLETED() As String
            Get
                Return ResourceManager.GetString("MSG_BACKUP_SHARED_FOLDER_COMPLETED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Copying the shared data folder started..
        '''</summary>
        Friend ReadOnly Property MSG_BACKUP_SHARED_FOLDER_STARTED() As String
            Get
                Return ResourceManager.GetString("MSG_BACKUP_SHARED_FOLDER_STARTED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to {0} could not be opened in a web browser..
        '''</summary>
        Friend ReadOnly Property MSG_CANNOT_LAUNCH_WEB_PAGE() As String
            Get
                Return ResourceManager.GetString("MSG_CANNOT_LAUNCH_WEB_PAGE", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to {0}: {1} cannot map the drive while Sage 300 is loaded. {2} {3} is mapped to {4} {5}; restart {1} to use the new setting..
        '''</summary>
        Friend ReadOnly Property MSG_CANNOT_MAP_DRIVE() As String
            Get
                Return ResourceManager.GetString("MSG_CANNOT_MAP_DRIVE", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Compressing {0} into {1}.
        '''</summary>
        Friend ReadOnly Property MSG_COMPRESS() As String
            Get
                Return ResourceManager.GetString("MSG_COMPRESS", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Database Dump of {0} completed in {1}..
        '''</summary>
        Friend ReadOnly Property MSG_DBDUMP_COMPLETED() As String
            Get
                Return ResourceManager.GetString("MSG_DBDUMP_COMPLETED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Database Dump of {0} started..
        '''</summary>
        Friend ReadOnly Property MSG_DBDUMP_STARTED() As String
            Get
                Return ResourceManager.GetString("MSG_DBDUMP_STARTED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Database Load of {0} completed in {1}..
        '''</summary>
        Friend ReadOnly Property MSG_DBLOAD_COMPLETED() As String
            Get
                Return ResourceManager.GetString("MSG_DBLOAD_COMPLETED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Database Load of {0} as {1} started..
        '''</summary>
        Friend ReadOnly Property MSG_DBLOAD_STARTED() As String
            Get
                Return ResourceManager.GetString("MSG_DBLOAD_STARTED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Decompressing {0} into {1}.
        '''</summary>
        Friend ReadOnly Property MSG_DECOMPRESS() As String
            Get
                Return ResourceManager.GetString("MSG_DECOMPRESS", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Decompress the archive {0}?.
        '''</summary>
        Friend ReadOnly Property MSG_DECOMPRESS_ARCHIVE() As String
            Get
                Return ResourceManager.GetString("MSG_DECOMPRESS_ARCHIVE", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Data integrity check of {0} completed in {1}..
        '''</summary>
        Friend ReadOnly Property MSG_DIC_COMPLETED() As String
            Get
                Return ResourceManager.GetString("MSG_DIC_COMPLETED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Data integrity check of {0} started..
        '''</summary>
        Friend ReadOnly Property MSG_DIC_STARTED() As String
            Get
                Return ResourceManager.GetString("MSG_DIC_STARTED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Downloading {0}.
        '''</summary>
        Friend ReadOnly Property MSG_DOWNLOAD() As String
            Get
                Return ResourceManager.GetString("MSG_DOWNLOAD", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to {0} failed..
        '''</summary>
        Friend ReadOnly Property MSG_FAILED() As String
            Get
                Return ResourceManager.GetString("MSG_FAILED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Fast dump of database {0} completed in {1}..
        '''</summary>
        Friend ReadOnly Property MSG_FAST_DBDUMP_COMPLETED() As String
            Get
                Return ResourceManager.GetString("MSG_FAST_DBDUMP_COMPLETED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Fast dump of database {0} started..
        '''</summary>
        Friend ReadOnly Property MSG_FAST_DBDUMP_STARTED() As String
            Get
                Return ResourceManager.GetString("MSG_FAST_DBDUMP_STARTED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Fast load of database {0} completed in {1}..
        '''</summary>
        Friend ReadOnly Property MSG_FAST_DBLOAD_COMPLETED() As String
            Get
                Return ResourceManager.GetString("MSG_FAST_DBLOAD_COMPLETED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Fast load of database {0} from {1} started..
        '''</summary>
        Friend ReadOnly Property MSG_FAST_DBLOAD_STARTED() As String
            Get
                Return ResourceManager.GetString("MSG_FAST_DBLOAD_STARTED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The licence key is not valid for {0}..
        '''</summary>
        Friend ReadOnly Property MSG_INVALID_LICENSE_KEY() As String
            Get
                Return ResourceManager.GetString("MSG_INVALID_LICENSE_KEY", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The licence key for {0} has expired..
        '''</summary>
        Friend ReadOnly Property MSG_LICENSE_KEY_EXPIRED() As String
            Get
                Return ResourceManager.GetString("MSG_LICENSE_KEY_EXPIRED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The licence key is for another edition of {0}..
        '''</summary>
        Friend ReadOnly Property MSG_LICENSE_KEY_FOR_ANOTHER_PRODUCT() As String
            Get
                Return ResourceManager.GetString("MSG_LICENSE_KEY_FOR_ANOTHER_PRODUCT", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Licensee: {0}; licence key: {1}; expiry date: {2:d}.
        '''</summary>
        Friend ReadOnly Property MSG_LICENSE_LOG() As String
            Get
                Return ResourceManager.GetString("MSG_LICENSE_LOG", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to {0} data integrity errors found..
        '''</summary>
        Friend ReadOnly Property MSG_LOG_INTEGRITY_ERRORS() As String
            Get
                Return ResourceManager.GetString("MSG_LOG_INTEGRITY_ERRORS", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to {0} data integrity warnings found..
        '''</summary>
        Friend ReadOnly Property MSG_LOG_INTEGRITY_WARNINGS() As String
            Get
                Return ResourceManager.GetString("MSG_LOG_INTEGRITY_WARNINGS", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Mailing the log to {0}.
        '''</summary>
        Friend ReadOnly Property MSG_MAIL_LOG() As String
            Get
                Return ResourceManager.GetString("MSG_MAIL_LOG", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Mapping {0} to {1}.
        '''</summary>
        Friend ReadOnly Property MSG_MAP_DRIVE() As String
            Get
                Return ResourceManager.GetString("MSG_MAP_DRIVE", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Do you want to proceed?.
        '''</summary>
        Friend ReadOnly Property MSG_PROCEED() As String
            Get
                Return ResourceManager.GetString("MSG_PROCEED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The process was terminated..
        '''</summary>
        Friend ReadOnly Property MSG_PROCESS_TERMINATED() As String
            Get
                Return ResourceManager.GetString("MSG_PROCESS_TERMINATED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Restoring {0} as {1}..
        '''</summary>
        Friend ReadOnly Property MSG_RESTORE_ORGID_AS() As String
            Get
                Return ResourceManager.GetString("MSG_RESTORE_ORGID_AS", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Restoring the shared data folder completed..
        '''</summary>
        Friend ReadOnly Property MSG_RESTORE_SHARED_FOLDER_COMPLETED() As String
            Get
                Return ResourceManager.GetString("MSG_RESTORE_SHARED_FOLDER_COMPLETED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Restoring the shared data folder started..
        '''</summary>
        Friend ReadOnly Property MSG_RESTORE_SHARED_FOLDER_STARTED() As String
            Get
                Return ResourceManager.GetString("MSG_RESTORE_SHARED_FOLDER_STARTED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to See the Log tab for details..
        '''</summary>
        Friend ReadOnly Property MSG_SEE_LOG_TAB() As String
            Get
                Return ResourceManager.GetString("MSG_SEE_LOG_TAB", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Backup of MSSQL database {0} to {1}.
        '''</summary>
        Friend ReadOnly Property MSG_SQL_BACKUP() As String
            Get
                Return ResourceManager.GetString("MSG_SQL_BACKUP", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Restore of MSSQL database {0} from {1}.
        '''</summary>
        Friend ReadOnly Property MSG_SQL_RESTORE() As String
            Get
                Return ResourceManager.GetString("MSG_SQL_RESTORE", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to {0} started..
        '''</summary>
        Friend ReadOnly Property MSG_STARTED() As String
            Get
                Return ResourceManager.GetString("MSG_STARTED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to {0} succeeded..
        '''</summary>
        Friend ReadOnly Property MSG_SUCCEEDED() As String
            Get
                Return ResourceManager.GetString("MSG_SUCCEEDED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to {0} is a system database; data integrity check skipped..
        '''</summary>
        Friend ReadOnly Property MSG_SYSTEMDB_ICHECK_SKIPPED() As String
            Get
                Return ResourceManager.GetString("MSG_SYSTEMDB_ICHECK_SKIPPED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The scheduled task {0} runs {1} with {2} every day at {3:t}..
        '''</summary>
        Friend ReadOnly Property MSG_TASK_CREATED() As String
            Get
                Return ResourceManager.GetString("MSG_TASK_CREATED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Error.
        '''</summary>
        Friend ReadOnly Property MSG_TITLE_ERROR() As String
            Get
                Return ResourceManager.GetString("MSG_TITLE_ERROR", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Total time {0}..
        '''</summary>
        Friend ReadOnly Property MSG_TOTAL_TIME() As String
            Get
                Return ResourceManager.GetString("MSG_TOTAL_TIME", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Uploading {0}.
        '''</summary>
        Friend ReadOnly Property MSG_UPLOAD() As String
            Get
                Return ResourceManager.GetString("MSG_UPLOAD", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to SOX Backup Enterprise.
        '''</summary>
        Friend ReadOnly Property NAME_ENTERPRISE() As String
            Get
                Return ResourceManager.GetString("NAME_ENTERPRISE", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to SOX Backup Express.
        '''</summary>
        Friend ReadOnly Property NAME_EXPRESS() As String
            Get
                Return ResourceManager.GetString("NAME_EXPRESS", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to SOX Backup Enterprise Edition.
        '''</summary>
        Friend ReadOnly Property PRODUCT_ENTERPRISE() As String
            Get
                Return ResourceManager.GetString("PRODUCT_ENTERPRISE", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to SOX Backup Express Edition.
        '''</summary>
        Friend ReadOnly Property PRODUCT_EXPRESS() As String
            Get
                Return ResourceManager.GetString("PRODUCT_EXPRESS", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to shared folder.
        '''</summary>
        Friend ReadOnly Property SHARED_FOLDER() As String
            Get
                Return ResourceManager.GetString("SHARED_FOLDER", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Signed off from Sage 300..
        '''</summary>
        Friend ReadOnly Property SIGNOFF_MESSAGE() As String
            Get
                Return ResourceManager.GetString("SIGNOFF_MESSAGE", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Signed on to Sage 300..
        '''</summary>
        Friend ReadOnly Property SIGNON_MESSAGE() As String
            Get
                Return ResourceManager.GetString("SIGNON_MESSAGE", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to started.
        '''</summary>
        Friend ReadOnly Property STARTED() As String
            Get
                Return ResourceManager.GetString("STARTED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Failed.
        '''</summary>
        Friend ReadOnly Property STATUS_FAILED() As String
            Get
                Return ResourceManager.GetString("STATUS_FAILED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Succeeded.
        '''</summary>
        Friend ReadOnly Property STATUS_SUCCEEDED() As String
            Get
                Return ResourceManager.GetString("STATUS_SUCCEEDED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to This is a test message from {0}..
        '''</summary>
        Friend ReadOnly Property TEST_EMAIL_BODY() As String
            Get
                Return ResourceManager.GetString("TEST_EMAIL_BODY", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to {0} test message.
        '''</summary>
        Friend ReadOnly Property TEST_EMAIL_SUBJECT() As String
            Get
                Return ResourceManager.GetString("TEST_EMAIL_SUBJECT", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to About {0}.
        '''</summary>
        Friend ReadOnly Property TITLE_ABOUT_FORM() As String
            Get
                Return ResourceManager.GetString("TITLE_ABOUT_FORM", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to {0} License Information.
        '''</summary>
        Friend ReadOnly Property TITLE_LICENSE_FORM() As String
            Get
                Return ResourceManager.GetString("TITLE_LICENSE_FORM", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Use fast data integrity check.
        '''</summary>
        Friend ReadOnly Property USING_FAST_DATA_INTEGRITY() As String
            Get
                Return ResourceManager.GetString("USING_FAST_DATA_INTEGRITY", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Use fast data integrity check (Enterprise only).
        '''</summary>
        Friend ReadOnly Property USING_FAST_DATA_INTEGRITY_ENT_ONLY() As String
            Get
                Return ResourceManager.GetString("USING_FAST_DATA_INTEGRITY_ENT_ONLY", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Use fast DB tools to {0}.
        '''</summary>
        Friend ReadOnly Property USING_FAST_DBTOOLS() As String
            Get
                Return ResourceManager.GetString("USING_FAST_DBTOOLS", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Use fast DB tools to {0} (Enterprise only).
        '''</summary>
        Friend ReadOnly Property USING_FAST_DBTOOLS_ENT_ONLY() As String
            Get
                Return ResourceManager.GetString("USING_FAST_DBTOOLS_ENT_ONLY", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
