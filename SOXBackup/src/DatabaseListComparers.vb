' Gives Credentials and MSSQLDatabase value equality for use by generic collections, and models
' one SQL Server database entry whose setters track edits. Each comparer checks reference identity
' and Nothing first, then compares the string fields with VB's = operator, and hashes by XORing
' the fields' hash codes, with Nothing counted as 0. MSSQLDatabase keeps its password only as the
' bytes returned by its TripleDES helper. Both comparers read ClearPassword, so every Equals or
' GetHashCode call on them decrypts.
Imports System.Collections.Generic

Public Class CredentialsComparer
    Implements IEqualityComparer(Of Credentials)

    Public Function Equals(x As Credentials, y As Credentials) As Boolean Implements IEqualityComparer(Of Credentials).Equals
        ' The same reference, including both being Nothing, is equal; testing this before the
        ' Nothing check makes two Nothing arguments return True.
        If x Is y Then Return True
        If x Is Nothing OrElse y Is Nothing Then Return False

        ' All five fields must match, and passwords are compared as decrypted text through
        ' ClearPassword rather than as stored bytes.
        Return (x.OrgID = y.OrgID) AndAlso (x.ServerName = y.ServerName) AndAlso (x.UserID = y.UserID) AndAlso (x.ClearPassword = y.ClearPassword) AndAlso (x.Database = y.Database)
    End Function

    Public Function GetHashCode(credential As Credentials) As Integer Implements IEqualityComparer(Of Credentials).GetHashCode
        ' Nothing hashes to 0, which fits Equals, where Nothing equals only Nothing.
        If credential Is Nothing Then Return 0

        Dim hOrgID = If(credential.OrgID Is Nothing, 0, credential.OrgID.GetHashCode())
        Dim hServerName = If(credential.ServerName Is Nothing, 0, credential.ServerName.GetHashCode())
        Dim hUserID = If(credential.UserID Is Nothing, 0, credential.UserID.GetHashCode())
        Dim hClearPassword = If(credential.ClearPassword Is Nothing, 0, credential.ClearPassword.GetHashCode())
        Dim hDatabase = If(credential.Database Is Nothing, 0, credential.Database.GetHashCode())

        ' XOR ignores field order, so swapping values between two fields gives the same hash;
        ' Equals still tells such entries apart.
        Return hOrgID Xor hServerName Xor hUserID Xor hClearPassword Xor hDatabase
    End Function

End Class

Public Class MSSQLDatabaseComparer
    Implements IEqualityComparer(Of MSSQLDatabase)

    Public Function Equals(x As MSSQLDatabase, y As MSSQLDatabase) As Boolean Implements IEqualityComparer(Of MSSQLDatabase).Equals
        If x Is y Then Return True
        If x Is Nothing OrElse y Is Nothing Then Return False

        ' Seven fields must match, including FileDevice and FilePath, whose setters do not mark
        ' the entry as changed.
        Return (x.Name = y.Name) AndAlso (x.ServerName = y.ServerName) AndAlso (x.UserID = y.UserID) AndAlso (x.ClearPassword = y.ClearPassword) AndAlso (x.Database = y.Database) AndAlso (x.FileDevice = y.FileDevice) AndAlso (x.FilePath = y.FilePath)
    End Function

    Public Function GetHashCode(database As MSSQLDatabase) As Integer Implements IEqualityComparer(Of MSSQLDatabase).GetHashCode
        If database Is Nothing Then Return 0

        Dim hName = If(database.Name Is Nothing, 0, database.Name.GetHashCode())
        Dim hServerName = If(database.ServerName Is Nothing, 0, database.ServerName.GetHashCode())
        Dim hUserID = If(database.UserID Is Nothing, 0, database.UserID.GetHashCode())
        Dim hClearPassword = If(database.ClearPassword Is Nothing, 0, database.ClearPassword.GetHashCode())
        Dim hDatabase = If(database.Database Is Nothing, 0, database.Database.GetHashCode())
        Dim hFileDevice = If(database.FileDevice Is Nothing, 0, database.FileDevice.GetHashCode())
        Dim hFilePath = If(database.FilePath Is Nothing, 0, database.FilePath.GetHashCode())

        ' The same XOR scheme as the credentials hash, over all seven compared fields.
        Return hName Xor hServerName Xor hUserID Xor hClearPassword Xor hDatabase Xor hFileDevice Xor hFilePath
    End Function

