Imports MySql.Data.MySqlClient

Namespace POSMySQL.POSControl
    ''' <summary>Opens the back office's MariaDB connection and runs SQL on it; values go in as @p0, @p1, ...</summary>
    Public Class CDBUtil
        ''' <summary>
        ''' Builds the connection from the "POS" connection string in the application configuration
        ''' and returns it already open, so the caller owns it and must close or dispose it.
        ''' </summary>
        Public Function EstablishConnection() As MySqlConnection
            Dim cnn As New MySqlConnection(ConfigurationManager.ConnectionStrings("POS").ConnectionString)
            cnn.Open()
            Return cnn
        End Function

        Public Function List(ByVal sql As String, ByVal cnn As MySqlConnection, ByVal ParamArray values() As Object) As DataTable
            Dim dt As New DataTable
            ' The adapter runs the command built below and fills the table with the rows of its
            ' first result set.
            Using adapter As New MySqlDataAdapter(Command(sql, cnn, values))
                adapter.Fill(dt)
            End Using
            Return dt
        End Function

        Public Function sqlExecute(ByVal sql As String, ByVal cnn As MySqlConnection, ByVal ParamArray values() As Object) As Integer
            Using cmd As MySqlCommand = Command(sql, cnn, values)
                ' Returns the row count that ExecuteNonQuery reports for the statement.
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        Private Function Command(ByVal sql As String, ByVal cnn As MySqlConnection, ByVal values() As Object) As MySqlCommand
            Dim cmd As New MySqlCommand(sql, cnn)
            For i = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Return cmd
        End Function
    End Class
End Namespace
