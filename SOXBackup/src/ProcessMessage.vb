' Carries the details of one job run as read/write properties with defaults: identifiers, job
' type, status, server and job names, start and end times, FTP connection settings and two lists
' of organisation IDs. The XmlArrayItem attributes control how XmlSerializer writes the two lists,
' and each other public property is written as an element of the same name.
Imports System.Xml.Serialization
<System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
Public Class ProcessMessage

    ''' <summary>
    ''' Both lists start empty rather than Nothing, so callers can Add to them at once, though the
    ''' setters still accept Nothing.
    ''' </summary>
    Private _orgIDs As List(Of String) = New List(Of String)
    Private _iCheckOrgIDs As List(Of String) = New List(Of String)
    Private _id As String = String.Empty
    ''' <summary>
    ''' JobType reads Backup until a caller assigns another value.
    ''' </summary>
    Private _type As String = "Backup"
    Private _status As String = String.Empty
    Private _version As String = String.Empty
    ''' <summary>
    ''' The server name, job name and FTP fields have no initial value, so they are Nothing until
    ''' set.
    ''' </summary>
    Private _serverName As String
    Private _jobName As String
    ''' <summary>
    ''' Both times default to the UTC time of construction, so an end time that is never set stays
    ''' close to the start time instead of DateTime.MinValue.
    ''' </summary>
    Private _timeStart As DateTime = DateTime.UtcNow
    Private _timeEnd As DateTime = DateTime.UtcNow
    Private _ftpuser As String
    Private _ftppassword As String
    Private _ftpurl As String

    Public Property Id() As String
        Get
            Return _id
        End Get
        Set(value As String)
            _id = value
        End Set
    End Property

    Public Property JobType() As String
        Get
            Return _type
        End Get
        Set(value As String)
            _type = value
        End Set
    End Property

    Public Property status() As String
        Get
            Return _status
        End Get
        Set(value As String)
            _status = value
        End Set
    End Property

    Public Property version() As String
        Get
            Return _version
        End Get
        Set(value As String)
            _version = value
        End Set
    End Property

    Public Property servername() As String
        Get
            Return _serverName
        End Get
        Set(value As String)
            _serverName = value
        End Set
    End Property

    Public Property jobname() As String
        Get
            Return _jobName
        End Get
        Set(value As String)
            _jobName = value
        End Set
    End Property

    Public Property timestart() As DateTime
        Get
            Return _timeStart
        End Get
        Set(value As DateTime)
            _timeStart = value
        End Set
    End Property

    Public Property timeend() As DateTime
        Get
            Return _timeEnd
        End Get
        Set(value As DateTime)
            _timeEnd = value
        End Set
    End Property

    Public Property ftpuser() As String
        Get
            Return _ftpuser
        End Get
        Set(value As String)
            _ftpuser = value
        End Set
    End Property

    Public Property ftppassword() As String
        Get
            Return _ftppassword
        End Get
        Set(value As String)
            _ftppassword = value
        End Set
    End Property

    Public Property ftpurl() As String
        Get
            Return _ftpurl
        End Get
        Set(value As String)
            _ftpurl = value
        End Set
    End Property

    ''' <summary>
    ''' XmlSerializer writes each entry as an orgid element inside an orgids element.
    ''' </summary>
    <XmlArrayItem(ElementName:="orgid")>
    Public Property orgids() As List(Of String)
        Get
            Return _orgIDs
        End Get
        Set(value As List(Of String))
            _orgIDs = value
        End Set
    End Property

    ''' <summary>
    ''' This list uses the same orgid item name as orgids, and the two stay apart in XML because
    ''' each sits inside its own wrapper element.
    ''' </summary>
    <XmlArrayItem(ElementName:="orgid")>
    Public Property icheckorgids() As List(Of String)
        Get
            Return _iCheckOrgIDs
        End Get
        Set(value As List(Of String))
            _iCheckOrgIDs = value
        End Set
    End Property

End Class
