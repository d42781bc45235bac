''' <summary>
''' Holds one set of connection details: org, server, user, database, an optional org to restore as,
''' and a password kept only as bytes produced by the TripleDES helper. XML serialization writes the
''' encrypted Password bytes, while ClearPassword and Changed are excluded. Most setters raise a
''' sticky Changed flag, and only ClearChanged lowers it.
''' </summary>
<Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
   Public Class Credentials

      Private _mstrOrgId As String = String.Empty
      Private _mstrServerName As String = String.Empty
      Private _mstrUserId As String = String.Empty
      Private _mbPassword As Byte()
      Private _mstrDatabase As String = String.Empty
      Private _mstrOrgIdRestoreAs As String = String.Empty
      Private ReadOnly _myTripleDES As New TripleDES
      ''' <summary>
      ''' Once true, this stays true until ClearChanged runs.
      ''' </summary>
      Private _mbChanged As Boolean

      Public Sub New()
         OrgID = String.Empty
         ServerName = String.Empty
         UserID = String.Empty
         ClearPassword = String.Empty
         Database = String.Empty
         ' Makes sure a new object starts unchanged after the setter calls above.
         _mbChanged = False
      End Sub

      Public Sub ClearChanged()
         _mbChanged = False

      End Sub

      <Xml.Serialization.XmlIgnore>
      Public Property Changed As Boolean
         Get
            Return _mbChanged
         End Get

         Set(value As Boolean)
            ' The setter can raise the flag but never lower it. So OrgID="A" followed by an
            ' unchanged ServerName keeps it true.
            If Not _mbChanged Then
               _mbChanged = value
            End If
         End Set

      End Property


      Public Property OrgID As String
         Get
            Return _mstrOrgId
         End Get

         Set(value As String)
            ' The raw value is compared with the stored trimmed value. So setting "X " over "X"
            ' counts as a change, yet "X" is stored again.
            Changed = (value <> _mstrOrgId)
            _mstrOrgId = value.TrimEnd()
         End Set

      End Property

      Public Property ServerName As String
         Get
            Return _mstrServerName
         End Get

         Set(value As String)
            Changed = (value <> _mstrServerName)
            _mstrServerName = value
         End Set

      End Property

      Public Property UserID As String
         Get
            Return _mstrUserId
         End Get

         Set(value As String)
            Changed = (value <> _mstrUserId)
            _mstrUserId = value
         End Set

      End Property

      Public Property OrgIDRestoreAs As String
         Get
            ' If nothing is set, this falls back to OrgID, so a restore targets the same org by
            ' default.
            If Not String.IsNullOrEmpty(_mstrOrgIdRestoreAs) Then
               Return _mstrOrgIdRestoreAs
            Else
               Return OrgID
            End If
         End Get

         Set(value As String)
            Changed = (value <> _mstrOrgIdRestoreAs)
            _mstrOrgIdRestoreAs = value.TrimEnd()
         End Set

      End Property

      <Xml.Serialization.XmlIgnore>
      Public Property ClearPassword As String
         Get
            ' Nothing means no password has been stored, for example after deserializing without
            ' Password, and it reads as empty.
            If _mbPassword IsNot Nothing Then
               Return _myTripleDES.Decrypt(_mbPassword)
            Else
               Return String.Empty
            End If

         End Get

         Set(value As String)
            ' Compares with the decrypted current password, so setting the same password again
            ' does not flag a change.
            Changed = (value <> ClearPassword)
            _mbPassword = _myTripleDES.Encrypt(value)
         End Set

      End Property

      ''' <summary>
      ''' This setter leaves Changed untouched.
      ''' </summary>
      Public Property Password As Byte()
         Get
            Return _mbPassword
         End Get
         Set(value As Byte())
            _mbPassword = value
         End Set
      End Property

      Public Property Database As String
         Get
            Return _mstrDatabase
         End Get
         Set(value As String)
            ' Changing Database never sets Changed.
            _mstrDatabase = value
         End Set
      End Property

   End Class
