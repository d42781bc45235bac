Imports System.IO

''' <summary>
''' The folder that all users of this computer share for the program's data
''' (CommonApplicationData\company\product); it is created when missing.
''' </summary>
Public Class CommonApplicationData
    Private ReadOnly _applicationFolderPath As String

    Public Sub New(companyName As String, productName As String)
        _applicationFolderPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), companyName, productName)
        If Not Directory.Exists(_applicationFolderPath) Then
            Directory.CreateDirectory(_applicationFolderPath)
        End If
    End Sub

    Public ReadOnly Property ApplicationFolderPath As String
        Get
            Return _applicationFolderPath
        End Get
    End Property
End Class
