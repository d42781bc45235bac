Option Strict On
Option Explicit On

Imports LansaTra.DBTestLib
Imports Microsoft.Win32.TaskScheduler
Imports Chilkat
Imports System.Data.SqlClient
Imports DBToolsLib
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
Imports System.Security.Cryptography
Imports LansaTra.AccpacAPI
Imports System.IO.Compression
Imports System.ComponentModel
Imports LansaTra.DBTestLib.Db

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSetup
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents chkUseFastDbCheck As CheckBox
    Friend WithEvents lblIntegrityDB As Label
    Friend WithEvents btnIntegrityCompany_Add As Button
    Friend WithEvents btnIntegrityCompany_Remove As Button
    Friend WithEvents chkKeepDownloadFiles As CheckBox
    Friend WithEvents ArchiveToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents cboAccpacDBRestoreAs As ComboBox
    Friend WithEvents lblAccpacRestoreAsDB As Label
    Friend WithEvents btnStartTaskScheduler As Button
    Friend WithEvents btnCreateScheduledTask As Button
    Friend WithEvents lblIntegrityLogs As Label
    Friend WithEvents lblDaysToKeepIntegirtyLogs As Label
    Friend WithEvents txtDaysToKeepIntegirtyLogs As TextBox
    Friend WithEvents chkFtpEnableSSL As CheckBox
    Friend WithEvents lblFtpProtocol As Label
    Friend WithEvents cboFtpProtocol As ComboBox
    Friend WithEvents chkMailZipAttachedFiles As CheckBox

    ''' <summary>
    ''' A Const is fixed when the code is compiled, so a different grace period takes effect only
    ''' after a rebuild.
    ''' </summary>
    Const LicenseGracePeriod As Integer = 30 ' # of days grace when license expires
    Const DecompressMenuItemPrefix = "Decompress_"
    Const YourCompanyEmail As String = "emailto@yourcompany.com"
    Dim _mySettings As SOXBackupSettings
    Dim _licenseInformation As LicenseInformation
    Dim _attachments As List(Of String)
    Private _serverNames As List(Of String)
    Private _meter As Meter
    Dim _orgs As AccpacOrgs

    Private Sub frmSetup_Load(sender As Object, e As EventArgs) Handles Me.Load
        _licenseInformation = New LicenseInformation
        _licenseInformation.Load()
        UpdateForm()
    End Sub

    ''' <summary>
    ''' An unattended start runs the job and closes. An interactive start offers the licence dialog
    ''' when the licence is not valid; the window stays usable either way.
    ''' </summary>
    Private Sub frmSetup_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If Not Interactive() Then
            Process()
            Close()
        ElseIf Not CBool(LicenseValid()) Then
            ShowLicense()
        End If
    End Sub

    Private Sub ShowLicense()
        Dim myLicense As New License(_licenseInformation, _mySettings.ProductName, _mySettings.ProductTitle, _mySettings.UrlLatestFeatures)
        If myLicense.ShowDialog(Me) = DialogResult.OK Then
            _licenseInformation.Save()
            UpdateForm()
        End If
    End Sub

    Private Shared Function Interactive() As Boolean
        Return SOXBackupSettings.Interactive
    End Function

    Private Property AccpacIsLoaded As Boolean
        Get
            Return _bAccpacApiLoaded
        End Get
        Set(value As Boolean)
            _bAccpacApiLoaded = value
        End Set
    End Property

    Private Property FastDbLoadCredentials As List(Of Credentials)
        Get
            Return _dFastDbLoadCredentials.Values.ToList()
        End Get
        Set(value As List(Of Credentials))
            _dFastDbLoadCredentials = value.ToDictionary(Function(c) c.OrgID)
        End Set
    End Property

    Private Property FastDbCheckCredentials As List(Of Credentials)
        Get
            Return _dFastDbCheckCredentials.Values.ToList()
        End Get
        Set(value As List(Of Credentials))
            _dFastDbCheckCredentials = value.ToDictionary(Function(c) c.OrgID)
        End Set
    End Property

    Private Property MssqlServerDatabases As List(Of MSSQLDatabase)
        Get
            Return _dMssqlDatabases.Values.ToList()
        End Get
        Set(value As List(Of MSSQLDatabase))
            _dMssqlDatabases = value.ToDictionary(Function(d) d.Key)
        End Set
    End Property

    ''' <summary>
    ''' The company's saved credentials, or empty ones (no server) when none are saved.
    ''' </summary>
    Private Function GetFastDbLoadCredentials(sOrgId As String) As Credentials
        If _dFastDbLoadCredentials.ContainsKey(sOrgId) Then
            Return _dFastDbLoadCredentials(sOrgId)
        End If
        Return New Credentials With {.OrgID = sOrgId}
    End Function

    Private Function GetFastDbCheckCredentials(sOrgId As String) As Credentials
        If _dFastDbCheckCredentials.ContainsKey(sOrgId) Then
            Return _dFastDbCheckCredentials(sOrgId)
        End If
        Return New Credentials With {.OrgID = sOrgId}
    End Function

    Private Sub SetFastDbLoadCredentials(credentials As Credentials)
        _dFastDbLoadCredentials(credentials.OrgID) = credentials
    End Sub

    Private Sub RemoveFastDbLoadCredentials(sOrgId As String)
        _dFastDbLoadCredentials.Remove(sOrgId)
    End Sub

    Private Sub SetFastDbCheckCredentials(credentials As Credentials)
        _dFastDbCheckCredentials(credentials.OrgID) = credentials
    End Sub

    Private Sub RemoveFastDbCheckCredentials(sOrgId As String)
        _dFastDbCheckCredentials.Remove(sOrgId)
    End Sub

    Private Function GetMssqlServerDatabase(sKey As String) As MSSQLDatabase
        If _dMssqlDatabases.ContainsKey(sKey) Then
            Return _dMssqlDatabases(sKey)
        End If
        Return New MSSQLDatabase
    End Function

    Private Sub RemoveTab(tab As TabPage)
        If TabConfig.TabPages.Contains(tab) Then
            TabConfig.TabPages.Remove(tab)
        End If
    End Sub

    ''' <summary>
    ''' Puts the tab back just before beforeTab.
    ''' </summary>
    Private Sub AddTab(tab As TabPage, beforeTab As TabPage)
        If Not TabConfig.TabPages.Contains(tab) Then
            TabConfig.TabPages.Insert(TabConfig.TabPages.IndexOf(beforeTab), tab)
        End If
    End Sub

    ''' <summary>
    ''' Runs the job in the chosen mode, behind the licence check.
    ''' </summary>
    Private Sub Process()
        _attachments = New List(Of String)
        If Not CBool(LicenseValid()) Then
            Return
        End If
        Throw New NotImplementedException("issue 7")
    End Sub

    ''' <summary>
    ''' Picks how CheckDataIntegrity checks a company: signed on to it through Sage 300, or by the
    ''' fast check straight on its database.
    ''' </summary>
    Private ReadOnly Property LoginToAccpacToCheckIntegrity As Boolean
        Get
            Return My.Settings.LoginToAccpacToCheckIntegrity
        End Get
    End Property

    ''' <summary>
    ''' While a run goes on, only Cancel can be used.
    ''' </summary>
    Private Sub DisableControls()
        _mySettings.Canceled = False
        TabConfig.Enabled = False
        MenuStrip1.Enabled = False
        btnProcess.Enabled = False
        btnClose.Enabled = False
        btnCreateScheduledTask.Enabled = False
        btnStartTaskScheduler.Enabled = False
        btnCancel.Enabled = True
        btnCancel.Visible = True
    End Sub

    Private Sub EnableControls()
        TabConfig.Enabled = True
        MenuStrip1.Enabled = True
        btnProcess.Enabled = True
        btnClose.Enabled = True
        btnCreateScheduledTask.Enabled = True
        btnStartTaskScheduler.Enabled = True
        btnCancel.Visible = False
    End Sub

    Private Sub LogLicense()
        Throw New NotImplementedException("issue 7")
    End Sub

    Private Function MapDrive(sDrive As String, sFolder As String) As Boolean
        Throw New NotImplementedException("issue 7")
    End Function

    Private Function RetryDeleteFile(sFileName As String) As Boolean
        Throw New NotImplementedException("issue 7")
    End Function

    Private Sub RemoveArchiveDirectories()
        Throw New NotImplementedException("issue 7")
    End Sub

    Private Sub RemoveIntegrityCheckFiles()
        Throw New NotImplementedException("issue 7")
    End Sub

    Private Sub LogArchiveContents()
        Throw New NotImplementedException("issue 7")
    End Sub

    Private Delegate Function ResultProvider(Of T)() As T

    Private Function ShowDBLookupError(ex As Exception) As DialogResult
        Return MessageBox.Show(ex.Message, _mySettings.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Function

    Private ReadOnly Property ServerNames As List(Of String)
        Get
            Throw New NotImplementedException("issue 6")
        End Get
    End Property

    Private Function Databases(sServer As String, sLogin As String, sPassword As String) As List(Of String)
        Throw New NotImplementedException("issue 6")
    End Function

    Private Function SqldbCredentialsValid(bDatabaseRequired As Boolean) As Boolean
        Throw New NotImplementedException("issue 6")
    End Function
End Class
