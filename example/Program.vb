' The point-of-sale program's part, and no more: opens the POS database, sets the POS date, shop
' and database name, calls the POSLinkToComanche entry point named by the first argument with the
' rest as its arguments, and prints what comes back. Exits 1 when the call returns False.
' Connection: POS_DB_HOST, POS_DB_PORT, POS_DB_NAME, POS_DB_USER, POS_DB_PASSWORD; POS_DATE
' (yyyy-MM-dd, default today) and POS_SHOP_ID (default 1). Dates on the command line are yyyy-MM-dd.
Imports System.Globalization
Imports FrontUtil
Imports POSMySQL.POSControl
Imports POSTypeClass
Imports Link = POSLinkToComanche.POSLinkToComanche

Module Program
    ''' <summary>
    ''' An environment variable that is unset and one set to an empty string both give defaultValue,
    ''' so an empty POS_SHOP_ID still means shop 1.
    ''' </summary>
    Private Function Setting(ByVal name As String, ByVal defaultValue As String) As String
        Dim value As String = Environment.GetEnvironmentVariable(name)
        Return If(String.IsNullOrEmpty(value), defaultValue, value)
    End Function

    ''' <summary>
    ''' Only the exact yyyy-MM-dd form parses, read with the invariant culture. A day-first date or
    ''' a text with a time part throws FormatException, and since Main catches nothing, that ends
    ''' the program.
    ''' </summary>
    Private Function ToDate(ByVal text As String) As Date
        Return Date.ParseExact(text, "yyyy-MM-dd", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' The first column is the row's index in the DataTable. These are the numbers that
    ''' PMSComanche_SendTransactionFromDataTableToComancheDB takes as rowIndexes. Columns are read
    ''' by name, so a table without one of them throws.
    ''' </summary>
    Private Sub PrintTransactions(ByVal list As DataTable)
        Console.WriteLine("row  TransactionID  ComputerID  SaleDate    Status  Receipt")
        For i As Integer = 0 To list.Rows.Count - 1
            Dim row As DataRow = list.Rows(i)
            Console.WriteLine("{0,-4} {1,-14} {2,-11} {3:yyyy-MM-dd}  {4,-7} {5}-{6}-{7}", i, row("TransactionID"), row("ComputerID"),
                              row("SaleDate"), row("TransactionStatusID"), row("ReceiptYear"), row("ReceiptMonth"), row("ReceiptID"))
        Next
    End Sub

    ''' <summary>The list for the arguments shopID startSaleDate endSaleDate onlyNotSendToComanche.</summary>
    Private Function ListTransactions(ByVal dbUtil As CDBUtil, ByVal conn As MySql.Data.MySqlClient.MySqlConnection, ByVal args() As String) As DataTable
        ' Both list-based entry points share this argument layout. args(1) is the shop ID, args(2)
        ' and args(3) are the start and end sale dates (parsed, then formatted for MySQL), and
        ' args(4) goes through CBool, which accepts True or False in any case or a number.
        Return Link.PMSComanche_ListTransactionForSendDataToComancheDB(dbUtil, conn, CInt(args(1)),
            pRoMiSeUtil.FormatDateForMySQL(ToDate(args(2))), pRoMiSeUtil.FormatDateForMySQL(ToDate(args(3))), CBool(args(4)))
    End Function

    ''' <summary>
    ''' A Windows Forms window shown on this thread needs the single-threaded apartment that
    ''' STAThread gives the main thread.
    ''' </summary>
    <STAThread>
    Function Main(ByVal args() As String) As Integer
        ' Exit codes are 2 for a usage error or an unknown entry point, 1 when the call returns
        ' False, and 0 otherwise.
        If args.Length = 0 Then
            Console.WriteLine("usage: Example.exe <PMSComanche_ entry point> [arguments]  (see README.md)")
            Return 2
        End If
        Dim dbUtil As New CDBUtil
        ' The connection is opened before the entry point name is checked, so an unknown name
        ' still needs a reachable database. The port is passed on as text.
        Dim conn As MySql.Data.MySqlClient.MySqlConnection = dbUtil.EstablishConnection(Setting("POS_DB_HOST", "127.0.0.1"),
            Setting("POS_DB_NAME", "posdb"), Setting("POS_DB_USER", "posuser"), Setting("POS_DB_PASSWORD", "pospass"), Setting("POS_DB_PORT", "3306"))
        ' These shared settings are set before any entry point runs. POSDBName comes from the open
        ' connection, so it follows POS_DB_NAME.
        clsUtilData.POSDBName = conn.Database
        clsUtilData.POSShopID = CInt(Setting("POS_SHOP_ID", "1"))
        ' The default of today is formatted and then parsed again, so both paths go through
        ' ToDate. A malformed POS_DATE throws before anything is called.
        clsUtilData.POSCurrentDate = ToDate(Setting("POS_DATE", Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)))

        Dim resultText As String = ""
        ' The list entry point and PMSComanche_ManualExportUsageStock set neither value, so they
        ' print True with an empty resultText.
        Dim ok As Boolean = True
        Select Case args(0)
            Case "PMSComanche_ChargeToRoomPayment"
                ' transactionID computerID paymentPrice [chargeToRoomType]
                Dim trans As New Data_TransactionDetail With {.TransactionID = CInt(args(1)), .ComputerID = CInt(args(2))}
                Dim guestName As String = "", roomNo As String = "", guestRowID As Integer = 0
                ' A fifth argument, the chargeToRoomType, picks the overload that takes it.
                If args.Length > 4 Then
                    ok = Link.PMSComanche_ChargeToRoomPayment(dbUtil, conn, trans, CDec(args(3)), CInt(args(4)), guestName, roomNo, guestRowID, resultText)
                Else
                    ok = Link.PMSComanche_ChargeToRoomPayment(dbUtil, conn, trans, CDec(args(3)), guestName, roomNo, guestRowID, resultText)
                End If
                ' These are printed after the call whether it returned True or False.
                Console.WriteLine("guestName: " & guestName)
                Console.WriteLine("roomNo: " & roomNo)
                Console.WriteLine("guestRowID: " & guestRowID)
            Case "PMSComanche_SendTransactionToComancheDB"
                ' transactionID computerID isFrontTable receiptNo isForVoidOnly
                ok = Link.PMSComanche_SendTransactionToComancheDB(dbUtil, conn, CInt(args(1)), CInt(args(2)), CBool(args(3)), args(4), CBool(args(5)), resultText)
            Case "PMSComanche_ListTransactionForSendDataToComancheDB"
                ' shopID startSaleDate endSaleDate onlyNotSendToComanche
                PrintTransactions(ListTransactions(dbUtil, conn, args))
            Case "PMSComanche_SendAllTransactionToComancheDB"
                ' shopID saleDate onlyNotSendToComanche
                ok = Link.PMSComanche_SendAllTransactionToComancheDB(dbUtil, conn, CInt(args(1)), ToDate(args(2)), CBool(args(3)), resultText)
            Case "PMSComanche_SendTransactionFromDataTableToComancheDB"
                ' shopID startSaleDate endSaleDate onlyNotSendToComanche rowIndexes (comma-separated, from the list)
                Dim list As DataTable = ListTransactions(dbUtil, conn, args)
                ' The rows are printed first, so the chosen indexes can be checked against the
                ' list fetched in this same run.
                PrintTransactions(list)
                ' Each comma-separated piece goes through CInt, so an empty piece such as the one
                ' in "1,,2" throws.
                Dim indexes() As Integer = Array.ConvertAll(args(5).Split(","c), Function(s) CInt(s))
                ok = Link.PMSComanche_SendTransactionFromDataTableToComancheDB(dbUtil, conn, list, indexes, resultText)
            Case "PMSComanche_ExportUsageStockAtEndDay"
                ' saleDate shopID
                ok = Link.PMSComanche_ExportUsageStockAtEndDay(dbUtil, conn, ToDate(args(1)), CInt(args(2)), resultText)
            Case "PMSComanche_ManualExportUsageStock"
                ' Any result of this call is ignored, and ok stays True.
                Link.PMSComanche_ManualExportUsageStock(dbUtil, conn)
            Case Else
                Console.WriteLine("unknown entry point: " & args(0))
                Return 2
        End Select
        Console.WriteLine("result: " & ok)
        Console.WriteLine("resultText: " & resultText)
        ' The connection is closed only on these paths. Early returns and exceptions leave it to
        ' process exit.
        conn.Close()
        Return If(ok, 0, 1)
    End Function
End Module
