''' <summary>
''' The About dialog.
''' </summary>
Public Class AboutBox
    Inherits Form

    Public Sub New(name As String, title As String, url As String)
        Throw New NotImplementedException("issue 11")
    End Sub
End Class
