Imports System.IO
Imports System.Xml.Serialization
Imports LansaTra.AccpacAPI

''' <summary>
''' The licensee and licence key of this installation, kept in License.xml (a LicenseFile) in the
''' application's data folder. The key's check is not part of these sources, so no key is accepted
''' here: Active is False for every key, and ProductCode stays empty until a key is valid.
''' </summary>
Public Class LicenseInformation
    Private _licenseFile As New LicenseFile
    Private ReadOnly _productCodes As New List(Of String)

    Public Property Licensee As String
        Get
            Return _licenseFile.Licensee
        End Get
        Set(value As String)
            _licenseFile.Licensee = value
        End Set
    End Property

    Public Property LicenseKey As String
        Get
            Return _licenseFile.LicenseKey
        End Get
        Set(value As String)
            _licenseFile.LicenseKey = value
        End Set
    End Property

    ''' <summary>
    ''' The key in groups of four characters, e.g. ABCD-EFGH-IJ.
    ''' </summary>
    Public ReadOnly Property FormattedLicenseKey As String
        Get
            Dim sKey As String = If(LicenseKey, String.Empty)
            Dim groups As New List(Of String)
            For i As Integer = 0 To sKey.Length - 1 Step 4
                groups.Add(sKey.Substring(i, Math.Min(4, sKey.Length - i)))
            Next
            Return String.Join("-", groups)
        End Get
    End Property

    ''' <summary>
    ''' The product codes the key is tried for, besides the one the key names.
    ''' </summary>
    Public Sub AddProductCode(sProductCode As String)
        If Not String.IsNullOrEmpty(sProductCode) AndAlso Not _productCodes.Contains(sProductCode) Then
            _productCodes.Add(sProductCode)
        End If
    End Sub

    Public Function Active() As Boolean
        Return False
    End Function

    Public Function ActiveNewMethod() As Boolean
        Return False
    End Function

    Public ReadOnly Property ProductCode As String
        Get
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property LicensedToLansaTra As Boolean
        Get
            Return Active()
        End Get
    End Property

    Public ReadOnly Property SageClientName As String
        Get
            Return AccpacConfig.GetInstance().ClientName
        End Get
    End Property

    ''' <summary>
    ''' The expiry date that the key carries in characters 12 to 19 (yyyyMMdd), or today when it
    ''' carries none.
    ''' </summary>
    Public ReadOnly Property DateExpired As Date
        Get
            Dim dExpiry As Date
            If LicenseKey IsNot Nothing AndAlso LicenseKey.Length >= 20 AndAlso
               Date.TryParseExact(LicenseKey.Substring(12, 8), "yyyyMMdd", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dExpiry) Then
                Return dExpiry
            End If
            Return Date.Today
        End Get
    End Property

    ''' <summary>
    ''' True when fewer than nDays days are left before the expiry date; nDaysToExpire receives the
    ''' days left.
    ''' </summary>
    Public Function Expired(nDays As Integer, Optional ByRef nDaysToExpire As Integer = 0) As Boolean
        nDaysToExpire = CInt((DateExpired - Date.Today).TotalDays)
        Return nDaysToExpire < nDays
    End Function

    Public Shared ReadOnly Property FilePath As String
        Get
            Return Path.Combine(New CommonApplicationData(Application.CompanyName, Application.ProductName).ApplicationFolderPath, "License.xml")
        End Get
    End Property

    Public Sub Load()
        If File.Exists(FilePath) Then
            Using reader As New StreamReader(FilePath)
                _licenseFile = CType(New XmlSerializer(GetType(LicenseFile)).Deserialize(reader), LicenseFile)
            End Using
        End If
    End Sub

    Public Sub Save()
        Using writer As New StreamWriter(FilePath)
            Dim serializer As New XmlSerializer(GetType(LicenseFile))
            serializer.Serialize(writer, _licenseFile)
        End Using
    End Sub
End Class
