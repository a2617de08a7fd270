' Sending, listing and batch sending in database mode. Demo bill 1 (shop 1, paid 12:40, shift 2
' "DN") has Pad Thai 200 and mango sticky rice 80 (group FOOD; Pad Thai's department THAI has its
' own GL line) and iced tea 100 (group BEV), 10 % service and 7 % VAT: 447.26 in all, paid 250 in
' cash (mapped to dummy room 9901 with TranCode P01) and 197.26 charged to room 101. Bill 2 goes to
' AR, bill 3 was voided.
Imports System.Globalization
Imports Link = POSLinkToComanche.POSLinkToComanche

''' <summary>
''' Tests in database mode, the demo setting, where the library writes straight into the PMS and AR
''' databases; each test starts from the rebuilt demo data.
''' </summary>
Public Class SendTests
    Inherits DbTest

    Private Function Send(ByVal transID As Integer, ByVal receiptNo As String, ByVal isForVoidOnly As Boolean) As Boolean
        ' Always computer 1 and the third flag False; isForVoidOnly True asks for the void of the
        ' bill.
        Return Link.PMSComanche_SendTransactionToComancheDB(dbUtil, pos, transID, 1, False, receiptNo, isForVoidOnly, resultText)
    End Function

    Private Function Folio() As String()
        ' One row per folio line in posting order: payment flag, room, tran code, amount, VAT,
        ' service.
        Return Lines(pms, "SELECT payf, room_no, tran_code, amount, vat_amt, serv_amt FROM foliotran ORDER BY tranno")
    End Function

    Private Function Receipt(ByVal receiptID As Integer) As String
        ' The receipt layout of GetReceiptHeader with header RC: yyMM of the current month, then
        ' the six-digit id, so receipt 3 ends in 000003.
        Return "RC" & Today.ToString("yyMM", CultureInfo.InvariantCulture) & receiptID.ToString("000000")
    End Function

    <Fact>
    Public Sub SendTransaction_PostsFolioAndGLLinesAndRecordsWhatItSent()
        Assert.True(Send(1, "RC0001", False), resultText)

        ' The figures split each payment over the groups. Bill 1 is 380 net, 38 service, 29.26
        ' VAT, 447.26 in all; BEV gross is 117.70. Cash 250 takes 250 × 29.26 / 447.26 = 16.36 VAT
        ' and 21.24 service; room 101 takes the rest, 12.90 and 16.76. BEV's share of cash is
        ' 117.70 × 250 / 447.26 = 65.79, its VAT 16.36 × 65.79 / 250 = 4.31, and FOOD takes the
        ' remainders 184.21 and 12.05. The P line negates the whole cash payment.
        Assert.Equal({"I|9901|B01|65.7900|4.3100|5.5900", "I|9901|F01|184.2100|12.0500|15.6500", "P|9901|P01|-250.0000|-16.3600|-21.2400",
                      "|101|B01|51.9100|3.3900|4.4100", "|101|F01|145.3500|9.5100|12.3500"}, Folio())
        ' The @DSV line carries the bill's totals; each group gets its own line, and Pad Thai's
        ' THAI department is split from the rest of FOOD with its own GL code 4001.
        Assert.Equal({"@DSV|@DSV|380.0000|38.0000|29.2600|", "BEV|-|100.0000|10.0000|7.7000|4010",
                      "FOOD|THAI|200.0000|20.0000|15.4000|4001", "FOOD|-|80.0000|8.0000|6.1600|4000"},
                     Lines(pms, "SELECT majorgroup, minorgroup, totalamt, servamt, vatamt, acc_totalamt FROM posinfdetail ORDER BY rowids"))
        ' Run counters after posting: five folio lines end at tranno 105 and four detail lines at
        ' 504.
        Assert.Equal({"foliotran|105", "posinfdetail|504"}, Lines(pms, "SELECT theruntable, runno FROM tablerunno ORDER BY theruntable"))
        Assert.Equal({"1|250.0000|0|16.3600|21.2400|102|103|1005|9901", "2|197.2600|1|12.9000|16.7600|105|0|1001|101"},
                     Lines(pos, "SELECT PayDetailID, PaymentAmount, IsChargeToRoom, CMC_VATAmount, CMC_ServiceChargeAmount, " &
                                "CMC_RevenueTranNo, CMC_PaymentTranNo, Room_RowID, CMC_RoomNo FROM PMSCMC_PaymentRoomInfo ORDER BY PayDetailID"))
        Assert.Equal({"1|1|0"}, Lines(pos, "SELECT TransactionID, ShopID, ExportToCMCAPI FROM PMSCMC_ExportTransactionLog"))
    End Sub

    <Fact>
    Public Sub SendTransaction_PaymentWithoutVAT_LeavesAllVATToTheOtherPayment()
        ' With VAT off for the cash payment, it carries 0 VAT and the room charge all 29.26;
        ' service stays split 21.24 and 16.76.
        Exec(pos, "UPDATE PayDetail SET IsCalculateVAT = @p0 WHERE TransactionID = @p1 AND PayDetailID = @p2", 0, 1, 1)

        Assert.True(Send(1, "RC0001", False), resultText)

        Assert.Equal({"1|0.0000|21.2400", "2|29.2600|16.7600"},
                     Lines(pos, "SELECT PayDetailID, CMC_VATAmount, CMC_ServiceChargeAmount FROM PMSCMC_PaymentRoomInfo ORDER BY PayDetailID"))
    End Sub

    <Fact>
    Public Sub SendVoid_OfASaleNeverSent_SendsTheSaleFirstThenItsNegation()
        ' A void of a bill never sent posts the five sale lines first, then their negation, where
        ' the cash P line turns into a C line with positive amounts.
        Assert.True(Send(1, "RC0001", True), resultText)

        Assert.Equal({"I|9901|B01|65.7900|4.3100|5.5900", "I|9901|F01|184.2100|12.0500|15.6500", "P|9901|P01|-250.0000|-16.3600|-21.2400",
                      "|101|B01|51.9100|3.3900|4.4100", "|101|F01|145.3500|9.5100|12.3500",
                      "I|9901|B01|-65.7900|-4.3100|-5.5900", "I|9901|F01|-184.2100|-12.0500|-15.6500", "C|9901|P01|250.0000|16.3600|21.2400",
                      "|101|B01|-51.9100|-3.3900|-4.4100", "|101|F01|-145.3500|-9.5100|-12.3500"}, Folio())
    End Sub

    <Fact>
    Public Sub SendTransaction_PaymentMappedToAR_WritesTheARTransfer()
        Assert.True(Send(2, "RC0002", False), resultText)

        ' Bill 2 is 100 of BEV: 100 + 10 service + 7.7 VAT = 117.70, moved to AR account AR001
        ' under department A100 and the bill's receipt.
        Assert.Equal({"2|1|1|A100|RC0002|City ledger - restaurant|7.7000|117.7000|AR001|CT|1"},
                     Lines(ar, "SELECT docno, rowid, deb_dept, deb_refer, deb_desc, deb_vat, deb_amt, mst_arno, paytype, folio_seq FROM ac_transfer"))
        Assert.Equal({"1|A100|117.7000|AR001|1|2|1"},
                     Lines(pos, "SELECT PayDetailID, CMC_Dept, CMC_Amount, CMC_MST_ARNo, CMC_FolioSeq, AR_DocNo FROM PMSCMC_PaymentARAccountInfo"))
    End Sub

    <Fact>
    Public Sub SendTransaction_OneOfSeveralPaymentsToAR_RecordsThatPaymentsAmount()
        ' Maps pay type 1 to AR as well, so bill 1's cash 250 goes to AR: only that payment's
        ' amount and its 16.36 VAT share are recorded, not the bill's 447.26.
        Exec(pos, "UPDATE PMSCMC_PaymentMapping SET IsSendPayTypeToAR = @p0, AccountNoForAR = @p1 WHERE PayTypeID = @p0", 1, "A100")

        Assert.True(Send(1, "RC0001", False), resultText)

        Assert.Equal({"1|250.0000|16.3600|250.0000"}, Lines(pos, "SELECT PayDetailID, PaymentAmount, CMC_VAT, CMC_Amount FROM PMSCMC_PaymentARAccountInfo"))
    End Sub

    <Fact>
    Public Sub SendTransaction_DummyRoomPaymentWithoutCardHolderName_IsPosted()
        ' @p0 binds 1 for both the transaction and the payment, so only the cash payment to dummy
        ' room 9901 loses its card holder name.
        Exec(pos, "UPDATE PayDetail SET CardHolderName = NULL WHERE TransactionID = @p0 AND PayDetailID = @p0", 1)

        Assert.True(Send(1, "RC0001", False), resultText)

        Assert.Equal(5, Folio().Length)
    End Sub

    <Theory>
    <InlineData(0, 18)>
    <InlineData(41, 42)>
    Public Sub SendTransaction_TakesTheNextFolioSequenceOfTheShop(ByVal kept As Integer, ByVal expected As Integer)
        ' Kept 0 means none yet: the sequence then follows the PMS's lowest folio_seq of this outlet (-17).
        Insert(pms, "foliotran (tranno, folio_seq, outletcode, source_db)", 50, -17, "S01", "posdb")
        ' The seeded PMS line has folio_seq -17 for outlet S01; with a kept value of 0 the next
        ' sequence is 18, otherwise kept + 1 (41 gives 42).
        Insert(pos, "PMSCMC_MaxFolioSeq", 1, kept)

        Assert.True(Send(2, "RC0002", False), resultText)

        ' The PMS stores the sequence negated while the POS keeps it positive.
        Assert.Equal({CStr(-expected)}, Lines(pms, "SELECT DISTINCT folio_seq FROM foliotran WHERE tranno > @p0", 50))
        Assert.Equal({CStr(expected)}, Lines(pos, "SELECT FolioSeq FROM PMSCMC_MaxFolioSeq"))
    End Sub

    <Theory>
    <InlineData(0, "DN")>
    <InlineData(1, "BF")>
    Public Sub SendTransaction_MapsTheShiftByPaidOrOpenTime(ByVal useOpenTime As Integer, ByVal shiftCode As String)
        ' Bill 1 opened at 12:00 and was paid at 12:40; breakfast now runs to 12:10.
        Exec(pos, "UPDATE PMSCMC_ConfigSetting SET UseTimeForMappingShift = @p0", useOpenTime)
        ' Only the time of day counts, as in IsTimeBetween, so the date part of the end time plays
        ' no role; breakfast now ends between the 12:00 opening and the 12:40 payment.
        Exec(pos, "UPDATE PMSCMC_ShiftMapping SET EndTime = @p0 WHERE ShiftID = @p1", New Date(2000, 1, 1, 12, 10, 0), 1)

        Assert.True(Send(1, "RC0001", False), resultText)

        Assert.Equal({shiftCode}, Lines(pms, "SELECT DISTINCT shiftcode FROM posinfdetail"))
    End Sub

    <Theory>
    <InlineData(3, "P04")>
    <InlineData(5, "P02")>
    Public Sub SendTransaction_CardPayment_TakesItsCardTypesMappingAndMasksTheNumber(ByVal cardType As Integer, ByVal tranCode As String)
        ' Every payment of bill 2 becomes a card payment of pay type 2 with the given card type.
        Exec(pos, "UPDATE PayDetail SET PayTypeID = @p0, CreditCardNo = @p1, CreditCardType = @p2 WHERE TransactionID = @p3",
             2, "4111111111111111", cardType, 2)
        ' A mapping of pay type 2 for card type 3 only: type 3 takes P04, while type 5 has no row
        ' of its own and falls back to P02.
        Insert(pos, "PMSCMC_PaymentMapping", 1, 2, 3, 0, 0, "9901", "P04", "", "")
        ' P04 must exist in the PMS tran list, else the send is refused as in the tran-code case
        ' below.
        Insert(pms, "tranlist", "P04", "Visa payment", 0, 0, 0, "A", "1")

        Assert.True(Send(2, "RC0002", False), resultText)

        ' Only the first six and last four digits of the card number stay; the six between become
        ' X.
        Assert.Equal({tranCode & "|411111XXXXXX1111"}, Lines(pms, "SELECT tran_code, creditcard_no FROM foliotran WHERE payf = @p0", "P"))
    End Sub

    <Fact>
    Public Sub SendTransaction_OtherReceiptNotForARoom_IsSkipped()
        Insert(pos, "OrderTransaction", 4, 1, 1, Today, Today.AddHours(13), Today.AddHours(13), 11, 7, 4, Today.Year, Today.Month, 8, 1, "", 7, 10)
        Insert(pos, "OrderDetail", 4, 1, 1, 201, 0, 1, 100, 0)
        Insert(pos, "PayDetail", 4, 1, 1, 2, 117.7D, 1, "4111111111111111", "", 0, "Card")
        ' With no dummy room, the payment of bill 4 maps to no room: the send succeeds without a
        ' message but posts and logs nothing.
        Exec(pos, "UPDATE PMSCMC_PaymentMapping SET DummyRoom = @p0 WHERE PayTypeID = @p1", "", 2)

        Assert.True(Send(4, "RC0004", False))

        Assert.Equal("", resultText)
        Assert.Empty(Folio())
        Assert.Empty(Lines(pos, "SELECT * FROM PMSCMC_ExportTransactionLog"))
    End Sub

    <Theory>
    <InlineData("pos", "DELETE FROM PMSCMC_ConfigSetting WHERE SendSaleToCMCType = @p0", 0, "ไม่พบการตั้งค่า connection ไปยังระบบ Comanche กรุณาตรวจสอบอีกครั้ง")>
    <InlineData("pms", "UPDATE config SET hotel_date = hotel_date + INTERVAL @p0 DAY", 1, "วันที่การขายของ POS ไม่เท่ากับวันที่การขายของระบบ PMS")>
    <InlineData("pos", "DELETE FROM PMSCMC_ShiftMapping WHERE ShiftID = @p0", 2, "Can not find Shift Mapping for this transaction. (12:40)")>
    <InlineData("pos", "DELETE FROM PMSCMC_PaymentMapping WHERE PayTypeID = @p0", 1, "Can not find Payment Mapping for this transaction")>
    <InlineData("pms", "DELETE FROM guest WHERE rowids = @p0", 1005, "Can not find Guest/ Room information For RoomNo = 9901")>
    <InlineData("pms", "DELETE FROM tranlist WHERE code = @p0", "P01", "Can not find TranList For TransCode (TranCode = P01) ")>
    Public Sub SendTransaction_Refused_ReturnsWhyAndPostsNothing(ByVal database As String, ByVal sql As String, ByVal value As Object, ByVal expected As String)
        ' Each case removes one thing the send needs; the shift message shows the paid time 12:40
        ' that found no shift.
        Exec(If(database = "pos", pos, pms), sql, value)

        Assert.False(Send(1, "RC0001", False))

        Assert.Equal(expected, resultText)
        ' A refused send posts no folio line.
        Assert.Empty(Folio())
    End Sub

    <Fact>
    Public Sub ListTransactions_ListsTheShopsBillsOfTheDatesAndOnlyUnsentOnesWhenAsked()
        Assert.True(Send(1, "RC0001", False), resultText)
        ' The list takes its dates as quoted SQL literals from FormatDateForMySQL.
        Dim today As String = pRoMiSeUtil.FormatDateForMySQL(Date.Today)

        Dim ids = Function(list As DataTable) list.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("TransactionID"))).ToArray()
        ' After bill 1 is sent all three of today's bills are listed, but with the unsent-only
        ' flag bill 1 drops out; yesterday has none.
        Assert.Equal({1, 2, 3}, ids(Link.PMSComanche_ListTransactionForSendDataToComancheDB(dbUtil, pos, 1, today, today, False)))
        Assert.Equal({2, 3}, ids(Link.PMSComanche_ListTransactionForSendDataToComancheDB(dbUtil, pos, 1, today, today, True)))
        Dim yesterday As String = pRoMiSeUtil.FormatDateForMySQL(Date.Today.AddDays(-1))
        Assert.Empty(ids(Link.PMSComanche_ListTransactionForSendDataToComancheDB(dbUtil, pos, 1, yesterday, yesterday, False)))
    End Sub

    <Fact>
    Public Sub SendAllTransactions_SendsEveryBillOfTheDayAndTheVoidOfTheVoidedOne()
        Assert.True(Link.PMSComanche_SendAllTransactionToComancheDB(dbUtil, pos, 1, Today, True, resultText), resultText)

        Assert.Equal({"1", "2", "3"}, Lines(pos, "SELECT TransactionID FROM PMSCMC_ExportTransactionLog ORDER BY TransactionID"))
        ' Only bill 3, the voided bill, produces C lines, all referencing its own receipt number.
        Assert.Equal({Receipt(3)}, Lines(pms, "SELECT DISTINCT reference FROM foliotran WHERE payf = @p0", "C"))
    End Sub

    <Theory>
    <InlineData(1, 4)>
    <InlineData(0, 2)>
    Public Sub SendChosenRows_SendsAVoidedBillAgainAsAVoidWhenVoidsAreSent(ByVal sendVoid As Integer, ByVal folioLines As Integer)
        ' Switches void sending on or off for the chosen-rows send.
        Exec(pos, "UPDATE PMSCMC_ConfigSetting SET SendVoidTransactionToCMC = @p0", sendVoid)
        Dim today As String = pRoMiSeUtil.FormatDateForMySQL(Date.Today)
        Dim list As DataTable = Link.PMSComanche_ListTransactionForSendDataToComancheDB(dbUtil, pos, 1, today, today, False)

        ' {2} picks the list's third row, bill 3, the voided bill, so the log holds bill 3 only.
        Assert.True(Link.PMSComanche_SendTransactionFromDataTableToComancheDB(dbUtil, pos, list, {2}, resultText), resultText)

        Assert.Equal({"3"}, Lines(pos, "SELECT TransactionID FROM PMSCMC_ExportTransactionLog"))
        ' With voids sent, the sale and its negation post two lines each (4); without, only the
        ' sale's two lines.
        Assert.Equal(folioLines, Folio().Length)
        Assert.All(Lines(pms, "SELECT reference FROM foliotran"), Sub(r) Assert.Equal(Receipt(3), r))
    End Sub
End Class
