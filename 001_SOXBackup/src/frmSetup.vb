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
End Class
