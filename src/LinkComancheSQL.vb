Imports POSMySQL
Imports pRoMiSeUtil
''' <summary>
''' Shared helpers that build MySQL statements as strings and run them through the supplied CDBUtil:
''' List for queries that return a DataTable, and sqlExecute for inserts, updates and deletes, whose
''' Integer result is passed back unchanged. Methods taking objCMCCnn or objARCMCCnn work on the
''' guest, folio, account and log tables. Methods taking objCnn work on the POS order, payment and
''' PMSCMC_ tables. Text values go through ReplaceSuitableStringForSQL and are wrapped in single
''' quotes. Numbers and every date parameter are concatenated as they are, so a date string must
''' arrive as a complete SQL expression.
''' </summary>
Class LinkComancheSQL
    ''' <summary>
    ''' Lists guests with status 'I' that match the search, joined to their profile row. The join is
    ''' LEFT, so picture, signature and profile remark columns are NULL when a guest has no profile.
    ''' searchType chooses both the filter column and the first ORDER BY key. g.room ascending and
    ''' g.no_ofroom descending are always appended as tie-breakers.
    ''' </summary>
    Public Shared Function CMC_SearchGuestDetailByRoomOrGuest(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCMCCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal searchText As String, ByVal searchType As GlobalVariable.searchGuestType, ByVal isPartial As Boolean) As DataTable
        Dim sFieldName As String
        Dim sConditionTextStart As String
        Select Case searchType
            Case GlobalVariable.searchGuestType.RoomNumber
                ' A partial search wraps the text in % on both sides, so '12' on room matches
                ' '12', '112' and '1205'. An exact search matches only the whole value.
                If isPartial = True Then
                    sConditionTextStart = " AND g.room Like '%" & ReplaceSuitableStringForSQL(searchText) & "%' "
                Else
                    sConditionTextStart = " AND g.room = '" & ReplaceSuitableStringForSQL(searchText) & "' "
                End If
                sFieldName = "g.room"
            Case GlobalVariable.searchGuestType.GuestName
                ' The text is tested against first and last name joined by OR, so one word finds a
                ' guest by either part. Results then sort by first name, then last name, then
                ' room.
                If isPartial = True Then
                    sConditionTextStart = " AND ((g.first Like '%" & ReplaceSuitableStringForSQL(searchText) & "%') OR (g.last Like '%" & ReplaceSuitableStringForSQL(searchText) & "%')) "
                Else
                    sConditionTextStart = " AND ((g.first = '" & ReplaceSuitableStringForSQL(searchText) & "') OR (g.last = '" & ReplaceSuitableStringForSQL(searchText) & "')) "
                End If
                sFieldName = "g.first,g.last"
            Case GlobalVariable.searchGuestType.ArrivalDate
                ' Arrival and departure values are neither quoted nor passed through
                ' ReplaceSuitableStringForSQL. searchText must therefore already be a complete SQL
                ' date expression, such as a quoted literal formatted by the caller.
                sConditionTextStart = " AND g.arrive = " & searchText
                sFieldName = "g.arrive"
            Case GlobalVariable.searchGuestType.DepartureDate
                sConditionTextStart = " AND g.depart = " & searchText
                sFieldName = "g.depart"
            Case Else
                sConditionTextStart = ""
                sFieldName = ""
        End Select

        Dim sSQLCommand As String
        ' The condition text begins with AND so it can follow status='I' directly. sFieldName is
        ' placed in front of the fixed keys; for example, RoomNumber gives ORDER BY g.room,g.room
        ' ASC,g.no_ofroom DESC.
        sSQLCommand = "SELECT g.guestno,g.first,g.last,g.title,g.pax,g.arrive,g.depart,g.room,g.status, g.rowids, g.gst_vip, g.remark, g.posnopost,  gf.picture, gf.signname, gf.gst_srmk, g.rmtype, gf.gst_picture_file, gf.gst_signature_pic_file, g.rsvnno, g.reservno,  g.lockf1, g.lockf2, g.lockf3, g.lockf4 FROM guest g LEFT JOIN guestprofile gf ON g.guestno=gf.guestno WHERE status='I' " _
            & sConditionTextStart _
            & "ORDER BY " _
            & sFieldName _
            & ",g.room ASC,g.no_ofroom DESC "
        Return dbUtil.List(sSQLCommand, objCMCCnn)
    End Function

    ''' <summary>
    ''' Looks up charmst accounts by AR number, name or telephone, using the same exact or partial
    ''' rule as the guest search. Results are ordered by the chosen field and then by rowids.
    ''' </summary>
    Public Shared Function CMC_SearchARAccountDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objARCMCCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal searchText As String, ByVal searchType As GlobalVariable.searchARAccountType, ByVal isPartial As Boolean) As DataTable
        Dim sFieldName As String
        Dim sConditionTextStart As String
        Select Case searchType
            Case GlobalVariable.searchARAccountType.ARNo
                If isPartial = True Then
                    sConditionTextStart = " AND mst_arno Like '%" & ReplaceSuitableStringForSQL(searchText) & "%' "
                Else
                    sConditionTextStart = " AND mst_arno = '" & ReplaceSuitableStringForSQL(searchText) & "' "
                End If
                sFieldName = "mst_arno"
            Case GlobalVariable.searchARAccountType.Name
                If isPartial = True Then
                    sConditionTextStart = " AND mst_name Like '%" & ReplaceSuitableStringForSQL(searchText) & "%' "
                Else
                    sConditionTextStart = " AND mst_name = '" & ReplaceSuitableStringForSQL(searchText) & "' "
                End If
                sFieldName = "mst_name"
            Case GlobalVariable.searchARAccountType.Telephone
                If isPartial = True Then
                    sConditionTextStart = " AND mst_tel Like '%" & ReplaceSuitableStringForSQL(searchText) & "%' "
                Else
                    sConditionTextStart = " AND mst_tel = '" & ReplaceSuitableStringForSQL(searchText) & "' "
                End If
                sFieldName = "mst_tel"
            Case Else
                sConditionTextStart = ""
                sFieldName = ""
        End Select

        Dim sSQLCommand As String
        ' WHERE 1=1 lets each condition start with AND, so the first condition needs no special
        ' case. An empty condition lists every charmst row.
        sSQLCommand = "SELECT mst_arno, mst_acno, mst_name, mst_add1, mst_add2, mst_add3, mst_add4, mst_tel, mst_fax, rowids FROM charmst WHERE 1=1 " _
            & sConditionTextStart _
            & "ORDER BY " _
            & sFieldName _
            & ",rowids "

        Return dbUtil.List(sSQLCommand, objARCMCCnn)
    End Function


    ''' <summary>
    ''' Inserts one foliotran row from the given values and returns sqlExecute's result. Text values
    ''' are quoted, but tran_Date and originalDate are concatenated unquoted and must be ready-made
    ''' SQL date expressions. Whatever the caller passes, vattype is written as 'Y' and
    ''' outlet_tranno as 0.
    ''' </summary>
    Public Shared Function CMC_InsertFolioTran(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCMCCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal folioNo As Integer, ByVal guestRowID As Integer, ByVal reserveNo As Integer, ByVal tran_Date As String, ByVal rsvnNo As Integer, ByVal roomNo As String, ByVal guestNo As Integer, ByVal tran_Code As String, ByVal transReference As String, ByVal paymentFlag As String, ByVal amount As Decimal, ByVal folioSeq As Integer, ByVal original_Amount As Decimal, ByVal tranUser As String, ByVal tranNo As Integer, ByVal remark As String, ByVal transTime As String, ByVal VATAmount As Decimal, ByVal serviceChargeAmount As Decimal, ByVal billRemark As String, ByVal description As String, ByVal VATPercent As Decimal, ByVal serviceChargePercent As Decimal, ByVal calTaxFrom As String, ByVal checkNo As String, ByVal posPayCode As String, ByVal discountAmount As Decimal, ByVal taxCalcType As String, ByVal addtionalTax As Decimal, ByVal addtionalTaxPercent As Decimal, ByVal originalDate As String, ByVal creditCardNo As String, ByVal outletCode As String, ByVal sourceDB As String, ByVal payRemark2 As String) As Integer
        ' Keeps only the first 50 characters of payRemark2. A 60-character remark is stored as its
        ' first 50; a remark of 50 or fewer characters is stored unchanged.
        payRemark2 = Mid(payRemark2, 1, 50)
        Dim sSQLCommand As String = "INSERT INTO foliotran(foliono, gstrowids, reservno, tran_date, rsvnno, room_no, guestno, tran_code, reference, payf, amount, folio_seq," & _
            " org_amount, tranuser, tranno, remark, tran_time, vat_amt, serv_amt, billremark, description, vat_per, serv_per, vattype, caltaxfrom, checkno, pos_paycode, discountamt, taxcalctype, additiontax, additiontaxper," & _
            " original_date, creditcard_no, outletcode, source_db, outlet_tranno, payremark2) VALUES(" & folioNo & ", " & guestRowID & ", " & reserveNo & ", " & tran_Date & ", " & rsvnNo & ", '" & ReplaceSuitableStringForSQL(roomNo) & "', " & guestNo & ", '" & ReplaceSuitableStringForSQL(tran_Code) & "', '" & _
            ReplaceSuitableStringForSQL(transReference) & "', '" & ReplaceSuitableStringForSQL(paymentFlag) & "', " & amount & ", " & folioSeq & ", " & original_Amount & ", '" & _
            ReplaceSuitableStringForSQL(tranUser) & "', " & tranNo & ", '" & ReplaceSuitableStringForSQL(remark) & "', '" & ReplaceSuitableStringForSQL(transTime) & "', " & _
            VATAmount & ", " & serviceChargeAmount & ", '" & ReplaceSuitableStringForSQL(billRemark) & "', '" & ReplaceSuitableStringForSQL(description) & "', " & _
            VATPercent & ", " & serviceChargePercent & ", 'Y', '" & ReplaceSuitableStringForSQL(calTaxFrom) & "', '" & ReplaceSuitableStringForSQL(checkNo) & "', '" & ReplaceSuitableStringForSQL(posPayCode) & "', " & discountAmount & ", '" & ReplaceSuitableStringForSQL(taxCalcType) & "', " & addtionalTax & ", " & addtionalTaxPercent & ", " & originalDate & ", '" & ReplaceSuitableStringForSQL(creditCardNo) & "', '" & ReplaceSuitableStringForSQL(outletCode) & "', '" & ReplaceSuitableStringForSQL(sourceDB) & "', 0, '" & ReplaceSuitableStringForSQL(payRemark2) & "') "
        Return dbUtil.sqlExecute(sSQLCommand, objCMCCnn)
    End Function
    ''' <summary>
    ''' Writes one ac_transfer row, and several values land in two or three columns. amount fills
    ''' deb_amt, org_amt and deb_oldamt; nonVATAmount fills deb_nvat and deb_onvat; VATAmount fills
    ''' deb_vat and deb_oldvat. deb_xfer is written as 0, and docNo and rowID are stored exactly as
    ''' given, with no key generated here.
    ''' </summary>
    Public Shared Function CMC_InsertACTransfer(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCMCCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal docNo As String, ByVal rowID As Integer, ByVal transDate As String, _
                                                ByVal acctCode As String, ByVal acctDesc As String, ByVal accGuest As String, ByVal transReference As String, _
                                                ByVal nonVATAmount As Decimal, ByVal VATAmount As Decimal, ByVal amount As Decimal, ByVal remark As String, ByVal mstARNumber As String, ByVal payType As String, ByVal folioSeq As Integer, ByVal creditCardNo As String) As Integer
        ' Columns follow a different order from the parameters: acctCode goes to deb_dept,
        ' transReference to deb_refer, acctDesc to deb_desc and accGuest to deb_gst. When editing,
        ' keep the VALUES list aligned position by position with the column list.
        Dim sSQLCommand As String = "INSERT INTO ac_transfer(docno, rowid, trandate, deb_dept, deb_refer, deb_desc, deb_gst, deb_nvat, deb_vat, deb_amt, org_amt, deb_rmk, mst_arno, deb_onvat, deb_oldamt, deb_oldvat, deb_xfer, paytype, folio_seq, crcardno) VALUES('" _
            & ReplaceSuitableStringForSQL(docNo) & "', " & rowID & ", " & transDate & ", '" & ReplaceSuitableStringForSQL(acctCode) & "',  '" & ReplaceSuitableStringForSQL(transReference) & "', '" _
            & ReplaceSuitableStringForSQL(acctDesc) & "', '" & ReplaceSuitableStringForSQL(accGuest) & "', " & nonVATAmount & ", " & VATAmount & ", " & amount _
            & ", " & amount & ", '" & ReplaceSuitableStringForSQL(remark) & "', '" _
            & ReplaceSuitableStringForSQL(mstARNumber) & "', " & nonVATAmount & ", " & amount & ", " & VATAmount & ", 0, '" & ReplaceSuitableStringForSQL(payType) & "', " & folioSeq & ", '" & ReplaceSuitableStringForSQL(creditCardNo) & "' ) "
        Return dbUtil.sqlExecute(sSQLCommand, objCMCCnn)
    End Function

    ''' <summary>
    ''' Appends one translog row recording a change: user, field, task, job, table, action, and old
    ''' and new info. logDate and logHDate are inserted unquoted as SQL date expressions, while
    ''' logTime is quoted text. rowID is written as given and is not generated here.
    ''' </summary>
    Public Shared Function CMC_InsertTransLog(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCMCCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal rowID As Integer, ByVal logDate As String, ByVal logHDate As String, _
                                              ByVal logRsvn As Integer, ByVal reserveNo As Integer, ByVal dataID As Integer, ByVal guestNo As Integer, _
                                              ByVal logUser As String, ByVal logField As String, ByVal logTask As String, ByVal jobID As String, ByVal tableName As String, _
                                              ByVal logAction As String, ByVal logOInfo As String, ByVal logNInfo As String, ByVal logTime As String) As Integer
        Dim sSQLCommand As String = "INSERT INTO translog(rowids, log_date, log_hdate, log_rsvn, reserveno, data_id, guestno, log_user, log_field," _
            & " log_task, job_id, tablename, log_action, log_oinfo, log_ninfo, log_time) VALUES(" & rowID & ", " & logDate _
            & ", " & logHDate & ", " & logRsvn & ", " & reserveNo & ", " & dataID & ", " & guestNo _
            & ", '" & ReplaceSuitableStringForSQL(logUser) & "', '" & ReplaceSuitableStringForSQL(logField) _
            & "', '" & ReplaceSuitableStringForSQL(logTask) & "', '" & ReplaceSuitableStringForSQL(jobID) & "', '" & ReplaceSuitableStringForSQL(tableName) _
            & "', '" & ReplaceSuitableStringForSQL(logAction) & "', '" & _
            ReplaceSuitableStringForSQL(logOInfo) & "', '" & _
            ReplaceSuitableStringForSQL(logNInfo) & "', '" & _
            ReplaceSuitableStringForSQL(logTime) & "') "
        Return dbUtil.sqlExecute(sSQLCommand, objCMCCnn)
    End Function

    ''' <summary>
    ''' Writes one posinfdetail row for a POS posting. The per-posting total, service charge, VAT,
    ''' discount and excise amounts are numeric. The acc_ amounts, however, arrive as strings and
    ''' are stored quoted, so the caller decides their format. posDate is inserted unquoted as a SQL
    ''' date expression.
    ''' </summary>
    Public Shared Function CMC_InsertPOSInfoDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCMCCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal tranNo As Integer, ByVal outletCode As String, ByVal shiftCode As String, ByVal checkNo As String, ByVal majorGroup As String, ByVal minorGroup As String, _
                                                   ByVal tran_Code As String, ByVal description As String, ByVal totalPriceAmount As Decimal, ByVal serviceChargeAmount As Decimal, _
                                                   ByVal VATAmount As Decimal, ByVal discountAmount As Decimal, ByVal accTotalAmount As String, ByVal accDiscountAmount As String, ByVal accServiceChargeAmount As String, _
                                                   ByVal accVATAmount As String, ByVal posBy As String, ByVal posTime As String, ByVal posDate As String, _
                                                   ByVal status As String, ByVal rowIDs As Integer, ByVal offLine As String, ByVal exciseAmount As Decimal, ByVal accExciseAmount As String) As Integer
        Dim sSQLCommand As String = "Insert INTO posinfdetail(tranno, outletcode, shiftcode, checkno, majorgroup, minorgroup, tran_code, description, totalamt," & _
            " servamt, vatamt, discountamt, acc_totalamt, acc_discountamt, acc_servamt, acc_vatamt, postby, posttime," & _
                " posdate, status, rowids, offline, exciseamt, acc_exciseamt) VALUES(" & tranNo & ", '" _
                & ReplaceSuitableStringForSQL(outletCode) & "', '" & ReplaceSuitableStringForSQL(shiftCode) & "', '" & ReplaceSuitableStringForSQL(checkNo) & "', '" & ReplaceSuitableStringForSQL(majorGroup) & "', '" & ReplaceSuitableStringForSQL(minorGroup) & "', '" & ReplaceSuitableStringForSQL(tran_Code) & "', '" & _
                ReplaceSuitableStringForSQL(description) & "', " & totalPriceAmount & ", " & serviceChargeAmount & ", " & VATAmount & ", " & _
                discountAmount & ", '" & ReplaceSuitableStringForSQL(accTotalAmount) & "', '" & ReplaceSuitableStringForSQL(accDiscountAmount) & "', '" & _
                ReplaceSuitableStringForSQL(accServiceChargeAmount) & "', '" & ReplaceSuitableStringForSQL(accVATAmount) & "', '" & ReplaceSuitableStringForSQL(posBy) & "', '" & _
                ReplaceSuitableStringForSQL(posTime) & "', " & posDate & ", '" & ReplaceSuitableStringForSQL(status) & "', " & _
                rowIDs & ", '" & ReplaceSuitableStringForSQL(offLine) & "', " & exciseAmount & ", '" & ReplaceSuitableStringForSQL(accExciseAmount) & "') "
        Return dbUtil.sqlExecute(sSQLCommand, objCMCCnn)
    End Function
    ''' <summary>
    ''' Works out the next running number for columnName in tableName: MAX(column) plus one, or 1
    ''' when the table is empty or the maximum is NULL. With compareInTableRunNo set, it also reads
    ''' runno from tablerunno for the same table and field, keeps the larger of the two, and writes
    ''' the chosen number back to tablerunno.
    ''' </summary>
    Public Shared Function CMC_GetMaxRunningNo(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCMCCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal tableName As String, ByVal columnName As String, ByVal compareInTableRunNo As Boolean, ByVal isUpdateValue As Boolean) As Integer
        ' tableName and columnName become identifiers inside this statement, so they must name an
        ' existing table and column.
        Dim sSQLCommand As String = "Select Max(" & columnName & ") as MaxID From " & tableName
        Dim dtCMC As DataTable = dbUtil.List(sSQLCommand, objCMCCnn)
        Dim runningNo As Integer
        If dtCMC.Rows.Count = 0 Then
            runningNo = 1
        Else
            If IsDBNull(dtCMC.Rows(0).Item("MaxID")) = True Then
                runningNo = 1
            Else
                ' DataRow items are Object, so the + 1 relies on VB's implicit conversion of the
                ' stored maximum to a number. A maximum of 41 gives 42.
                runningNo = dtCMC.Rows(0).Item("MaxID") + 1
            End If
        End If
        Dim runningNoInTable As Integer
        If compareInTableRunNo = False Then
            runningNoInTable = 0
        Else
            sSQLCommand = "Select runno as MaxID From tablerunno Where theruntable = '" & ReplaceSuitableStringForSQL(tableName) & "' AND therunfield = '" & ReplaceSuitableStringForSQL(columnName) & "' "
            dtCMC = dbUtil.List(sSQLCommand, objCMCCnn)
            If dtCMC.Rows.Count = 0 Then
                runningNoInTable = 0
            Else
                If IsDBNull(dtCMC.Rows(0).Item("MaxID")) = True Then
                    runningNoInTable = 0
                Else
                    ' One is also added to the stored runno, which treats it as the last number
                    ' used; a runno of 50 yields 51.
                    runningNoInTable = dtCMC.Rows(0).Item("MaxID") + 1
                End If
            End If
        End If
        ' Worked case: a MAX of 41 gives 42 and a runno of 50 gives 51, so 51 wins and is
        ' returned. With compareInTableRunNo False, the table value is 0, so a positive MAX-based
        ' number is always kept.
        If runningNoInTable > runningNo Then
            runningNo = runningNoInTable
        End If
        ' Writing the chosen number back makes a later call read it as the last number used. After
        ' 51 is stored, the next call gets at least 52. The UPDATE changes nothing when tablerunno
        ' has no row for the table and field, and no row is created here.
        If compareInTableRunNo = True Then
            sSQLCommand = "Update tablerunno Set runno = " & runningNo & " Where theruntable = '" & ReplaceSuitableStringForSQL(tableName) & "' AND therunfield = '" & ReplaceSuitableStringForSQL(columnName) & "' "
            dbUtil.sqlExecute(sSQLCommand, objCMCCnn)
        End If
        Return runningNo
    End Function

    Public Shared Function CMC_GetTranList(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCMCCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal code As String) As DataTable
        ' Returns every tranlist row whose code equals the given text; an unknown code gives an
        ' empty table.
        Dim sSQLCommand As String = "Select * From tranlist Where code = '" & ReplaceSuitableStringForSQL(code) & "' "
        Return dbUtil.List(sSQLCommand, objCMCCnn)
    End Function

    Public Shared Function CMC_GetGroupOfTranList(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCMCCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal groupOfCode As String) As DataTable
        ' groupOfCode is inserted verbatim inside IN ( ), so the caller must pass a ready SQL list
        ' of quoted, comma-separated codes, such as 'A1','B2'. An empty string leaves IN ( ) with
        ' nothing inside, which MySQL does not accept.
        Dim sSQLCommand As String = "Select * From tranlist Where code IN (" & groupOfCode & ") "
        Return dbUtil.List(sSQLCommand, objCMCCnn)
    End Function
    Public Shared Function CMC_GetARAccount(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCMCCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal code As String) As DataTable
        ' Follows the same pattern as CMC_GetTranList, reading aracct rows matched on acct_code.
        Dim sSQLCommand As String = "Select * From aracct Where acct_code = '" & ReplaceSuitableStringForSQL(code) & "' "
        Return dbUtil.List(sSQLCommand, objCMCCnn)
    End Function
    ''' <summary>
    ''' Reads the whole PMSCMC_ConfigSetting table. Any exception, such as a missing table, is
    ''' caught, and an empty DataTable with no columns is returned. Callers must check Rows.Count
    ''' before reading a setting.
    ''' </summary>
    Public Shared Function GetPMSCMCSetting(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection) As DataTable
        Dim dtSetting As DataTable
        Try
            Dim sSQLCommand As String = "Select * From PMSCMC_ConfigSetting "
            dtSetting = dbUtil.List(sSQLCommand, objCnn)
        Catch ex As Exception
            dtSetting = New DataTable
        End Try
        Return dtSetting
    End Function
    Public Shared Function DeleteCMCPMSPaymentRoomInfo(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Integer
        ' Removes every room-charge payment row stored for one POS transaction, identified by its
        ' TransactionID and ComputerID pair. Calling this before InsertCMCPMSPaymentRoomInfo lets
        ' a transaction be written again without leftover rows.
        Dim sSQLCommand As String = "Delete From PMSCMC_PaymentRoomInfo Where TransactionID = " & transID & " AND ComputerID = " & transComID
        Return dbUtil.sqlExecute(sSQLCommand, objCnn)
    End Function
    Public Shared Function InsertCMCPMSPaymentRoomInfo(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, _
                                                       ByVal transComID As Integer, ByVal shopID As Integer, ByVal saleDate As String, ByVal payDetailID As Integer, _
                                                       ByVal paymentAmount As Decimal, ByVal payTypeID As Integer, ByVal isChargeToRoom As Integer, ByVal cmcTranCode As String, _
                                                       ByVal cmcVAT As Decimal, ByVal cmcServiceCharge As Decimal, ByVal folioSeq As Integer, ByVal reveunuTranNo As Integer, _
                                                       ByVal paymentTranNo As Integer, ByVal guestRowID As Integer, ByVal roomNo As String) As Integer
        ' Records how one POS payment line (PayDetailID) was posted as a room charge: tran code,
        ' VAT and service charge, folio sequence, revenue and payment tran numbers, guest row and
        ' room. isChargeToRoom is stored as an integer flag, and saleDate goes in unquoted as a
        ' SQL date expression.
        Dim sSQLCommand As String = "Insert INTO PMSCMC_PaymentRoomInfo(TransactionID, ComputerID, PayDetailID, ShopID, SaleDate, PaymentAmount, " _
            & "PayTypeID, IsChargeToRoom, CMC_TranCode, CMC_VATAmount, CMC_ServiceChargeAmount, " _
            & "CMC_FolioSeq, CMC_RevenueTranNo, CMC_PaymentTranNo, Room_RowID, CMC_RoomNo) " _
            & "VALUES(" & transID & ", " _
            & transComID & ", " _
            & payDetailID & ", " _
            & shopID & ", " _
            & saleDate & ", " _
            & paymentAmount & ", " _
            & payTypeID & ", " _
            & isChargeToRoom & ", '" _
            & ReplaceSuitableStringForSQL(cmcTranCode) & "', " _
            & cmcVAT & ", " _
            & cmcServiceCharge & ", " _
            & folioSeq & ", " _
            & reveunuTranNo & ", " _
            & paymentTranNo & ", " _
            & guestRowID & ", '" _
            & ReplaceSuitableStringForSQL(roomNo) & "' ) "
        Return dbUtil.sqlExecute(sSQLCommand, objCnn)
    End Function

    Public Shared Function DeleteCMCPMSPaymentARAccountInfo(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Integer
        ' The AR-account counterpart of DeleteCMCPMSPaymentRoomInfo, matching rows on the same
        ' TransactionID and ComputerID pair.
        Dim sSQLCommand As String = "Delete From PMSCMC_PaymentARAccountInfo Where TransactionID = " & transID & " AND ComputerID = " & transComID
        Return dbUtil.sqlExecute(sSQLCommand, objCnn)
    End Function
    Public Shared Function InsertCMCPMSPaymentARAccountInfo(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, _
                                                            ByVal transComID As Integer, ByVal shopID As Integer, ByVal saleDate As String, ByVal payDetailID As Integer, _
                                                            ByVal paymentAmount As Decimal, ByVal payTypeID As Integer, ByVal acctCode As String, _
                                                            ByVal acctDesc As String, ByVal accGuest As String, ByVal transReference As String, _
                                                            ByVal nonVATAmount As Decimal, ByVal VATAmount As Decimal, ByVal amount As Decimal, ByVal remark As String, _
                                                            ByVal mstARNumber As String, ByVal payType As String, ByVal folioSeq As Integer, ByVal creditCardNo As String, ByVal arRowID As Integer, ByVal arDocNo As String) As Integer
        ' Stores the account fields that CMC_InsertACTransfer also writes (dept, refer, desc,
        ' guest, non-VAT, VAT, amount, remark, AR number, pay type, folio sequence, card number),
        ' together with the POS transaction key, payment line, AR_RowID and AR_DocNo. As there,
        ' acctCode goes to CMC_Dept, transReference to CMC_Refer and acctDesc to CMC_Desc, so keep
        ' columns and values aligned.
        Dim sSQLCommand As String = "Insert INTO PMSCMC_PaymentARAccountInfo(TransactionID, ComputerID, PayDetailID, ShopID, SaleDate, PaymentAmount, " _
            & "PayTypeID, CMC_Dept, CMC_Refer, CMC_Desc, CMC_Gst, CMC_NVAT, CMC_VAT, CMC_Amount, CMC_Rmk, CMC_MST_ARNo, CMC_PayType, CMC_FolioSeq, CMC_CRCardNo, AR_RowID, AR_DocNo) " _
            & "VALUES(" & transID & ", " _
            & transComID & ", " _
            & payDetailID & ", " _
            & shopID & ", " _
            & saleDate & ", " _
            & paymentAmount & ", " _
            & payTypeID & ", '" _
            & ReplaceSuitableStringForSQL(acctCode) & "', '" & _
            ReplaceSuitableStringForSQL(transReference) & "', '" _
            & ReplaceSuitableStringForSQL(acctDesc) & "', '" & ReplaceSuitableStringForSQL(accGuest) & "', " & nonVATAmount & ", " & VATAmount & ", " & amount _
            & ", '" & ReplaceSuitableStringForSQL(remark) & "', '" _
            & ReplaceSuitableStringForSQL(mstARNumber) & "', '" & ReplaceSuitableStringForSQL(payType) & "', " & folioSeq & ", '" & ReplaceSuitableStringForSQL(creditCardNo) & "', " & arRowID & ", '" & ReplaceSuitableStringForSQL(arDocNo) & "' )"
        Return dbUtil.sqlExecute(sSQLCommand, objCnn)
    End Function

    Public Shared Function InsertCMCPMSExportTransactionLog(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, _
                                                            ByVal transComID As Integer, ByVal shopID As Integer, ByVal saleDate As String, ByVal exportDateTime As String, ByVal exportToAPI As Integer) As Integer
        ' Deleting before inserting keeps at most one log row per TransactionID and ComputerID
        ' from this method. Exporting a transaction again replaces its ExportDateTime and
        ' ExportToCMCAPI values instead of adding a second row. The delete's result is ignored and
        ' the insert's result is returned; saleDate and exportDateTime go in unquoted.
        Dim sSQLCommand As String = "Delete From PMSCMC_ExportTransactionLog Where TransactionID = " & transID & " AND ComputerID = " & transComID
        dbUtil.sqlExecute(sSQLCommand, objCnn)
        sSQLCommand = "Insert INTO PMSCMC_ExportTransactionLog(TransactionID, ComputerID, ShopID, SaleDate, ExportDateTime, ExportToCMCAPI) " _
            & "VALUES(" & transID & ", " _
            & transComID & ", " _
            & shopID & ", " _
            & saleDate & ", " _
            & exportDateTime & ", " _
            & exportToAPI & ") "
        Return dbUtil.sqlExecute(sSQLCommand, objCnn)
    End Function
    Public Shared Function IsTransactionInCMCPMSExportTransactionLog(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Boolean
        ' Returns True when at least one export log row exists for the transaction and computer
        ' pair, as it does once InsertCMCPMSExportTransactionLog has run for it.
        Dim sSQLCommand As String = "Select * From PMSCMC_ExportTransactionLog Where TransactionID = " & transID & " AND ComputerID = " & transComID
        Dim dtCheck As DataTable = dbUtil.List(sSQLCommand, objCnn)
        If dtCheck.Rows.Count = 0 Then
            Return False
        Else
            Return True
        End If
    End Function
    Public Shared Function ListAllCMCPMSPaymentMapping(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal shopID As Integer) As DataTable
        Dim selText As String
        ' When the check reports that PMSCMC_PaymentMapping has no CreditCardTypeID column, a
        ' constant 0 column with that name is selected instead. This keeps the ORDER BY valid and
        ' lets callers read CreditCardTypeID either way.
        If POSDBSQLFront.POSUtilSQL.IsFieldNameExist(dbUtil, objCnn, "PMSCMC_PaymentMapping", "CreditCardTypeID") = False Then
            selText = ", 0 as CreditCardTypeID "
        Else
            selText = ""
        End If
        ' Rows are limited to one shop (ProductLevelID) and sorted by pay type, then card type, so
        ' all mappings for one pay type sit together.
        Dim sSQLCommand As String = "Select p.* " & selText & " From PMSCMC_PaymentMapping p Where ProductLevelID = " & shopID & " Order By PayTypeID, CreditCardTypeID "
        Return dbUtil.List(sSQLCommand, objCnn)
    End Function

    Public Shared Function ListAllCMCPMSShiftMapping(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal shopID As Integer) As DataTable
        ' Returns the shift mappings for one shop, ordered by ShiftID.
        Dim sSQLCommand As String = "Select * From PMSCMC_ShiftMapping Where ProductLevelID = " & shopID & " Order By ShiftID "
        Return dbUtil.List(sSQLCommand, objCnn)
    End Function
    Public Shared Function GetTransactionDetailForSendData(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, _
                                                         ByVal transComID As Integer) As DataTable
        Dim sSQLCommand As String
        ' Reads the exported copy of one transaction with its shop code and name. The outlet
        ' mapping is a LEFT JOIN, so OutletCode is NULL when the shop has no PMSCMC_OutletMapping
        ' row. The ProductLevel join is inner, so a transaction whose shop row is missing is not
        ' returned.
        sSQLCommand = "Select ot.*, pl.ProductLevelCode, pl.ProductLevelName, pm.OutletCode From Export_Sale_OrderTransaction ot INNER JOIN ProductLevel pl ON ot.ShopID = pl.ProductLevelID " & _
            " LEFT OUTER JOIN PMSCMC_OutletMapping pm ON pl.ProductLevelID = pm.ProductLevelID" & _
            " Where ot.TransactionID = " & transID & " AND ot.ComputerID = " & transComID
        Return dbUtil.List(sSQLCommand, objCnn)
    End Function
    Public Shared Function GetOtherIncomeTransactionDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, _
                                                         ByVal transComID As Integer) As DataTable
        Dim sSQLCommand As String
        ' Lists the other-income lines of one transaction with their income code and name. Lines
        ' whose IncomeTypeID has no OtherIncomeType row are left out by the inner join.
        sSQLCommand = "Select oti.*, oi.IncomeCode, oi.IncomeName From OrderTransactionOtherIncomeDetail oti INNER JOIN OtherIncomeType oi ON oti.IncomeTypeID = oi.IncomeTypeID" & _
            " Where oti.TransactionID = " & transID & " AND oti.ComputerID = " & transComID
        Return dbUtil.List(sSQLCommand, objCnn)
    End Function
    Public Shared Function GetPaidStaffData(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, _
                                                         ByVal transComID As Integer, ByVal isFrontTable As Boolean) As DataTable
        Dim sSQLCommand As String
        Dim sTableName As String
        ' isFrontTable switches between the Front and regular transaction tables, the same switch
        ' used here for PayDetail and OrderDetail. The LEFT JOIN keeps the row with NULL staff
        ' columns when PaidStaffID matches no staff.
        If isFrontTable = True Then
            sTableName = "OrderTransactionFront"
        Else
            sTableName = "OrderTransaction"
        End If
        sSQLCommand = "Select ot.PaidStaffID, s.StaffCode, s.StaffFirstName From " & sTableName & " ot LEFT OUTER JOIN Staffs s ON s.StaffID = ot.PaidStaffID" & _
            " Where ot.TransactionID = " & transID & " AND ot.ComputerID = " & transComID
        Return dbUtil.List(sSQLCommand, objCnn)
    End Function
    Public Shared Function ListAllTransactionDetailForSendData(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal shopID As Integer, ByVal startSaleDate As String, _
                                                               ByVal endSleDate As String, ByVal listOnlyNotSendYet As Boolean) As DataTable
        Dim sSQLCommand As String

        ' These statuses, joined into a comma list for IN ( ), are the only ones listed;
        ' transactions in any other status are skipped.
        Dim sTransactionStatus As String = GlobalVariable.transactionStatusID.RefundSaleVoidPayment & ", " & _
                                            GlobalVariable.transactionStatusID.OpenOrder & ", " & _
                                            GlobalVariable.transactionStatusID.OpenAdvanceOrder & ", " & _
                                            GlobalVariable.transactionStatusID.OpenOrderCanServeAdvanceOrder & ", " & _
                                            GlobalVariable.transactionStatusID.ClosePayed & ", " & _
                                            GlobalVariable.transactionStatusID.LineManPaidAsCashier
        Dim sJoinExportLogText As String
        Dim sExportLogCondText As String
        ' When only unsent transactions are wanted, the export log is LEFT JOINed and rows whose
        ' ex.SaleDate is NULL are kept, meaning transactions with no log row. This depends on
        ' every log row having a non-NULL SaleDate, which InsertCMCPMSExportTransactionLog writes
        ' from its saleDate expression.
        If listOnlyNotSendYet = False Then
            sJoinExportLogText = ""
            sExportLogCondText = ""
        Else
            sJoinExportLogText = " LEFT OUTER JOIN PMSCMC_ExportTransactionLog ex ON ot.TransactionID = ex.TransactionID AND ot.ComputerID = ex.ComputerID "
            sExportLogCondText = " AND ex.SaleDate IS NULL "
        End If
        ' The DocumentType join picks the header text in LangID 1. A GlobalPOSVoidBill document
        ' matches the global row (ShopID 0) for the closing computer; any other type matches the
        ' shop's own row (ComputerID 0). The sale-date bounds are inclusive and unquoted, and
        ' ReceiptID <> 0 drops transactions without a receipt. Rows come in sale-date, then
        ' paid-time order.
        sSQLCommand = "Select ot.*, pl.ProductLevelCode, pl.ProductLevelName, pm.OutletCode, dt.DocumentTypeHeader " & _
            "From OrderTransaction ot INNER JOIN ProductLevel pl ON ot.ShopID = pl.ProductLevelID " & _
            " LEFT OUTER JOIN PMSCMC_OutletMapping pm ON pl.ProductLevelID = pm.ProductLevelID " & _
            " LEFT OUTER JOIN DocumentType dt ON dt.DocumentTypeID = ot.DocType AND dt.LangID = 1 AND " & _
            " ((dt.ShopID = 0 AND dt.ComputerID = ot.CloseComputerID AND ot.DocType = " & GlobalVariable.transactionType.GlobalPOSVoidBill & ") OR " & _
            " (dt.ShopID = ot.ShopID AND dt.ComputerID = 0 AND ot.DocType <> " & GlobalVariable.transactionType.GlobalPOSVoidBill & ")) " & _
            sJoinExportLogText & _
            "Where ot.SaleDate >= " & startSaleDate & " AND ot.SaleDate <= " & endSleDate & _
            " AND ot.ShopID = " & shopID & _
            " AND  ot.TransactionStatusID IN (" & sTransactionStatus & ")" & _
            " AND ot.ReceiptID <> 0  " & _
            sExportLogCondText & _
            "Order By ot.SaleDate, ot.PaidTime "
        Return dbUtil.List(sSQLCommand, objCnn)
    End Function
    Public Shared Function GetTransactionPaymentDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal isFrontTable As Boolean) As DataTable
        Dim sSQLCommand As String
        Dim sTableName As String
        If isFrontTable = True Then
            sTableName = "PayDetailFront"
        Else
            sTableName = "PayDetail"
        End If
        ' The comma join with PayType acts as an inner join, so a payment line whose PayTypeID has
        ' no PayType row is not returned. The constant '' AS RoomNo adds an empty RoomNo column to
        ' the result table. Lines are ordered by PayDetailID.
        sSQLCommand = "Select pd.*, pt.PayTypeCode, pt.DisplayName, '' as RoomNo From " & sTableName & " pd, PayType pt " & _
            "Where pd.TransactionID = " & transID & " AND pd.ComputerID = " & transComID & " AND pd.PayTypeID = pt.TypeID " & _
            " Order By pd.PayDetailID "
        Return dbUtil.List(sSQLCommand, objCnn)
    End Function
    Public Shared Function GetPaymentByOrderDetailMappingProductGroup(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, _
                                                                         ByVal transComID As Integer, ByVal shiftID As Integer, _
                                                                         ByVal shiftShopID As Integer, ByVal isFrontTable As Boolean) As DataTable
        Dim sSQLCommand As String
        Dim sTableName As String
        If isFrontTable = True Then
            sTableName = "OrderDetailFront"
        Else
            sTableName = "OrderDetail"
        End If
        sSQLCommand = "Select epd.PayDetailID, epd.PayTypeID, IF (pg.TranCode IS NULL, '', pg.TranCode) as TranCode, Sum(PayPrice) as PayPrice " & _
            "From Export_Sale_PaymentByOrderDetail epd INNER JOIN Products p ON epd.ProductID = p.ProductID " & _
            " INNER JOIN ProductDept pd ON pd.ProductDeptID = p.ProductDeptID " & _
            " LEFT OUTER JOIN PMSCMC_ProductGroupMapping pg ON pd.ProductGroupID = pg.ProductGroupID AND pg.ShiftID = " & shiftID & " AND " & _
                " pg.ProductLevelID = " & shiftShopID & _
            " Where epd.TransactionID = " & transID & " AND epd.ComputerID = " & transComID & " " & _
            " Group By epd.PayDetailID, epd.PayTypeID, IF (pg.TranCode IS NULL, '', pg.TranCode) " & _
            " Order By epd.PayDetailID "

        ' Splits each payment line's amount by tran code. The first half handles real products
        ' (ProductID <> 0), reaching the mapping through product, department and product group.
        ' The second half handles ProductID = 0 lines through the order detail's
        ' OtherProductGroupID. Lines with no mapping for this shift and shop get TranCode ''. The
        ' outer query adds up rows sharing PayDetailID, PayTypeID and TranCode.
        sSQLCommand = "Select epd.PayDetailID, epd.PayTypeID, epd.TranCode, Sum(PayPrice) as PayPrice, Sum(PayPriceVAT) as PayPriceVAT From " & _
            "(Select epd.PayDetailID, epd.PayTypeID, IF (pg.TranCode IS NULL, '', pg.TranCode) as TranCode, " & _
            " Sum(PayPrice) as PayPrice, Sum(PayPriceVAT) as PayPriceVAT " & _
            "From Export_Sale_PaymentByOrderDetail epd INNER JOIN Products p ON epd.ProductID = p.ProductID " & _
            " INNER JOIN ProductDept pd ON pd.ProductDeptID = p.ProductDeptID " & _
            " LEFT OUTER JOIN PMSCMC_ProductGroupMapping pg ON pd.ProductGroupID = pg.ProductGroupID AND pg.ShiftID = " & shiftID & " AND " & _
                " pg.ProductLevelID = " & shiftShopID & _
            " Where epd.TransactionID = " & transID & " AND epd.ComputerID = " & transComID & " AND epd.ProductID <> 0 " & _
            " Group By epd.PayDetailID, epd.PayTypeID, IF (pg.TranCode IS NULL, '', pg.TranCode) " & _
            " UNION " & _
            "Select epd.PayDetailID, epd.PayTypeID, IF (pg.TranCode IS NULL, '', pg.TranCode) as TranCode, " & _
            " Sum(PayPrice) as PayPrice, Sum(PayPriceVAT) as PayPriceVAT " & _
            "From " & sTableName & " od INNER JOIN Export_Sale_PaymentByOrderDetail epd ON " & _
                " od.TransactionID = epd.TransactionID AND od.ComputerID = epd.ComputerID AND od.OrderDetailID = epd.OrderDetailID " & _
            " LEFT OUTER JOIN PMSCMC_ProductGroupMapping pg ON od.OtherProductGroupID = pg.ProductGroupID AND pg.ShiftID = " & shiftID & " AND " & _
                " pg.ProductLevelID = " & shiftShopID & _
            " Where epd.TransactionID = " & transID & " AND epd.ComputerID = " & transComID & _
            " AND epd.ProductID = 0 " & _
            " Group By epd.PayDetailID, epd.PayTypeID, IF (pg.TranCode IS NULL, '', pg.TranCode)" & _
            ") epd Group By epd.PayDetailID, epd.PayTypeID, epd.TranCode " & _
            " Order By epd.PayDetailID "

        Return dbUtil.List(sSQLCommand, objCnn)
    End Function
    Public Shared Function CMC_GetNewFolioSeqFromFolioTran(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCMCCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal outletCode As String, ByVal dbName As String) As Integer
        ' Returns the lowest folio_seq already in foliotran for this outlet code and source
        ' database. It returns 0 when no rows exist or the minimum is NULL, and nothing is
        ' incremented.
        Dim sSQLCommand As String = "Select Min(folio_seq) as CurrentSeq From foliotran Where OutletCode = '" & ReplaceSuitableStringForSQL(outletCode) & "' " & _
            "AND Source_DB = '" & ReplaceSuitableStringForSQL(dbName) & "' "
        Dim dtCMC As DataTable = dbUtil.List(sSQLCommand, objCMCCnn)
        If dtCMC.Rows.Count = 0 Then
            Return 0
        Else
            If IsDBNull(dtCMC.Rows(0).Item("CurrentSeq")) = True Then
                Return 0
            Else
                Return dtCMC.Rows(0).Item("CurrentSeq")
            End If
        End If
    End Function
    ''' <summary>
    ''' Reads hotel_date from the first config row. With no row or a NULL value it returns Nothing,
    ''' which for a Date is Date.MinValue. Callers must test for that value rather than for a null.
    ''' </summary>
    Public Shared Function CMC_GetHotelDate(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCMCCnn As MySql.Data.MySqlClient.MySqlConnection) As Date
        Dim sSQLCommand As String = "SELECT hotel_date FROM config "
        Dim dtCMC As DataTable = dbUtil.List(sSQLCommand, objCMCCnn)
        If dtCMC.Rows.Count = 0 Then
            Return Nothing
        Else
            If IsDBNull(dtCMC.Rows(0).Item("hotel_date")) = True Then
                Return Nothing
            Else
                Return dtCMC.Rows(0).Item("hotel_date")
            End If
        End If
    End Function
    Public Shared Function CMC_GetGuestDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCMCCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal guestRowID As Integer) As DataTable
        ' Fetches one guest by rowids and normalises deffolio. A value of 0 becomes 1. NULL fails
        ' the =0 test, and IFNULL then turns it into 1. Any other value, such as 3, is returned as
        ' it is.
        Dim sSQLCommand As String = "SELECT g.guestno,g.first,g.last,g.title,g.pax,g.arrive,g.depart,g.room,g.status, g.rowids, g.gst_vip, g.remark, g.posnopost,  g.rsvnno, g.reservno, IF(deffolio=0,1,IFNULL(deffolio,1)) as deffolio FROM guest g WHERE rowids = " & guestRowID
        Return dbUtil.List(sSQLCommand, objCMCCnn)
    End Function
    Public Shared Function CMC_GetGuestDetailByRoomNo(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCMCCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal roomNo As String) As DataTable
        ' Unlike the guest search, this query has no status filter. Of all guest rows for the
        ' room, it returns only the one with the highest rowids (LIMIT 0, 1), or an empty table
        ' when the room has none.
        Dim sSQLCommand As String = "SELECT g.guestno,g.first,g.last,g.title,g.pax,g.arrive,g.depart,g.room,g.status, g.rowids, g.gst_vip, g.remark, g.posnopost,  g.rsvnno, g.reservno, IF(deffolio=0,1,IFNULL(deffolio,1)) as deffolio " & _
            " FROM guest g WHERE room = '" & ReplaceSuitableStringForSQL(roomNo) & "' Order By rowids DESC Limit 0, 1 "
        Return dbUtil.List(sSQLCommand, objCMCCnn)
    End Function
    Public Shared Function CMC_GetGuestDetailByGroupOfRoomNo(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCMCCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal groupOfRoomNo As String) As DataTable
        ' groupOfRoomNo goes verbatim inside IN ( ) and must be a ready list of quoted room
        ' numbers. Sorting by room and then rowids descending puts each room's highest-rowids row
        ' first. A caller reading the first row per room therefore gets the same row
        ' CMC_GetGuestDetailByRoomNo returns.
        Dim sSQLCommand As String = "SELECT g.guestno,g.first,g.last,g.title,g.pax,g.arrive,g.depart,g.room,g.status, g.rowids, g.gst_vip, g.remark, g.posnopost,  g.rsvnno, g.reservno, IF(deffolio=0,1,IFNULL(deffolio,1)) as deffolio " & _
            " FROM guest g WHERE room IN (" & groupOfRoomNo & ") Order By room, rowids DESC "
        Return dbUtil.List(sSQLCommand, objCMCCnn)
    End Function
    Public Shared Function GetNewFolioSeq(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal shopID As Integer) As Integer
        ' Returns the folio sequence stored for the shop. The first call for a shop creates its
        ' PMSCMC_MaxFolioSeq row with 0 and returns 0. This is needed because UpdateMaxFolioSeq
        ' only updates and never adds a row. The value is not incremented here.
        Dim sSQLCommand As String = "Select FolioSeq From PMSCMC_MaxFolioSeq Where ProductLevelID = " & shopID
        Dim dtCheck As DataTable = dbUtil.List(sSQLCommand, objCnn)
        If dtCheck.Rows.Count = 0 Then
            sSQLCommand = "Insert INTO PMSCMC_MaxFolioSeq(ProductLevelID, FolioSeq) VALUES(" & shopID & ", 0) "
            dbUtil.sqlExecute(sSQLCommand, objCnn)
            Return 0
        Else
            Return dtCheck.Rows(0).Item("FolioSeq")
        End If
    End Function
    Public Shared Function UpdateMaxFolioSeq(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal shopID As Integer, ByVal updateFolioSeq As Integer) As Integer
        ' Overwrites the stored sequence for the shop. It changes nothing when GetNewFolioSeq has
        ' not yet created that shop's row.
        Dim sSQLCommand As String = "Update PMSCMC_MaxFolioSeq Set FolioSeq = " & updateFolioSeq & " Where ProductLevelID = " & shopID
        Return dbUtil.sqlExecute(sSQLCommand, objCnn)
    End Function

    Public Shared Function GetGLDataFromProductGroup(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, _
                                                     ByVal shiftShopID As Integer, ByVal shiftID As Integer, _
                                                     ByVal transID As Integer, ByVal transComID As Integer, ByVal isFrontTable As Boolean) As DataTable
        ' isFrontTable picks which order-detail table supplies OtherProductGroupID for ProductID =
        ' 0 lines. The amounts themselves always come from Export_Sale_OrderDetail.
        Dim sTableName As String
        If isFrontTable = True Then
            sTableName = "OrderDetailFront"
        Else
            sTableName = "OrderDetail"
        End If
        ' Only order lines in these three statuses count toward the GL totals; lines in any other
        ' status are excluded from both halves of the query.
        Dim sOrderStatus As String = GlobalVariable.orderStatusID.OrderDone & ", " & GlobalVariable.orderStatusID.KitchenAlreadyReceiveOrder & ", " & GlobalVariable.orderStatusID.KitchenAlreadyServeOrder
        Dim sSQLCommand As String = "Select pgm.Major, pgm.MajorName, pgm.TotalPrice_AccountCode, pgm.DiscountPrice_AccountCode, pgm.VAT_AccountCode, pgm.Service_AccountCode, " & _
            " Sum(od.TotalRetailPriceBeforeVAT) as TotalRetailPriceBeforeVAT, Sum(od.DiscountPriceBeforeVAT) as DiscountPriceBeforeVAT, " & _
            " Sum(od.ServiceChargeBeforeVAT) as ServiceChargeBeforeVAT, Sum(od.SalePriceVAT + od.ServiceChargeVAT) as TotalVAT " & _
            " From " & sTableName & " ood, Export_Sale_OrderDetail od, Products p, ProductDept pd, PMSCMC_ProductGroupMapping pgm" & _
            " Where od.TransactionID = " & transID & " AND od.ComputerID = " & transComID & _
            " AND  ood.TransactionID = od.TransactionID AND ood.ComputerID = od.ComputerID AND ood.OrderDetailID = od.OrderDetailID AND " & _
            " pgm.ProductLevelID = " & shiftShopID & " AND pgm.ShiftID = " & shiftID & _
            " AND  ((pgm.ProductGroupID = pd.ProductGroupID AND pd.ProductDeptID = p.ProductDeptID AND p.ProductID = od.ProductID AND od.ProductID <> 0) OR " & _
            " (pgm.ProductGroupID = ood.OtherProductGroupID AND od.ProductID = 0)) AND " & _
            " od.OrderStatusID IN (" & sOrderStatus & ")" & _
            " Group By pgm.Major, pgm.MajorName, pgm.TotalPrice_AccountCode, pgm.DiscountPrice_AccountCode, pgm.VAT_AccountCode, pgm.Service_AccountCode "

        ' Builds GL totals per product-group mapping, meaning Major and its four account codes.
        ' Real-product lines map through department to group, and ProductID = 0 lines map through
        ' OtherProductGroupID. The mapping joins are LEFT, so unmapped lines add up into a row
        ' with NULL Major and account codes. The outer query merges rows of one mapping from both
        ' halves. TotalVAT is sale VAT plus service-charge VAT, for example 7 + 0.7 = 7.7.
        sSQLCommand = "Select pm.Major, pm.MajorName, pm.TotalPrice_AccountCode, pm.DiscountPrice_AccountCode, pm.VAT_AccountCode, pm.Service_AccountCode, " & _
            " Sum(pm.TotalRetailPriceBeforeVAT) as TotalRetailPriceBeforeVAT, Sum(pm.DiscountPriceBeforeVAT) as DiscountPriceBeforeVAT, " & _
            " Sum(pm.ServiceChargeBeforeVAT) as ServiceChargeBeforeVAT, Sum(pm.TotalVAT) as TotalVAT From " & _
        "(Select pgm.Major, pgm.MajorName, pgm.TotalPrice_AccountCode, pgm.DiscountPrice_AccountCode, pgm.VAT_AccountCode, pgm.Service_AccountCode, " & _
            " Sum(od.TotalRetailPriceBeforeVAT) as TotalRetailPriceBeforeVAT, Sum(od.DiscountPriceBeforeVAT) as DiscountPriceBeforeVAT, " & _
            " Sum(od.ServiceChargeBeforeVAT) as ServiceChargeBeforeVAT, Sum(od.SalePriceVAT + od.ServiceChargeVAT) as TotalVAT " & _
            " From Export_Sale_OrderDetail od INNER JOIN Products p ON p.ProductID = od.ProductID " & _
            " INNER JOIN ProductDept pd ON pd.ProductDeptID = p.ProductDeptID " & _
            " LEFT OUTER JOIN PMSCMC_ProductGroupMapping pgm ON pgm.ProductLevelID = " & shiftShopID & " AND pgm.ShiftID = " & shiftID & _
            " AND  pgm.ProductGroupID = pd.ProductGroupID" & _
            " Where od.TransactionID = " & transID & " AND od.ComputerID = " & transComID & _
            " AND od.ProductID <> 0 AND " & _
            " od.OrderStatusID IN (" & sOrderStatus & ")" & _
            " Group By pgm.Major, pgm.MajorName, pgm.TotalPrice_AccountCode, pgm.DiscountPrice_AccountCode, pgm.VAT_AccountCode, pgm.Service_AccountCode " & _
            " UNION " & _
            "Select pgm.Major, pgm.MajorName, pgm.TotalPrice_AccountCode, pgm.DiscountPrice_AccountCode, pgm.VAT_AccountCode, pgm.Service_AccountCode, " & _
            " Sum(od.TotalRetailPriceBeforeVAT) as TotalRetailPriceBeforeVAT, Sum(od.DiscountPriceBeforeVAT) as DiscountPriceBeforeVAT, " & _
            " Sum(od.ServiceChargeBeforeVAT) as ServiceChargeBeforeVAT, Sum(od.SalePriceVAT + od.ServiceChargeVAT) as TotalVAT " & _
            " From " & sTableName & " ood INNER JOIN Export_Sale_OrderDetail od ON ood.TransactionID = od.TransactionID AND " & _
            " ood.ComputerID = od.ComputerID AND ood.OrderDetailID = od.OrderDetailID " & _
            " LEFT OUTER JOIN PMSCMC_ProductGroupMapping pgm ON pgm.ProductLevelID = " & shiftShopID & " AND pgm.ShiftID = " & shiftID & _
            " AND  pgm.ProductGroupID = ood.OtherProductGroupID" & _
            " Where od.TransactionID = " & transID & " AND od.ComputerID = " & transComID & _
            " AND od.ProductID = 0 AND " & _
            " od.OrderStatusID IN (" & sOrderStatus & ")" & _
            " Group By pgm.Major, pgm.MajorName, pgm.TotalPrice_AccountCode, pgm.DiscountPrice_AccountCode, pgm.VAT_AccountCode, pgm.Service_AccountCode" & _
            ") pm" & _
            " Group By pm.Major, pm.MajorName, pm.TotalPrice_AccountCode, pm.DiscountPrice_AccountCode, pm.VAT_AccountCode, pm.Service_AccountCode "

        Return dbUtil.List(sSQLCommand, objCnn)
    End Function
    Public Shared Function GetGLDataFromProductDept(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, _
                                                     ByVal shiftShopID As Integer, ByVal shiftID As Integer, _
                                                     ByVal transID As Integer, ByVal transComID As Integer) As DataTable
        Dim sOrderStatus As String = GlobalVariable.orderStatusID.OrderDone & ", " & GlobalVariable.orderStatusID.KitchenAlreadyReceiveOrder & ", " & GlobalVariable.orderStatusID.KitchenAlreadyServeOrder
        Dim sSQLCommand As String
        ' Totals by product department (Minor) for one transaction, carrying the Major of the
        ' department's product group. Every join is inner, so only real-product lines whose group
        ' and department are both mapped for this shop and shift count. Unlike
        ' GetGLDataFromProductGroup, ProductID = 0 lines and unmapped departments do not appear at
        ' all.
        sSQLCommand = "Select pgm.Major, pdm.Minor, pdm.MinorName, pdm.TotalPrice_AccountCode, pdm.DiscountPrice_AccountCode, " & _
            " pdm.VAT_AccountCode, pdm.Service_AccountCode, " & _
            " Sum(od.TotalRetailPriceBeforeVAT) as TotalRetailPriceBeforeVAT, Sum(od.DiscountPriceBeforeVAT) as DiscountPriceBeforeVAT, " & _
            " Sum(od.ServiceChargeBeforeVAT) as ServiceChargeBeforeVAT, Sum(od.SalePriceVAT + od.ServiceChargeVAT) as TotalVAT " & _
            " From Export_Sale_OrderDetail od, Products p, ProductDept pd, PMSCMC_ProductDeptMapping pdm, PMSCMC_ProductGroupMapping pgm" & _
            " Where od.TransactionID = " & transID & " AND od.ComputerID = " & transComID & _
            " AND  pgm.ProductLevelID = " & shiftShopID & " AND pgm.ShiftID = " & shiftID & _
            " AND pgm.ProductGroupID = pd.ProductGroupID AND " & _
            " pdm.ProductLevelID = " & shiftShopID & " AND pdm.ShiftID = " & shiftID & _
            " AND pdm.ProductDeptID = pd.ProductDeptID AND " & _
            " pd.ProductDeptID = p.ProductDeptID AND p.ProductID = od.ProductID AND od.ProductID <> 0 AND od.OrderStatusID IN (" & sOrderStatus & ")" & _
            " Group By pgm.Major, pdm.Minor, pdm.MinorName, pdm.TotalPrice_AccountCode, pdm.DiscountPrice_AccountCode, " & _
            " pdm.VAT_AccountCode, pdm.Service_AccountCode "

        Return dbUtil.List(sSQLCommand, objCnn)
    End Function
    Public Shared Function IsTransactionHasChargeToRoom(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal shopID As Integer, ByVal isFrontTable As Boolean) As Boolean
        Dim sSQLCommand As String
        Dim sTableName As String
        If isFrontTable = True Then
            sTableName = "PayDetailFront "
        Else
            sTableName = "PayDetail "
        End If
        ' Returns True when any payment line either has a mapping for this shop with
        ' IsChargeToRoom non-zero, or uses the NonCashLimitAccount pay type. For an unmapped line,
        ' pm.IsChargeToRoom is NULL and NULL <> 0 is not true. Only the NonCashLimitAccount test
        ' can therefore select such a line.
        sSQLCommand = "Select pd.* From " & sTableName & " pd LEFT OUTER JOIN PMSCMC_PaymentMapping pm ON pd.PayTypeID = pm.PayTypeID AND " & _
            " pm.ProductLevelID = " & shopID & _
            " Where pd.TransactionID = " & transID & " AND pd.ComputerID = " & transComID & " AND " & _
            " (pm.IsChargeToRoom <> 0 OR pd.PayTypeID = " & GlobalVariable.paymentType.NonCashLimitAccount & ") "
        Dim dtCMC As DataTable = dbUtil.List(sSQLCommand, objCnn)
        If dtCMC.Rows.Count = 0 Then
            Return False
        Else
            Return True
        End If
    End Function
    Public Shared Function GetTransactionPMSCMCMappingPayment(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal shopID As Integer, ByVal isFrontTable As Boolean) As DataTable
        Dim sSQLCommand As String
        Dim sTableName As String
        If isFrontTable = True Then
            sTableName = "PayDetailFront "
        Else
            sTableName = "PayDetail "
        End If
        ' Returns one row per payment line of the transaction. PaymentTypeID is taken from the
        ' payment line itself, so it is filled even when no mapping exists and every pm column is
        ' NULL.
        sSQLCommand = "Select pd.PayTypeID as PaymentTypeID, pm.* From " & sTableName & " pd LEFT OUTER JOIN PMSCMC_PaymentMapping pm ON pd.PayTypeID = pm.PayTypeID AND " & _
            " pm.ProductLevelID = " & shopID & _
            " Where pd.TransactionID = " & transID & " AND pd.ComputerID = " & transComID
        Return dbUtil.List(sSQLCommand, objCnn)
    End Function

    Public Shared Function GetUsageStockMaterial(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal shopID As Integer, ByVal saleDate As String, ByRef dtDocTypeGroup As DataTable) As DataTable
        Dim sSQLCommand As String
        sSQLCommand = "Select dg.DocumentTypeGroupID, dg.GroupHeader, dg.Ordering From PMSCMC_ExportUsageStockTextFileColumn s, DocumentTypeGroup dg Where " & _
            "s.DocumentTypeGroupID = dg.DocumentTypeGroupID AND s.ProductLevelID = " & shopID & " Order By dg.Ordering "
        ' The ByRef dtDocTypeGroup receives the document type groups configured for the shop,
        ' sorted by Ordering. The caller gets these alongside the usage table that is returned.
        dtDocTypeGroup = dbUtil.List(sSQLCommand, objCnn)

        ' Sums usage per material, unit and document type group for one document date. Each detail
        ' line adds UnitSmallAmount times its document type's MovementInStock, so a line of 5 in a
        ' type whose MovementInStock is -1 adds -5. Only shop documents with DocumentStatus 2 and
        ' groups configured in PMSCMC_ExportUsageStockTextFileColumn count. AlreadyProcess starts
        ' as 0 in every row.
        sSQLCommand = "Select d.DocumentDate, dgv.DocumentTypeGroupID, m.MaterialID, m.MaterialCode, m.MaterialName, " & _
            " us.UnitSmallName, Sum(dd.UnitSmallAmount * dt.MovementInStock) as UsageSmallAmount, 0 as AlreadyProcess" & _
            " From Document d, DocDetail dd, PMSCMC_ExportUsageStockTextFileColumn s, DocumentTypeGroupValue dgv, " & _
            " DocumentType dt, Materials m, UnitSmall us" & _
            " Where d.DocumentID = dd.DocumentID AND d.ShopID = dd.ShopID AND d.DocumentTypeID = dt.DocumentTypeID AND " & _
            " dt.DocumentTypeID = dgv.DocumentTypeID AND dgv.DocumentTypeGroupID = s.DocumentTypeGroupID AND " & _
            " dt.LangID = 1 AND dt.ShopID = d.ShopID AND dd.ProductID = m.MaterialID AND dd.ProductUnit = us.UnitSmallID AND " & _
            " s.ProductLevelID = " & shopID & " AND d.DocumentDate = " & saleDate & " AND d.DocumentStatus = 2 AND " & _
            " d.ProductLevelID = " & shopID & " Group By d.DocumentDate, dgv.DocumentTypeGroupID, m.MaterialID, m.MaterialCode, m.MaterialName, us.UnitSmallName Order By MaterialCode, MaterialName, DocumentTypeGroupID "
        Return dbUtil.List(sSQLCommand, objCnn)
    End Function
    Public Shared Function GetCMCTestJSon(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal apiType As Integer) As String
        ' Returns TestJSonText from the first PMSCMC_APIType row for apiType. It returns an empty
        ' string when no row exists or the value is NULL.
        Dim sSQLCommand As String = "Select * From PMSCMC_APIType Where APIType = " & apiType
        Dim dtCheck As DataTable = dbUtil.List(sSQLCommand, objCnn)
        If dtCheck.Rows.Count = 0 Then
            Return ""
        Else
            If IsDBNull(dtCheck.Rows(0).Item("TestJSonText")) = True Then
                Return ""
            Else
                Return dtCheck.Rows(0).Item("TestJSonText")
            End If
        End If
    End Function

    Public Shared Function GetAPIType(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal apiType As Integer) As DataTable
        ' Returns all PMSCMC_APIType rows for apiType, or an empty table when that type has no
        ' row.
        Dim sSQLCommand As String = "Select * From PMSCMC_APIType Where APIType = " & apiType
        Return dbUtil.List(sSQLCommand, objCnn)
    End Function
End Class
