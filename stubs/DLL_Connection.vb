' Stand-in for the maker's library DLL_Connection: clsDB runs one SQL statement on MariaDB through MySqlConnector.
' The connection string is the setting DLL_LOGIN_DB (README); without it, the local database dll_login.
Imports MySqlConnector

Namespace DLL_Connection
    Public Class clsDB
        Private mdtbResult As New DataTable

        ''' <summary>Runs psSQL; the values, if any, are its parameters @p0, @p1, ...</summary>
        Public Sub New(ByVal psSQL As String, ByVal ParamArray poValues() As Object)
            Dim sConn As String = Environment.GetEnvironmentVariable("DLL_LOGIN_DB")
            If String.IsNullOrEmpty(sConn) Then sConn = "Server=localhost;Database=dll_login;User ID=dll_login;Password=dll_login"
            Using conn As New MySqlConnection(sConn), cmd As New MySqlCommand(psSQL, conn)
                For i As Integer = 0 To poValues.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, poValues(i))
                Next
                conn.Open()
                Using reader As MySqlDataReader = cmd.ExecuteReader()
                    mdtbResult.Load(reader)
                End Using
            End Using
        End Sub

        Public ReadOnly Property DataTable() As DataTable
            Get
                Return mdtbResult
            End Get
        End Property
    End Class
End Namespace