End Class

''' <summary>
''' One database entry with its connection details and file target; Name, ServerName, UserID and
''' ClearPassword edits raise Changed until ClearChanged is called.
''' </summary>
<Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
Public Class MSSQLDatabase
    Private _mstrName As String = String.Empty
    Private _mstrServerName As String = String.Empty
    Private _mstrUserID As String = String.Empty
    ''' <summary>
    ''' Only the output of _myTripleDES.Encrypt is kept here; it stays Nothing until a password is
    ''' assigned.
    ''' </summary>
    Private _mbPassword() As Byte
    Private _mstrDatabase As String = String.Empty
    Private _mstrFileDevice As String = String.Empty
    Private _mstrFilePath As String = String.Empty
    ''' <summary>
    ''' One helper per instance serves both directions of ClearPassword.
    ''' </summary>
    Private ReadOnly _myTripleDES As New TripleDES
    Private _mbChanged As Boolean

    Public Sub New()
        Name = String.Empty
        ServerName = String.Empty
        UserID = String.Empty
        ClearPassword = String.Empty
        Database = String.Empty

        ' Reset after the setters above, so a newly built entry reports unchanged; the
        ' ClearPassword assignment also leaves _mbPassword holding Encrypt of an empty string.
        _mbChanged = False
    End Sub

    Public Sub ClearChanged()
        _mbChanged = False
    End Sub

    <Xml.Serialization.XmlIgnoreAttribute()>
    Public Property Changed() As Boolean
        Set(ByVal bValue As Boolean)
            '## Ignore SET if already TRUE
            '   Once changed, always changed - until explicit cleared
            If Not (_mbChanged) Then
                ' Only a False to True change takes effect, so a later setter given an unchanged
                ' value cannot undo an earlier edit.
                _mbChanged = bValue
            End If
        End Set
        Get
            Return _mbChanged
        End Get
    End Property

    Public Property Name() As String
        Set(ByVal value As String)
            ' Compared before storing, so assigning the current value leaves Changed as it was.
            Changed = (value <> _mstrName)
            _mstrName = value
        End Set
        Get
            Return _mstrName
        End Get
    End Property

    Public Property ServerName() As String
        Set(ByVal value As String)
            Changed = (value <> _mstrServerName)
            _mstrServerName = value
        End Set
        Get
            Return _mstrServerName
        End Get
    End Property

    Public Property UserID() As String
        Set(ByVal value As String)
            Changed = (value <> _mstrUserID)
            _mstrUserID = value
        End Set
        Get
            Return _mstrUserID
        End Get
    End Property

    <Xml.Serialization.XmlIgnoreAttribute()>
    Public Property ClearPassword() As String
        Set(ByVal value As String)
            ' Reads the getter, so the old password is decrypted for the comparison before the new
            ' value is encrypted.
            Changed = (value <> ClearPassword)

            _mbPassword = _myTripleDES.Encrypt(value)
        End Set
        Get
            If (_mbPassword IsNot Nothing) Then
                Return _myTripleDES.Decrypt(_mbPassword)
            Else
                Return String.Empty
            End If
        End Get
    End Property

    Public Property Password() As Byte()
        Set(ByVal value As Byte())
            ' Takes raw bytes without touching Changed; XmlSerializer writes and reads this
            ' member, since ClearPassword is excluded.
            _mbPassword = value
        End Set
        Get
            Return _mbPassword
        End Get
    End Property

    Public Property Database() As String
        Set(ByVal value As String)
            ' Database, FileDevice and FilePath setters do not affect Changed.
            _mstrDatabase = value
        End Set
        Get
            Return _mstrDatabase
        End Get
    End Property

    Public Property FileDevice() As String
        Set(ByVal value As String)
            _mstrFileDevice = value
        End Set
        Get
            Return _mstrFileDevice
        End Get
    End Property

    Public Property FilePath() As String
        Set(ByVal value As String)
            _mstrFilePath = value
        End Set
        Get
            Return _mstrFilePath
        End Get
    End Property

    <Xml.Serialization.XmlIgnoreAttribute()>
    Public ReadOnly Property Key() As String
        Get
            ' Trim removes leading and trailing spaces only; for example " master " gives
            ' "master", and a Nothing Database gives an empty string.
            Return Trim(Database)
        End Get
    End Property
End Class
