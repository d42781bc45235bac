''' <summary>
''' Organisation record with connection details; IsSystem is true when SystemId is blank, or
''' whitespace, or an ordinal, case-sensitive match of Id.
''' </summary>
Public Class OrgInfo

    Public Property Id As String
    Public Property SystemId As String
    Public ReadOnly Property IsSystem As Boolean
        Get
            Return String.IsNullOrWhiteSpace(SystemId) OrElse SystemId.Equals(Id)
        End Get
    End Property

    Public Property Description As String
    Public Property Database As String
    Public Property Server As String
    Public Property User As String

End Class
