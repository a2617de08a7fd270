' Stand-in for the point-of-sale program's library POSDBSQLFront: the few queries on the POS
' database that the library calls.
Imports POSMySQL.POSControl

Namespace POSDBSQLFront
    Public Class POSUtilSQL
        Public Shared Function GetServerCurrentDateTime(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection) As DateTime
            Return CDate(StubSql.Query(conn, "SELECT NOW() AS ServerTime").Rows(0)("ServerTime"))
        End Function

        ''' <summary>The ProductLevelCode of a shop, or "" when the shop is unknown.</summary>
        Public Shared Function GetShopCode(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal shopID As Integer) As String
            Dim shop As DataTable = StubSql.Query(conn, "SELECT ProductLevelCode FROM ProductLevel WHERE ProductLevelID = @p0", shopID)
            If shop.Rows.Count = 0 OrElse IsDBNull(shop.Rows(0)(0)) Then Return ""
            Return CStr(shop.Rows(0)(0))
        End Function

        Public Shared Function IsFieldNameExist(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal tableName As String, ByVal fieldName As String) As Boolean
            Return StubSql.Query(conn, "SELECT COLUMN_NAME FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = DATABASE() " &
                                 "AND TABLE_NAME = @p0 AND COLUMN_NAME = @p1", tableName, fieldName).Rows.Count > 0
        End Function
    End Class

    Public Class POSManageTransaction
        ''' <summary>The bill's OrderTransaction row, or its OrderTransactionFront row while it is still open.</summary>
        Public Shared Function GetTransactionDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer,
                                                    ByVal transComID As Integer, ByVal isFrontTable As Boolean) As DataTable
            Return StubSql.Query(conn, "SELECT * FROM OrderTransaction" & If(isFrontTable, "Front", "") &
                                 " WHERE TransactionID = @p0 AND ComputerID = @p1", transID, transComID)
        End Function
    End Class
End Namespace
