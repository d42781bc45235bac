Imports System.Data.SqlClient

''' <summary>
''' The stand-ins the tests use, as test.sh starts them: the SQL Server stand-in named by
''' SOX_SQL_SERVER and the Sage 300 stand-in's sample site (ADMIN/ADMIN; SAMSYS a system database,
''' SAMLTD and SAMINC companies).
''' </summary>
Friend Module StandIns

    Friend ReadOnly Property SqlServer As String = Environment.GetEnvironmentVariable("SOX_SQL_SERVER")
    Friend ReadOnly Property SqlPassword As String = Environment.GetEnvironmentVariable("SOX_SQL_PASSWORD")

    ''' <summary>
    ''' A new, empty database with a name of its own, made of the given statements.
    ''' </summary>
    Friend Function NewDatabase(sPrefix As String, ParamArray statements() As String) As String
        Dim sName As String = sPrefix & "_" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Execute("master", "CREATE DATABASE [" & sName & "]")
        For Each sql As String In statements
            Execute(sName, sql)
        Next
        Return sName
    End Function

    Friend Sub Execute(sDatabase As String, sql As String)
        Using conn As New SqlConnection(New Tools().BuildConnectionString(SqlServer, "sa", SqlPassword, sDatabase))
            conn.Open()
            Call New SqlCommand(sql, conn).ExecuteNonQuery()
        End Using
    End Sub

    Friend Function Rows(sDatabase As String, sql As String) As List(Of String)
        Dim result As New List(Of String)
        Using conn As New SqlConnection(New Tools().BuildConnectionString(SqlServer, "sa", SqlPassword, sDatabase))
            conn.Open()
            Using rdr As SqlDataReader = New SqlCommand(sql, conn).ExecuteReader()
                While rdr.Read()
                    result.Add(String.Join("|", Enumerable.Range(0, rdr.FieldCount).Select(Function(i) Convert.ToString(rdr.GetValue(i), Globalization.CultureInfo.InvariantCulture).TrimEnd())))
                End While
            End Using
        End Using
        Return result
    End Function

    Friend Function FastCredentials(sOrgId As String, sDatabase As String, Optional sRestoreAs As String = "") As Credentials
        Return New Credentials With {.OrgID = sOrgId, .ServerName = SqlServer, .UserID = "sa", .ClearPassword = SqlPassword, .Database = sDatabase, .OrgIDRestoreAs = sRestoreAs}
    End Function

    ''' <summary>
    ''' Tools that log to a text box the test can read.
    ''' </summary>
    Friend Function LoggingTools(ByRef log As TextBox) As Tools
        log = New TextBox With {.Multiline = True}
        Return New Tools(New SOXBackupSettings, log)
    End Function

End Module
