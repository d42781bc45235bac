' Holds a licensee name and a license key as read/write properties, and normalises the key as it
' is assigned.
Imports System.Reflection

<System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
Public Class LicenseFile

    Private _sLicensee As String = Nothing
    Private _sActivationCode As String = Nothing

    Public Property Licensee() As String
        Get
            Return _sLicensee
        End Get
        Set(value As String)
            _sLicensee = value
        End Set
    End Property

    Public Property LicenseKey() As String
        Get
            Return _sActivationCode
        End Get
        Set(value As String)
            ' Dashes are removed when the key is set, so AB-CD-EF reads back as ABCDEF; Nothing is
            ' stored as it is because Replace cannot be called on it.
            If value IsNot Nothing Then
                _sActivationCode = value.Replace("-", "")
            Else
                _sActivationCode = value
            End If
        End Set
    End Property

End Class
