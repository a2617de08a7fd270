' Helper shared by the stand-ins in stubs/ (not part of the point-of-sale program): runs SQL with
' its values bound as parameters @p0, @p1, ... in the order given.
Friend Module StubSql
    Private Function NewCommand(ByVal conn As MySqlConnection, ByVal sql As String, ByVal values() As Object) As MySqlCommand
        Dim cmd As New MySqlCommand(sql, conn)
        For i As Integer = 0 To values.Length - 1
            cmd.Parameters.AddWithValue("@p" & i, values(i))
        Next
        Return cmd
    End Function

    Friend Function Query(ByVal conn As MySqlConnection, ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
        Dim table As New DataTable
        Using adapter As New MySqlDataAdapter(NewCommand(conn, sql, values))
            adapter.Fill(table)
        End Using
        Return table
    End Function

    Friend Function Execute(ByVal conn As MySqlConnection, ByVal sql As String, ByVal ParamArray values() As Object) As Integer
        Using cmd As MySqlCommand = NewCommand(conn, sql, values)
            Return cmd.ExecuteNonQuery()
        End Using
    End Function
End Module
