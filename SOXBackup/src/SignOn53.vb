' Signs on to an Accpac session, sorts its organisations into company and system dictionaries
' keyed by database ID, and opens the company and system database links that the rest of the class
' uses. Dump, load and integrity checks each take one of two routes. When the credentials carry a
' server name, they work on SQL Server directly through the DB tools library. Otherwise they use
' the session's own dump and load, or the organisation's connection details. SignMeOn must succeed
' before the session-based routes, GetOrg or DataIntegrity are used, and SignMeOff closes the
' links and drops the session. Progress and failures go to the shared Tools logger, with Accpac
' session errors preferred over the exception text.
Imports System.Data.OleDb
Imports LansaTra.AccpacAPI
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration
Imports Microsoft.Win32
Imports LansaTra.DBToolsLib
Imports LansaTra.DBTestLib
Imports System.IO

Public Class SignOn53
    Public Session As AccpacCOMAPI.AccpacSession = Nothing        'Global reference to Accpac session
    Public DBLinkCmpRW As AccpacCOMAPI.AccpacDBLink = Nothing     'Global read/write link to company data
    Public DBLinkCmpR As AccpacCOMAPI.AccpacDBLink = Nothing      'Global read-only link to company data
    Public DBLinkSysRW As AccpacCOMAPI.AccpacDBLink = Nothing     'Global read/write link to system data
    ''' <summary>
    ''' Both dictionaries are keyed by DatabaseID and filled only by SignMeOn, which never clears
    ''' them. A second SignMeOn on the same instance hits a duplicate key in Add, and the catch
    ''' turns that into a False result.
    ''' </summary>
    Public CompanyOrgIDs As New Dictionary(Of String, AccpacCOMAPI.AccpacOrganization)      ' List of company IOrganizations (databases)
    Public SystemOrgIDs As New Dictionary(Of String, AccpacCOMAPI.AccpacOrganization)       ' List of all system IOrganizations
    ''' <summary>
    ''' Logging and connection-string helper used by every operation; it is either created here or
    ''' shared with the caller through the second constructor.
    ''' </summary>
    Private ReadOnly _myTools As Tools = Nothing

#Region " Construction and Destruction "

    Public Sub New()
        _myTools = New Tools()
    End Sub

    ''' <summary>
    ''' Lets the caller supply its own Tools instance so that this class logs to the same place as
    ''' the caller.
    ''' </summary>
    Public Sub New(ByRef tools As Tools)
        _myTools = tools
    End Sub

    ''' <summary>
    ''' Returns True only when the session actually opens. An unopened session returns False without
    ''' logging anything, while an exception is logged through LogErrors at Information level and
    ''' also returns False.
    ''' </summary>
    Public Function SignMeOn(ByVal myUserID As String, ByVal myUserPass As String, ByVal myDB As String, ByVal myVersion As String) As Boolean
        Try
            Session = New AccpacCOMAPI.AccpacSession
            ' The session must be initialised with fixed program identifiers and the caller's
            ' version string before Open can be called.
            Session.Init("", "ZX", "ZX1000", myVersion)
            ' Where the installation lacks increased password complexity, the password is sent
            ' upper-cased, so "secret" is opened as "SECRET".
            If AccpacConfig.GetInstance().SupportsIncreasedPasswordComplexity Then
                Session.Open(myUserID, myUserPass, myDB, Now(), 0, "")
            Else
                Session.Open(myUserID, myUserPass.ToUpper(), myDB, Now(), 0, "")
            End If

            If Session.IsOpened Then
                Dim myOrgNum As Integer
                ' Organisations of type 1 or 2 are recorded as companies and type 0 as system
                ' databases; any other type is left out of both dictionaries.
                For myOrgNum = 0 To Session.Organizations.Count - 1
                    Dim myOrg As AccpacCOMAPI.AccpacOrganization = CType(Session.Organizations.ItemByIndex(myOrgNum), AccpacCOMAPI.AccpacOrganization)
                    Select Case myOrg.Type
                        Case 1, 2
                            CompanyOrgIDs.Add(myOrg.DatabaseID, myOrg)
                        Case 0
                            SystemOrgIDs.Add(myOrg.DatabaseID, myOrg)
                    End Select
                Next myOrgNum
                'Open DBLink to company data and system data
                DBLinkCmpR = Session.OpenDBLink(AccpacCOMAPI.tagDBLinkTypeEnum.DBLINK_COMPANY, AccpacCOMAPI.tagDBLinkFlagsEnum.DBLINK_FLG_READONLY)
                ' The read-only link and the read/write link are separate objects on the same
                ' company data, and each is closed separately in SignMeOff.
                DBLinkCmpRW = Session.OpenDBLink(AccpacCOMAPI.tagDBLinkTypeEnum.DBLINK_COMPANY, AccpacCOMAPI.tagDBLinkFlagsEnum.DBLINK_FLG_READWRITE)
                ' When the signed-on database is itself a system database, the system link reuses
                ' the read/write company link instead of opening a second one. SignMeOff compares
                ' these references so that the shared link is closed only once.
                If Not SystemOrgIDs.ContainsKey(Session.CompanyID) Then
                    DBLinkSysRW = Session.OpenDBLink(AccpacCOMAPI.tagDBLinkTypeEnum.DBLINK_SYSTEM, 0)
                Else
                    DBLinkSysRW = DBLinkCmpRW
                End If
                ' The sign-on message is logged only on the success path; failures are reported by
                ' the catch block instead.
                _myTools.LogIt(My.Resources.SIGNON_MESSAGE, EventLogEntryType.Information)
                Return True

            Else
                Return False
            End If

        Catch ex As Exception
            Me.LogErrors(ex.Message, EventLogEntryType.Information)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' A Nothing session counts as already signed off and returns True. Otherwise the links are
    ''' closed before the session. The Finally block drops every reference even when closing throws,
    ''' but the organisation dictionaries are kept.
    ''' </summary>
    Public Function SignMeOff() As Boolean
        If Session Is Nothing Then
            Return True
        End If

        Try
            'Close the Accpac session in Sage 300 ERP. The system link is the read/write company
            'link when signed on to a system database, and a partial sign-on leaves links Nothing.
            DBLinkCmpR?.Close()
            DBLinkCmpRW?.Close()
            If DBLinkSysRW IsNot DBLinkCmpRW Then DBLinkSysRW?.Close()
            Session.Close()

            _myTools.LogIt(My.Resources.SIGNOFF_MESSAGE, EventLogEntryType.Information)
            Return True

        Catch
            ' A failure while closing returns False without logging. The Finally block still
            ' clears the session and link fields afterwards.
            Return False
        Finally
            'Release the memory in the shared library used for Accpac.
            Session = Nothing
            DBLinkCmpR = Nothing
            DBLinkCmpRW = Nothing
            DBLinkSysRW = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Compares the given ID case-insensitively against every organisation in the open session,
    ''' both company and system, so "samltd" matches "SAMLTD". It reads the session directly rather
    ''' than the dictionaries and needs SignMeOn to have opened a session first.
    ''' </summary>
    Public Function DatabaseIDValid(ByVal orgID As String)
        Dim i As Integer

        With Session
            For i = 0 To .Organizations.Count - 1
                If UCase(CType(.Organizations.ItemByIndex(i), AccpacCOMAPI.AccpacOrganization).DatabaseID) = UCase(orgID) Then
                    Return True
                End If
            Next i
        End With
        Return False
    End Function

    ''' <summary>
    ''' Creates the target folder if needed, opens a SQL connection built from the credentials, and
    ''' dumps the database as CSV through Database.Dump. The result is True only when Dump reports
    ''' success. Every failure path stops the timer and logs the elapsed time.
    ''' </summary>
    Public Function FastDumpCompany(ByVal myFolderDir As String, ByVal credentials As Credentials) As Boolean
        ' Check to see if the folder exists if not create it!
        If Not System.IO.Directory.Exists(myFolderDir) Then
            'Create the directory
            Try
                ' If the folder cannot be created, the method logs the exception and a failure
                ' line naming the database, then returns False before any connection is made.
                Directory.CreateDirectory(myFolderDir)
            Catch ex As Exception
                Me.LogErrors(ex.Message, EventLogEntryType.Error)
                _myTools.LogIt(String.Format(My.Resources.ERROR_DBLOAD_FAILED, credentials.Database), EventLogEntryType.Error)
                Return False
            End Try
        End If

        ' TRY to dump requested data files:
        Dim myConnectionString As String = _myTools.BuildConnectionString(credentials.ServerName, credentials.UserID, credentials.ClearPassword, credentials.Database)
        Dim myConn As New SqlConnection(myConnectionString)
        Dim myTimer As New Stopwatch()
        myTimer.Start()

        Try
            _myTools.LogIt(String.Format(My.Resources.MSG_FAST_DBDUMP_STARTED, credentials.Database), EventLogEntryType.Information)
            myConn.Open()
            ' A database that does not look like an Accpac database is logged as an error here,
            ' but the dump still goes ahead.
            If Not Datadict.IsAccpacDatabase(myConn) Then
                _myTools.LogIt(String.Format(My.Resources.ERROR_NOT_ACCPAC_DB, credentials.Database), EventLogEntryType.Error)
            End If
            Dim myDB As New Database()

            ' The dump is written under myFolderDir for credentials.OrgID; FastLoadCompany later
            ' expects this layout when it restores.
            If Not myDB.Dump(myConn, String.Format(My.Resources.FAST_DBDUMP_METER_TITLE, credentials.Database), credentials.Database, myFolderDir, credentials.OrgID, LansaTra.DBToolsLib.Dataset.DataFormat.CSV) Then
                myTimer.Stop()
                _myTools.LogIt(String.Format(My.Resources.ERROR_FAST_DBDUMP_FAILED, credentials.Database, _myTools.ElapsedTime(myTimer)), EventLogEntryType.Error)
                Return False
            Else
                myTimer.Stop()
                _myTools.LogIt(String.Format(My.Resources.MSG_FAST_DBDUMP_COMPLETED, credentials.Database, _myTools.ElapsedTime(myTimer)), EventLogEntryType.Information)
            End If
            Return True
        Catch ex As Exception
            myTimer.Stop()
            Me.LogErrors(ex.Message, EventLogEntryType.Error)
            _myTools.LogIt(String.Format(My.Resources.ERROR_FAST_DBDUMP_FAILED, credentials.Database, _myTools.ElapsedTime(myTimer)), EventLogEntryType.Error)
            Return False
        Finally
            ' Runs on every path. It closes and disposes the connection, then clears all pools so
            ' that no pooled connection stays open on the database after the dump.
            If myConn IsNot Nothing Then
                myConn.Close()
                myConn.Dispose()
            End If
            SqlConnection.ClearAllPools()
        End Try
    End Function

    ''' <summary>
    ''' Looks in the company dictionary first and then the system one, and returns Nothing when the
    ''' ID is in neither. Dictionary lookups are case-sensitive, unlike DatabaseIDValid.
    ''' </summary>
    Private Function GetOrg(ByVal sOrgId As String) As AccpacCOMAPI.AccpacOrganization
        If CompanyOrgIDs.ContainsKey(sOrgId) Then
            Return CompanyOrgIDs(sOrgId)
        ElseIf SystemOrgIDs.ContainsKey(sOrgId) Then
            Return SystemOrgIDs(sOrgId)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Loads a dump into the credentials' database over SQL. When OrgID equals OrgIDRestoreAs, it
    ''' loads straight away once the database passes the Accpac check. Restoring under a different
    ''' ID first checks that the target organisation exists and has the same kind (company or
    ''' system) as the dumped data.
    ''' </summary>
    Public Function FastLoadCompany(ByVal myFolderDir As String, ByVal credentials As Credentials) As Boolean

        Dim myConnectionString As String = _myTools.BuildConnectionString(credentials.ServerName, credentials.UserID, credentials.ClearPassword, credentials.Database)
        Dim myConn As New SqlConnection(myConnectionString)
        Dim myTimer As New Stopwatch()
        myTimer.Start()

        Try
            _myTools.LogIt(String.Format(My.Resources.MSG_FAST_DBLOAD_STARTED, credentials.Database, myFolderDir), EventLogEntryType.Information)
            myConn.Open()
            If Not Datadict.IsAccpacDatabase(myConn) Then
                _myTools.LogIt(String.Format(My.Resources.ERROR_NOT_ACCPAC_DB, credentials.Database), EventLogEntryType.Error)
                ' Unlike the dump, a load into a database that fails the Accpac check is refused.
                Return False
            End If

            ' Restoring under another ID needs a dictionary file and a data folder, both named
            ' after the source ID. For example, restoring SAMLTD as SAMINC from folder "dump"
            ' requires dump\SAMLTD.DCT and the folder dump\SAMLTD, and SAMINC must appear in one
            ' of the dictionaries.
            If credentials.OrgID <> credentials.OrgIDRestoreAs Then
                Dim myOrg As AccpacCOMAPI.AccpacOrganization = GetOrg(credentials.OrgIDRestoreAs)
                If myOrg Is Nothing Then
                    _myTools.LogIt("    " & String.Format("Database ID {0} does not exist in Sage 300 Database Setup. {1} not restored.", credentials.OrgIDRestoreAs, credentials.OrgID), EventLogEntryType.Error)
                    Return False
                End If

                Dim myDictFilePath As String = Path.Combine(myFolderDir, credentials.OrgID & ".DCT")
                If File.Exists(myDictFilePath) Then
                    Dim mySourceFolder As String = Path.Combine(myFolderDir, credentials.OrgID)
                    If Not Directory.Exists(mySourceFolder) Then
                        _myTools.LogIt("    " & String.Format("Dump directory {0} does not exist. {1} not restored.", mySourceFolder, credentials.OrgID), EventLogEntryType.Error)
                        Return False
                    End If
                    Dim myDataSet As New LansaTra.DBToolsLib.Dataset(myFolderDir, credentials.OrgID)
                    Dim IsCompany As Boolean = False
                    Dim IsCompDB As Boolean = False
                    ' A CSCOM table marks the dump as a company database and a CSSEC table as a
                    ' system database. CSCOM is tested first, so a dump holding both counts as a
                    ' company. A dump with neither is loaded without a type check.
                    If myDataSet.getTable("CSCOM") IsNot Nothing Then
                        IsCompany = True
                        IsCompDB = False
                    ElseIf myDataSet.getTable("CSSEC") IsNot Nothing Then
                        IsCompany = False
                        IsCompDB = True
                    End If
                    If IsCompany = False And IsCompDB = False Then
                        ' Cannot be sure it is a company or system database. Do not ask for confirmation and simply load.
                    ElseIf IsCompany = True Then
                        ' This database is a company database. Check the existing setting.
                        If myOrg.Type = AccpacCOMAPI.tagOrganizationTypeEnum.TYPE_COMPANY Then
                            ' The existing setting is consistent with the data being restored. Load the data.
                        Else
                            ' Error message and return.
                            _myTools.LogIt("    " & String.Format("Database ID {0} is defined as a System Database in Sage 300 Database Setup. You cannot restore a Company Database into a System Database. {1} not restored.", myOrg.DatabaseID, credentials.OrgID), EventLogEntryType.Error)
                            Return False
                        End If
                    Else
                        ' This database is a system database. Check the existing setting.
                        If myOrg.Type = AccpacCOMAPI.tagOrganizationTypeEnum.TYPE_SYSTEM Then
                            ' The existing setting is consistent with the data being restored. Load the data.
                        Else
                            ' Error message and return.
                            _myTools.LogIt("    " & String.Format("Database ID {0} is defined as a Company Database in Sage 300 Database Setup. You cannot restore a System Database into a Company Database. {1} not restored.", myOrg.DatabaseID, credentials.OrgID), EventLogEntryType.Error)
                            Return False
                        End If
                    End If
                Else
                    _myTools.LogIt("    " & String.Format("    Dictionary file {0} does not exist. {1} not restored.", myDictFilePath, credentials.OrgID), EventLogEntryType.Error)
                    Return False
                End If

                ' Reached only when the type checks pass; it records the source and target IDs
                ' before the common load below.
                _myTools.LogIt("    " & String.Format(My.Resources.MSG_RESTORE_ORGID_AS, credentials.OrgID, credentials.OrgIDRestoreAs), EventLogEntryType.Information)
            End If

            Dim myDB As New Database()
            ' Load takes both the source ID and the target ID, so the same call serves plain
            ' restores and restore-as.
            If Not myDB.Load(myConn, String.Format(My.Resources.FAST_DBLOAD_METER_TITLE, credentials.Database), credentials.Database, myFolderDir, credentials.OrgID, credentials.OrgIDRestoreAs, 0) Then
                myTimer.Stop()
                _myTools.LogIt(String.Format(My.Resources.ERROR_FAST_DBLOAD_FAILED, credentials.Database, _myTools.ElapsedTime(myTimer)), EventLogEntryType.Error)
                Return False
            Else
                myTimer.Stop()
                _myTools.LogIt(String.Format(My.Resources.MSG_FAST_DBLOAD_COMPLETED, credentials.Database, _myTools.ElapsedTime(myTimer)), EventLogEntryType.Information)
            End If
            Return True
        Catch ex As Exception
            myTimer.Stop()
            Me.LogErrors(ex.Message, EventLogEntryType.Error)
            _myTools.LogIt(String.Format(My.Resources.ERROR_FAST_DBLOAD_FAILED, credentials.Database, _myTools.ElapsedTime(myTimer)), EventLogEntryType.Error)
            Return False
        Finally
            ' Runs on every path, including the early returns. The connection is disposed and the
            ' pools are cleared so that the restored database is not held open by pooled
            ' connections.
            If myConn IsNot Nothing Then
                myConn.Close()
                myConn.Dispose()
            End If

            SqlConnection.ClearAllPools()
        End Try

    End Function

    ''' <summary>
    ''' With fast DB tools credentials the company is dumped straight through SQL; otherwise by Sage
    ''' 300's own Database Dump of the organisation, which writes the same layout.
    ''' </summary>
    Public Function DumpCompany(ByVal myFolderDir As String, ByVal orgID As String, ByVal credentials As Credentials) As Boolean
        ' With a server name, the orgID argument is ignored and the fast route dumps
        ' credentials.OrgID instead.
        If credentials.ServerName <> String.Empty Then
            Return FastDumpCompany(myFolderDir, credentials)
        End If
        Dim myTimer As Stopwatch = Stopwatch.StartNew()
        Try
            _myTools.LogIt(String.Format(My.Resources.MSG_DBDUMP_STARTED, orgID), EventLogEntryType.Information)
            ' CreateDirectory does nothing when the folder already exists, so no separate
            ' existence check is needed on this route.
            Directory.CreateDirectory(myFolderDir)
            ' Needs an open session from SignMeOn; any exception, including one from a missing
            ' session, is logged and returns False.
            Session.DumpDatabase(orgID, myFolderDir)
            myTimer.Stop()
            _myTools.LogIt(String.Format(My.Resources.MSG_DBDUMP_COMPLETED, orgID, _myTools.ElapsedTime(myTimer)), EventLogEntryType.Information)
            Return True
        Catch ex As Exception
            myTimer.Stop()
            Me.LogErrors(ex.Message, EventLogEntryType.Error)
            _myTools.LogIt(String.Format(My.Resources.ERROR_DBDUMP_FAILED, orgID, _myTools.ElapsedTime(myTimer)), EventLogEntryType.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The mirror of DumpCompany: with fast DB tools credentials FastLoadCompany (restore-as
    ''' included); otherwise Sage 300's own Database Load of the company's dataset into the
    ''' organisation it is restored as.
    ''' </summary>
    Public Function LoadCompany(ByVal myFolderDir As String, ByVal orgID As String, ByVal credentials As Credentials) As Boolean
        ' As in DumpCompany, the fast route works from credentials.OrgID and ignores the orgID
        ' argument.
        If credentials.ServerName <> String.Empty Then
            Return FastLoadCompany(myFolderDir, credentials)
        End If
        Dim myTimer As Stopwatch = Stopwatch.StartNew()
        Try
            _myTools.LogIt(String.Format(My.Resources.MSG_DBLOAD_STARTED, orgID, credentials.OrgIDRestoreAs), EventLogEntryType.Information)
            ' The session route loads orgID into credentials.OrgIDRestoreAs directly, without the
            ' dictionary-file and company/system checks that the fast route applies.
            Session.LoadDatabase(orgID, credentials.OrgIDRestoreAs, myFolderDir)
            myTimer.Stop()
            _myTools.LogIt(String.Format(My.Resources.MSG_DBLOAD_COMPLETED, orgID, _myTools.ElapsedTime(myTimer)), EventLogEntryType.Information)
            Return True
        Catch ex As Exception
            myTimer.Stop()
            Me.LogErrors(ex.Message, EventLogEntryType.Error)
            _myTools.LogIt(String.Format(My.Resources.ERROR_SAGE_DBLOAD_FAILED, orgID, _myTools.ElapsedTime(myTimer)), EventLogEntryType.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The data integrity checks on the signed-on company's database: through its fast check
    ''' credentials when saved, else through the connection Sage 300's Database Setup gives the
    ''' organisation. The check file holds "E:" lines for errors and "W:" lines for warnings.
    ''' </summary>
    Public Function DataIntegrity(ByVal clean As Boolean, ByVal credentials As Credentials, ByVal callback As Func(Of TestEvent, Boolean), ByVal testResults As TestResults) As Boolean
        ' With a server name, the whole check is handed to Tools.FastDataIntegrity using the saved
        ' credentials.
        If credentials.ServerName <> String.Empty Then
            Return _myTools.FastDataIntegrity(clean, credentials, callback, testResults)
        End If
        ' The organisation is looked up by the session's CompanyID. Its server, sign-on ID,
        ' password and database name make up the connection string, and its DatabaseID labels the
        ' results.
        Dim myOrg As AccpacCOMAPI.AccpacOrganization = GetOrg(Session.CompanyID)
        Return _myTools.DataIntegrity(_myTools.BuildConnectionString(myOrg.ServerName, myOrg.SignonID, myOrg.Password, myOrg.DatabaseName), myOrg.DatabaseID, clean, callback, testResults)
    End Function

#End Region        'Construction and Destruction 

#Region " Other Stuff "

    ''' <summary>
    ''' Maps two-letter module codes to display names. Any code not listed comes back unchanged, so
    ''' "ZZ" returns "ZZ".
    ''' </summary>
    Private Shared Function ModuleName(ByVal myModID As String) As String
        Select Case myModID
            Case "GP"
                Return "G/L Subledger Services"
            Case "AP"
                Return "Accounts Payable"
            Case "AR"
                Return "Accounts Receivable"
            Case "AS"
                Return "Administrative Services"
            Case "BK"
                Return "Bank Services"
            Case "CP"
                Return "Canadian Payroll"
            Case "CS"
                Return "Common Services"
            Case "GL"
                Return "General Ledger"
            Case "IC"
                Return "Inventory Control"
            Case "LT"
                Return "Lot Tracking"
            Case "OE"
                Return "Order Entry"
            Case "PM"
                Return "Project and Job Costing"
            Case "PO"
                Return "Purchase Orders"
            Case "SN"
                Return "Serialized Inventory"
            Case "TX"
                Return "Tax Services"
            Case "XL"
                Return "Fabrikam Productivity Tools"
            Case "XK"
                Return "Fabrikam Mark-To-Market Accounting"
            Case Else
                Return myModID
        End Select
    End Function

    ''' <summary>
    ''' Session errors take priority over the message. When any exist, each one is logged at the
    ''' given level and the list is cleared so that the same errors are not reported again. The
    ''' message is logged only when there are no session errors, and a Nothing message logs nothing.
    ''' Because it reads Session.Errors, it expects a session object to exist.
    ''' </summary>
    Private Sub LogErrors(ByVal message As String, ByVal level As EventLogEntryType)
        ' Log the session errors, or else the given message...
        If Session.Errors.Count > 0 Then
            Dim i As Integer

            For i = 0 To Session.Errors.Count - 1
                _myTools.LogIt(Session.Errors.Item(i).ToString, level)
            Next i

            Session.Errors.Clear()

        ElseIf message IsNot Nothing Then
            _myTools.LogIt(message, level)
        End If
    End Sub

    ''' <summary>
    ''' Unlike LogErrors, this picks the log level per error from its priority and never takes a
    ''' fallback message; the error list is cleared once all errors are logged.
    ''' </summary>
    Private Sub CheckLogErrors()
        Dim errMessage As String
        Dim errPriority As AccpacCOMAPI.tagErrorPriority
        Dim sender As String
        Dim idTableOrFunc As String
        Dim debugInfo As String
        Dim idError As String
        Dim i As Integer

        For i = 0 To Session.Errors.Count - 1
            ' Each output variable is reset before Get fills it by reference for the current error
            ' index.
            errMessage = Nothing
            sender = Nothing
            idTableOrFunc = Nothing
            debugInfo = Nothing
            idError = Nothing

            Session.Errors.Get(i, errMessage, errPriority, sender, idTableOrFunc, debugInfo, idError)

            Select Case errPriority
                ' Error, internal and overflow priorities are logged as errors; every other
                ' priority, such as a warning, is logged as Information.
                Case AccpacCOMAPI.tagErrorPriority.ERR_PRI_ERROR, AccpacCOMAPI.tagErrorPriority.ERR_PRI_INTERNAL, AccpacCOMAPI.tagErrorPriority.ERR_PRI_OVERFLOW
                    _myTools.LogIt(errMessage, EventLogEntryType.Error)
                Case Else
                    _myTools.LogIt(errMessage, EventLogEntryType.Information)
            End Select
        Next i

        Session.Errors.Clear()
    End Sub
#End Region        'Other Stuff

End Class
