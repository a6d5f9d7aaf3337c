Namespace POSMySQL.POSControl
    Public Class CDBUtil

        ''' <summary>
        ''' Reads the POSConnection connection string from configuration and returns the connection
        ''' already open. Closing it is left to the caller.
        ''' </summary>
        Public Function EstablishConnection() As MySqlConnection
            Dim cnn As New MySqlConnection(Configuration.ConfigurationManager.ConnectionStrings("POSConnection").ConnectionString)
            cnn.Open()
            Return cnn
        End Function

        'The values are bound in order to @p0, @p1, ... in the sql.
        Public Function List(sql As String, cnn As MySqlConnection, ParamArray values() As Object) As DataTable
            Dim dt As New DataTable
            ' The adapter is disposed after the fill. Fill opens and closes the connection itself
            ' only when it finds it closed.
            Using adapter As New MySqlDataAdapter(NewCommand(sql, cnn, values))
                adapter.Fill(dt)
            End Using
            Return dt
        End Function

        Public Function Execute(sql As String, cnn As MySqlConnection, ParamArray values() As Object) As Integer
            ' Returns the number of rows the statement affected.
            Return NewCommand(sql, cnn, values).ExecuteNonQuery()
        End Function

        Private Function NewCommand(sql As String, cnn As MySqlConnection, values() As Object) As MySqlCommand
            Dim cmd As New MySqlCommand(sql, cnn)
            ' Values bind by position, so three values become @p0, @p1 and @p2. AddWithValue
            ' infers each parameter's type from its value.
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Return cmd
        End Function
    End Class
End Namespace
