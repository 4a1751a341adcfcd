' Stand-in for the maker's POSMySQL library: only the database helper that the module calls.
Namespace POSMySQL.POSControl

    Public Class CDBUtil

        ' Runs the query on the open connection and gives its rows; the parameters are optional.
        Public Function List(ByVal query As String, ByVal conn As MySqlConnection, ByVal ParamArray parameters() As MySqlParameter) As DataTable
            Dim table As New DataTable
            Using cmd As New MySqlCommand(query, conn)
                cmd.Parameters.AddRange(parameters)
                Using adapter As New MySqlDataAdapter(cmd)
                    adapter.Fill(table)
                End Using
            End Using
            Return table
        End Function

    End Class

End Namespace
