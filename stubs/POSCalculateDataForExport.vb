' Stand-in for the point-of-sale program's library POSCalculateDataForExport: works out the export
' figures of one bill from the POS tables into Export_Sale_OrderTransaction, Export_Sale_OrderDetail
' and Export_Sale_PaymentByOrderDetail. Prices in OrderDetail exclude VAT; the bill's
' ServiceChargePercent and VATPercent add service charge and VAT on top (VAT also on the service
' charge). Only lines with a done, kitchen-received or kitchen-served status (1, 2, 3) count, and
' each payment is spread over them in proportion to their totals, the last line taking the rest.
Imports POSMySQL.POSControl

Namespace POSCalculateDataForExport
    Public Module CalculateDataForExport
        Private ReadOnly CountedOrderStatus() As Integer = {1, 2, 3}

        Public Function CalculateDataForExportForOneTransaction(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection,
                                                                ByVal transID As Integer, ByVal transComID As Integer,
                                                                ByVal isFrontTable As Boolean, ByRef resultText As String) As Boolean
            Dim front As String = If(isFrontTable, "Front", "")
            Try
                Dim trans As DataTable = StubSql.Query(conn, "SELECT * FROM OrderTransaction" & front &
                                                       " WHERE TransactionID = @p0 AND ComputerID = @p1", transID, transComID)
                If trans.Rows.Count = 0 Then
                    resultText = "Transaction not found (TransactionID = " & transID & ", ComputerID = " & transComID & ")"
                    Return False
                End If
                Dim vatRate As Decimal = CDec(trans.Rows(0)("VATPercent")) / 100
                Dim serviceRate As Decimal = CDec(trans.Rows(0)("ServiceChargePercent")) / 100

                For Each table As String In {"Export_Sale_OrderTransaction", "Export_Sale_OrderDetail", "Export_Sale_PaymentByOrderDetail"}
                    StubSql.Execute(conn, "DELETE FROM " & table & " WHERE TransactionID = @p0 AND ComputerID = @p1", transID, transComID)
                Next

                Dim lines As DataTable = StubSql.Query(conn, "SELECT * FROM OrderDetail" & front &
                                                       " WHERE TransactionID = @p0 AND ComputerID = @p1 ORDER BY OrderDetailID", transID, transComID)
                Dim counted As New List(Of DataRow)
                Dim lineTotal As New List(Of Decimal)
                Dim lineVAT As New List(Of Decimal)
                Dim sumRetail, sumDiscount, sumService, sumVAT As Decimal
                For Each line As DataRow In lines.Rows
                    Dim retail As Decimal = CDec(line("TotalRetailPrice"))
                    Dim discount As Decimal = CDec(line("PriceDiscount"))
                    Dim service As Decimal = Math.Round((retail - discount) * serviceRate, 2)
                    Dim saleVAT As Decimal = Math.Round((retail - discount) * vatRate, 2)
                    Dim serviceVAT As Decimal = Math.Round(service * vatRate, 2)
                    StubSql.Execute(conn, "INSERT INTO Export_Sale_OrderDetail (TransactionID, ComputerID, OrderDetailID, ProductID, OrderStatusID, " &
                                    "TotalRetailPriceBeforeVAT, DiscountPriceBeforeVAT, ServiceChargeBeforeVAT, SalePriceVAT, ServiceChargeVAT) " &
                                    "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9)",
                                    transID, transComID, line("OrderDetailID"), line("ProductID"), line("OrderStatusID"),
                                    retail, discount, service, saleVAT, serviceVAT)
                    If Array.IndexOf(CountedOrderStatus, CInt(line("OrderStatusID"))) >= 0 Then
                        counted.Add(line)
                        lineTotal.Add(retail - discount + service + saleVAT + serviceVAT)
                        lineVAT.Add(saleVAT + serviceVAT)
                        sumRetail += retail
                        sumDiscount += discount
                        sumService += service
                        sumVAT += saleVAT + serviceVAT
                    End If
                Next

                StubSql.Execute(conn, "INSERT INTO Export_Sale_OrderTransaction (TransactionID, ComputerID, ShopID, SaleDate, OpenTime, PaidTime, " &
                                "TransactionStatusID, ReferenceNo, TotalRetailPriceBeforeVAT, DiscountPriceBeforeVAT, ServiceChargeBeforeVAT, TransactionVAT) " &
                                "SELECT TransactionID, ComputerID, ShopID, SaleDate, OpenTime, PaidTime, TransactionStatusID, ReferenceNo, @p2, @p3, @p4, @p5 " &
                                "FROM OrderTransaction" & front & " WHERE TransactionID = @p0 AND ComputerID = @p1",
                                transID, transComID, sumRetail, sumDiscount, sumService, sumVAT)

                Dim grandTotal As Decimal = lineTotal.Sum()
                Dim payments As DataTable = StubSql.Query(conn, "SELECT * FROM PayDetail" & front &
                                                          " WHERE TransactionID = @p0 AND ComputerID = @p1 ORDER BY PayDetailID", transID, transComID)
                For Each payment As DataRow In payments.Rows
                    If counted.Count = 0 Then Exit For
                    Dim amountLeft As Decimal = CDec(payment("Amount"))
                    Dim vatLeft As Decimal = If(grandTotal = 0, 0, Math.Round(amountLeft * sumVAT / grandTotal, 2))
                    Dim paymentAmount As Decimal = amountLeft
                    For i As Integer = 0 To counted.Count - 1
                        Dim payPrice As Decimal = amountLeft
                        Dim payVAT As Decimal = vatLeft
                        If i < counted.Count - 1 AndAlso grandTotal <> 0 Then
                            payPrice = Math.Round(paymentAmount * lineTotal(i) / grandTotal, 2)
                            payVAT = Math.Round(paymentAmount * lineVAT(i) / grandTotal, 2)
                        End If
                        amountLeft -= payPrice
                        vatLeft -= payVAT
                        StubSql.Execute(conn, "INSERT INTO Export_Sale_PaymentByOrderDetail (TransactionID, ComputerID, PayDetailID, PayTypeID, " &
                                        "OrderDetailID, ProductID, PayPrice, PayPriceVAT) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7)",
                                        transID, transComID, payment("PayDetailID"), payment("PayTypeID"),
                                        counted(i)("OrderDetailID"), counted(i)("ProductID"), payPrice, payVAT)
                    Next
                Next
            Catch ex As Exception
                resultText = ex.Message
                Return False
            End Try
            resultText = ""
            Return True
        End Function
    End Module
End Namespace
