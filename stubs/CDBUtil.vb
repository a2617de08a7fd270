' Stand-in for the point-of-sale program's database library (POSMySQL.POSControl.CDBUtil):
' runs the SQL that the callers build on the connection they hand in, and opens connections.
Namespace POSMySQL.POSControl
    Public Class CDBUtil
        Public Function List(ByVal sql As String, ByVal conn As MySqlConnection) As DataTable
            Return StubSql.Query(conn, sql)
        End Function

        ''' <summary>Returns the number of rows affected.</summary>
        Public Function sqlExecute(ByVal sql As String, ByVal conn As MySqlConnection) As Integer
            Return StubSql.Execute(conn, sql)
        End Function

        ''' <summary>Returns an open connection; a failure throws.</summary>
        Public Function EstablishConnection(ByVal server As String, ByVal database As String, ByVal user As String,
                                            ByVal password As String, ByVal port As String) As MySqlConnection
            Dim builder As New MySqlConnectionStringBuilder()
            builder.Server = server
            builder.Database = database
            builder.UserID = user
            builder.Password = password
            builder.Port = CUInt(port)
            builder.SslMode = MySqlSslMode.None
            builder.CharacterSet = "utf8mb4"
            Dim conn As New MySqlConnection(builder.ConnectionString)
            conn.Open()
            Return conn
        End Function
    End Class
End Namespace
