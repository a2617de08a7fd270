' Pushes finished POS sales from the local MySQL database into the hotel PMS. Depending on
' settings, it either writes folio, GL and AR rows straight into the PMS and AR databases or
' builds a sale payload for the PMS web API; it also runs the charge-to-room lookup dialogs and
' the usage-stock export. Most public entry points first call InitialConnectionToComanche, which
' loads the PMS settings row into a fresh ClassGlobalVariable and opens the connections that mode
' needs. That object then carries the connections, mode flags and number formats through every
' later call. Single and batch sends both end in PMSComanche_SendTransactionToComancheDBProcess,
' which maps the shift and payment types, splits VAT and service charge per payment and per
' product group, posts the lines and writes the POS export log. The send paths close the
' connections with CloseConnectionToComanche, because the per-transaction worker leaves them open.
Imports System.IO
Imports ExtendedDotNET.Controls
Imports POSMySQL.POSControl
Imports POSTypeClass
Imports pRoMiSeUtil
Imports FrontUtil
Imports POSDBSQLFront
Imports POSCalculateDataForExport
Imports System.Windows.Forms

''' <summary>
''' Every member is Shared and the class keeps no fields, so each public call builds its own
''' ClassGlobalVariable and nothing carries over from one call to the next.
''' </summary>
Public Class POSLinkToComanche

    '------------------------------------Initialize Connection To Comanche----------------------------------------------------------------
    Private Shared Function InitialConnectionToComanche(ByVal dbUtil As CDBUtil,
                                                        ByVal posConn As MySql.Data.MySqlClient.MySqlConnection,
                                                        ByVal notConnectToComanDB As Boolean,
                                                        ByRef clsVariable As ClassGlobalVariable, ByRef resultText As String) As Boolean
        ' Fills clsVariable from the PMS settings row and returns True when it is usable. With
        ' notConnectToComanDB False, it validates the connection fields for the chosen mode and
        ' opens the PMS and AR connections, putting a logged, localized message in resultText on
        ' failure. With True it skips all of that and only loads the formats and flags at the end.
        ' Both modes read Rows(0) after the guarded block, so both rely on GetPMSCMCSetting
        ' returning at least one row.
        clsVariable.POSDBUtil = dbUtil
        clsVariable.POSConn = posConn
        ' Only the first settings row is ever read; any further rows are ignored by every check
        ' below.
        Dim resultData As DataTable = LinkComancheSQL.GetPMSCMCSetting(clsVariable.POSDBUtil, clsVariable.POSConn)

        ' The export-usage-stock paths pass True and skip this block. For them
        ' isSendSaleDataViaAPI, isExportDataToAR and both connections keep whatever a new
        ' ClassGlobalVariable starts with.
        If Not notConnectToComanDB Then
            If resultData.Rows.Count = 0 Then
                resultText = GetLanguageText(67, 1, "ไม่พบการตั้งค่า connection ไปยังระบบ Comanche กรุณาตรวจสอบอีกครั้ง")
                WriteDataToLogFile(resultText, " ")
                Return False
            End If

            ' DBNull values are replaced by empty strings in the row itself, so the = "" tests
            ' further down compare strings instead of meeting DBNull. Password gets the same
            ' treatment but is never required to be non-empty.
            If IsDBNull(resultData.Rows(0)("CMCIPAddress")) Then resultData.Rows(0)("CMCIPAddress") = ""
            If IsDBNull(resultData.Rows(0)("CMCDBName")) Then resultData.Rows(0)("CMCDBName") = ""
            If IsDBNull(resultData.Rows(0)("DBPortNo")) Then resultData.Rows(0)("DBPortNo") = ""
            If IsDBNull(resultData.Rows(0)("UserName")) Then resultData.Rows(0)("UserName") = ""
            If IsDBNull(resultData.Rows(0)("Password")) Then resultData.Rows(0)("Password") = ""


            ' The three API columns are read only when SendSaleToCMCType exists; a table without
            ' that column means direct database mode. Any nonzero SendSaleToCMCType selects the
            ' API: 0 keeps direct mode, while 1 or 2 both switch to the API.
            If resultData.Columns.Contains("SendSaleToCMCType") Then
                If IsDBNull(resultData.Rows(0)("CMCAPIURLAddress")) Then resultData.Rows(0)("CMCAPIURLAddress") = ""
                If IsDBNull(resultData.Rows(0)("CMCAPIToken")) Then resultData.Rows(0)("CMCAPIToken") = ""
                If IsDBNull(resultData.Rows(0)("CMCAPIApplicationID")) Then resultData.Rows(0)("CMCAPIApplicationID") = ""
                If resultData.Rows(0)("SendSaleToCMCType") = 0 Then
                    clsVariable.isSendSaleDataViaAPI = False
                Else
                    clsVariable.isSendSaleDataViaAPI = True
                End If
            Else
                clsVariable.isSendSaleDataViaAPI = False
            End If

            ' In direct mode the API fields are cleared so no stale URL or token survives, and
            ' host, database name, port and user name must all be non-empty. Password may stay
            ' empty, so a server account without a password still passes this check.
            If Not clsVariable.isSendSaleDataViaAPI Then
                clsVariable.CMCAPI_URL = ""
                clsVariable.CMCAPI_Token = ""
                clsVariable.CMCAPI_ApplicationID = ""
                If resultData.Rows(0)("CMCIPAddress") = "" Or resultData.Rows(0)("CMCDBName") = "" Or resultData.Rows(0)("DBPortNo") = "" Or resultData.Rows(0)("UserName") = "" Then
                    resultText = GetLanguageText(67, 1, "ไม่พบการตั้งค่า connection ไปยังระบบ Comanche กรุณาตรวจสอบอีกครั้ง")
                    WriteDataToLogFile(resultText, " ")
                    Return False
                End If
            Else
                ' In API mode only the URL and the token are required. The application ID is
                ' copied even when it is empty, so an empty ID reaches the API calls as is.
                If resultData.Rows(0)("CMCAPIURLAddress") = "" Or resultData.Rows(0)("CMCAPIToken") = "" Then
                    resultText = GetLanguageText(67, 1, "ไม่พบการตั้งค่า connection ไปยังระบบ Comanche กรุณาตรวจสอบอีกครั้ง")
                    WriteDataToLogFile(resultText, " ")
                    Return False
                End If
                clsVariable.CMCAPI_URL = resultData.Rows(0)("CMCAPIURLAddress")
                clsVariable.CMCAPI_Token = resultData.Rows(0)("CMCAPIToken")
                clsVariable.CMCAPI_ApplicationID = resultData.Rows(0)("CMCAPIApplicationID")
            End If

            ' Only the value 1 turns AR export on; any other value, such as 2, leaves it off.
            If resultData.Rows(0)("IsExportToAR") = 1 Then
                clsVariable.isExportDataToAR = True
            Else
                clsVariable.isExportDataToAR = False
            End If

            ' A settings table without the AR_IPAddress column counts as an AR setup error here,
            ' not as AR being off, because AR export was already requested by IsExportToAR.
            If clsVariable.isExportDataToAR Then
                If Not resultData.Columns.Contains("AR_IPAddress") Then
                    resultText = GetLanguageText(67, 39, "ไม่พบการตั้งค่า connection ไปยังระบบ AR Comanche กรุณาตรวจสอบอีกครั้ง")
                    WriteDataToLogFile(resultText, " ")
                    Return False
                End If

                If IsDBNull(resultData.Rows(0)("AR_IPAddress")) Then resultData.Rows(0)("AR_IPAddress") = ""
                If IsDBNull(resultData.Rows(0)("AR_DBName")) Then resultData.Rows(0)("AR_DBName") = ""
                If IsDBNull(resultData.Rows(0)("AR_DBPortNo")) Then resultData.Rows(0)("AR_DBPortNo") = ""
                If IsDBNull(resultData.Rows(0)("AR_UserName")) Then resultData.Rows(0)("AR_UserName") = ""
                If IsDBNull(resultData.Rows(0)("AR_Password")) Then resultData.Rows(0)("AR_Password") = ""

                ' Host, database name, port and user name are required for the AR database just as
                ' for the PMS database; an empty AR password is again accepted.
                If resultData.Rows(0)("AR_IPAddress") = "" Or resultData.Rows(0)("AR_DBName") = "" Or resultData.Rows(0)("AR_DBPortNo") = "" Or resultData.Rows(0)("AR_UserName") = "" Then
                    resultText = GetLanguageText(67, 39, "ไม่พบการตั้งค่า connection ไปยังระบบ AR Comanche กรุณาตรวจสอบอีกครั้ง")
                    WriteDataToLogFile(resultText, " ")
                    Return False
                End If

            End If


            ' The PMS database connection opens only in direct mode. In API mode POSConn_Commanche
            ' is never assigned, which is why CloseConnectionToComanche checks the mode before
            ' touching it. On failure the full exception text follows the localized message.
            If Not clsVariable.isSendSaleDataViaAPI Then
                Try
                    clsVariable.POSConn_Commanche = clsVariable.POSDBUtil.EstablishConnection(resultData.Rows(0)("CMCIPAddress"), resultData.Rows(0)("CMCDBName"), resultData.Rows(0)("UserName"), resultData.Rows(0)("Password"), resultData.Rows(0)("DBPortNo"))
                Catch ex As Exception
                    resultText = GetLanguageText(67, 2, "ไม่สามารถติดต่อไปยังระบบ Comanche") & " : " & ex.ToString
                    WriteDataToLogFile(resultText, " ")
                    Return False
                End Try
            End If

            ' The AR connection opens after the PMS one, so a failure here calls
            ' CloseConnectionToComanche to release the PMS connection that already succeeded
            ' before returning False.
            If clsVariable.isExportDataToAR Then
                Try
                    clsVariable.POSConn_AR = clsVariable.POSDBUtil.EstablishConnection(resultData.Rows(0)("AR_IPAddress"), resultData.Rows(0)("AR_DBName"), resultData.Rows(0)("AR_UserName"), resultData.Rows(0)("AR_Password"), resultData.Rows(0)("AR_DBPortNo"))
                Catch ex As Exception
                    resultText = GetLanguageText(67, 40, "ไม่สามารถติดต่อไปยังdatabase AR ของ Comanche") & " : " & ex.ToString
                    WriteDataToLogFile(resultText, " ")
                    CloseConnectionToComanche(clsVariable)
                    Return False
                End Try
            End If
        End If

        ' From here on the settings apply whatever notConnectToComanDB was. An empty format string
        ' falls back to the application-wide default in clsUtilData; for example, a blank
        ' PriceFormat uses clsUtilData.StringFormat_Price. stringFormat_PMS_Price later rounds
        ' every VAT and service share the send worker computes.
        If IsDBNull(resultData.Rows(0)("AmountFormat")) Then resultData.Rows(0)("AmountFormat") = ""
        If IsDBNull(resultData.Rows(0)("PriceFormat")) Then resultData.Rows(0)("PriceFormat") = ""
        If IsDBNull(resultData.Rows(0)("DateFormat")) Then resultData.Rows(0)("DateFormat") = ""
        If IsDBNull(resultData.Rows(0)("TimeFormat")) Then resultData.Rows(0)("TimeFormat") = ""
        clsVariable.stringFormat_PMS_Amount = resultData.Rows(0)("AmountFormat")
        clsVariable.stringFormat_PMS_Price = resultData.Rows(0)("PriceFormat")
        clsVariable.stringFormat_PMS_Date = resultData.Rows(0)("DateFormat")
        clsVariable.stringFormat_PMS_Time = resultData.Rows(0)("TimeFormat")
        If clsVariable.stringFormat_PMS_Amount = "" Then clsVariable.stringFormat_PMS_Amount = clsUtilData.StringFormat_Amount
        If clsVariable.stringFormat_PMS_Price = "" Then clsVariable.stringFormat_PMS_Price = clsUtilData.StringFormat_Price
        If clsVariable.stringFormat_PMS_Date = "" Then clsVariable.stringFormat_PMS_Date = clsUtilData.StringFormat_Date
        If clsVariable.stringFormat_PMS_Time = "" Then clsVariable.stringFormat_PMS_Time = clsUtilData.StringFormat_Time


        ' Compared later with GlobalVariable.USETIMEMAPPINGSHIFT_OPENTIME to decide whether a
        ' bill's open time or its paid time picks the shift mapping.
        clsVariable.useTimeForMappingShiftType = resultData.Rows(0)("UseTimeForMappingShift")

        ' The batch send posts a second, voiding send for cancelled-status rows only when this
        ' setting is exactly 1.
        If resultData.Rows(0)("SendVoidTransactionToCMC") = 1 Then
            clsVariable.isSendVoidTransaction = True
        Else
            clsVariable.isSendVoidTransaction = False
        End If

        ' A settings table without CheckHotelDateWhenSendCMC keeps the sale-date check on. Only an
        ' explicit value other than 1 turns it off.
        If resultData.Columns.Contains("CheckHotelDateWhenSendCMC") Then
            If resultData.Rows(0)("CheckHotelDateWhenSendCMC") = 1 Then
                clsVariable.isCheckSaleDateAndHotelDate = True
            Else
                clsVariable.isCheckSaleDateAndHotelDate = False
            End If
        Else
            clsVariable.isCheckSaleDateAndHotelDate = True
        End If

        Return True
    End Function

    ''' <summary>
    ''' Closes whatever InitialConnectionToComanche opened. The PMS connection is touched only in
    ''' direct mode, since API mode never assigns it; the AR connection is closed whenever it was
    ''' set, whatever the mode.
    ''' </summary>
    Private Shared Sub CloseConnectionToComanche(ByVal clsVariable As ClassGlobalVariable)
        If Not clsVariable.isSendSaleDataViaAPI Then
            If Not clsVariable.POSConn_Commanche Is Nothing Then
                clsVariable.POSConn_Commanche.Close()
            End If
        End If

        If Not clsVariable.POSConn_AR Is Nothing Then
            clsVariable.POSConn_AR.Close()
        End If
    End Sub

    '---------------------------------------------Charge To Room---------------------------------------------------------------------------------------------------------

    Public Overloads Shared Function PMSComanche_ChargeToRoomPayment(ByVal dbUtil As CDBUtil, _
                                           ByVal posConn As MySql.Data.MySqlClient.MySqlConnection, _
                                           ByVal transDetail As Data_TransactionDetail, _
                                           ByVal paymentPrice As Decimal, _
                                           ByRef guestName As String, ByRef roomNo As String, ByRef guestRowID As Integer, _
                                           ByRef resultText As String) As Boolean
        ' Passes 1 as cmcChargeToRoomType, which selects the guest search dialog in the full
        ' overload.
        Return PMSComanche_ChargeToRoomPayment(dbUtil, posConn, transDetail, paymentPrice, 1, guestName, roomNo, guestRowID, resultText)
    End Function

    ''' <summary>
    ''' Lets the cashier pick who a payment is charged to and returns that choice through the ByRef
    ''' outputs. Type 1 opens the guest search and returns guest name, room number and guest row id.
    ''' Type 2 opens the AR account search and returns master name, AR number and row id in the same
    ''' three slots. Any other type opens no dialog, leaves the outputs as they were and returns
    ''' True. The connection is needed only while a dialog is open, so it is closed on every path
    ''' after a successful initialisation.
    ''' </summary>
    Public Overloads Shared Function PMSComanche_ChargeToRoomPayment(ByVal dbUtil As CDBUtil, _
                                           ByVal posConn As MySql.Data.MySqlClient.MySqlConnection, _
                                           ByVal transDetail As Data_TransactionDetail, _
                                           ByVal paymentPrice As Decimal, _
                                           ByVal cmcChargeToRoomType As Integer, _
                                           ByRef guestName As String, ByRef roomNo As String, ByRef guestRowID As Integer, _
                                           ByRef resultText As String) As Boolean

        Dim clsVariable As New ClassGlobalVariable
        Dim dialogSearchGuest As frmSearchGuestForChargeToRoom
        Dim dialogSearchARAccountNo As frmSearchAccountNoForAR

        ' A False from here means a settings or connection problem, and resultText carries the
        ' message. A cancelled dialog below also returns False but clears resultText, and that is
        ' what tells the two outcomes apart.
        If Not InitialConnectionToComanche(dbUtil, posConn, False, clsVariable, resultText) Then
            Return False
        End If


        Select Case cmcChargeToRoomType
            Case 1
                guestName = ""
                roomNo = ""
                ' The dialog receives clsVariable with the live connections, plus the transaction
                ' keys and the amount, so it can search guests while it is open.
                dialogSearchGuest = New frmSearchGuestForChargeToRoom(clsVariable, transDetail.TransactionID, transDetail.ComputerID, paymentPrice)
                dialogSearchGuest.ShowDialog()

                ' A row id of -1 after the dialog closes means no guest was chosen. Room info
                ' stored for this transaction is then deleted through DeleteCMCPMSPaymentRoomInfo,
                ' so the cancelled choice leaves no record, and the connections are closed before
                ' returning.
                If dialogSearchGuest.SelectGuestRowID = -1 Then
                    LinkComancheSQL.DeleteCMCPMSPaymentRoomInfo(dbUtil, posConn, transDetail.TransactionID, transDetail.ComputerID)
                    CloseConnectionToComanche(clsVariable)
                    resultText = ""
                    Return False
                End If

                ' First and last name are joined with two spaces, for example "A" and "B" become
                ' "A  B".
                guestName = dialogSearchGuest.SelectGuestFirstName & "  " & dialogSearchGuest.SelectGuestLastName
                roomNo = dialogSearchGuest.SelectGuestRoomNo
                guestRowID = dialogSearchGuest.SelectGuestRowID
            Case 2
                guestName = ""
                roomNo = ""
                dialogSearchARAccountNo = New frmSearchAccountNoForAR(clsVariable, transDetail.TransactionID, transDetail.ComputerID, paymentPrice)
                dialogSearchARAccountNo.ShowDialog()

                ' For the AR search an empty account number is the cancel signal. It is handled
                ' exactly like the guest cancel: room info deleted, connections closed, False
                ' returned with an empty resultText.
                If dialogSearchARAccountNo.SelectARNo = "" Then
                    LinkComancheSQL.DeleteCMCPMSPaymentRoomInfo(dbUtil, posConn, transDetail.TransactionID, transDetail.ComputerID)
                    CloseConnectionToComanche(clsVariable)
                    resultText = ""
                    Return False
                End If

                ' The AR path reuses the guest outputs: guestName carries the master name, roomNo
                ' the AR number and guestRowID the account row id.
                guestName = dialogSearchARAccountNo.SelectMasterName
                roomNo = dialogSearchARAccountNo.SelectARNo
                guestRowID = dialogSearchARAccountNo.SelectRowID
        End Select

        ' Reached after either dialog returned a choice, or when the type matched neither case.
        CloseConnectionToComanche(clsVariable)

        resultText = ""
        Return True
    End Function

    '---------------------------------------------Send Transaction To Commanche---------------------------------------------------------------------------------------------------------

    Public Overloads Shared Function PMSComanche_SendTransactionToComancheDB(ByVal dbUtil As CDBUtil, _
                                           ByVal posConn As MySql.Data.MySqlClient.MySqlConnection, _
                                           ByVal transID As Integer, _
                                           ByVal transComID As Integer, _
                                           ByVal isFrontTable As Boolean, _
                                           ByVal receiptNo As String, _
                                           ByVal isForVoidOnly As Boolean, _
                                           ByRef resultText As String) As Boolean

        ' Sends one transaction with its own connections and always with the hotel-date check on.
        ' For a void (isForVoidOnly True), the sale must already be in the export log. If it is
        ' not, the sale is first sent as a normal send and only then the void, so the PMS gets the
        ' original lines before their reversal. A failed first send stops the void and returns
        ' False.
        Dim clsVariable As New ClassGlobalVariable
        Dim resultData As Boolean
        Dim tempLog As String


        If Not InitialConnectionToComanche(dbUtil, posConn, False, clsVariable, resultText) Then
            Return False
        End If

        If isForVoidOnly Then
            If Not LinkComancheSQL.IsTransactionInCMCPMSExportTransactionLog(dbUtil, posConn, transID, transComID) Then
                'ถ้า รายการนี้ยังไม่เคยส่งเข้าไปยัง Comanche มาก่อน ต้องส่งรายการนี้เข้าไปยัง Comanche ก่อน
                tempLog = "For Void Transaction, This Transaction (TransactionID = " & transID & ", ComputerID = " & transComID & ") is not in ExportTransactionLog : Send Transaction To Comanche DB First."
                WriteDataToLogFile(tempLog, " ")
                resultData = PMSComanche_SendTransactionToComancheDBProcess(clsVariable, transID, transComID, isFrontTable, _
                                                                                receiptNo, False, True, resultText)


                ' On a failed first send, resultText keeps the worker's message and the
                ' connections are closed here because the worker leaves them open.
                If Not resultData Then
                    tempLog = "Reend Transaction To Comanche DB Failed. Skip Send Void Data"
                    WriteDataToLogFile(tempLog, " ")
                    CloseConnectionToComanche(clsVariable)
                    Return False
                End If
            End If
        End If

        ' The sixth argument is isForVoidOnly as given by the caller, and True asks the worker to
        ' check the sale date against the hotel date. Any failure text comes back through
        ' resultText.
        resultData = PMSComanche_SendTransactionToComancheDBProcess(clsVariable, transID, transComID, isFrontTable, _
                                                                    receiptNo, isForVoidOnly, True, resultText)
        ' Closed on success and failure alike, because the worker never closes connections itself.
        CloseConnectionToComanche(clsVariable)
        Return resultData

    End Function


    '-------------------------------Send Sale to Comanche By DataTable----------------------------------------------------------------
    Public Overloads Shared Function PMSComanche_ListTransactionForSendDataToComancheDB(ByVal dbUtil As CDBUtil, _
                                           ByVal posConn As MySql.Data.MySqlClient.MySqlConnection, _
                                           ByVal shopID As Integer, _
                                           ByVal startSaleDate As String, ByVal endSaleDate As String, ByVal onlyNotSendToComanche As Boolean) As DataTable
        ' A pass-through that opens no PMS connection. The date strings go to the query exactly as
        ' the caller formatted them, whereas PMSComanche_SendAllTransactionToComancheDB formats a
        ' Date with FormatDateForMySQL first.
        Return LinkComancheSQL.ListAllTransactionDetailForSendData(dbUtil, posConn, shopID, startSaleDate, endSaleDate, onlyNotSendToComanche)
    End Function

    Public Overloads Shared Function PMSComanche_SendAllTransactionToComancheDB(ByVal dbUtil As CDBUtil, _
                                           ByVal posConn As MySql.Data.MySqlClient.MySqlConnection, _
                                           ByVal shopID As Integer, ByVal saleDate As Date, _
                                           ByVal onlyNotSendToComanche As Boolean, _
                                           ByRef resultText As String) As Boolean

        ' Sends every listed transaction of one shop and sale date. The hotel-date check runs once
        ' here with -1 as both transaction keys before anything is sent, so a date mismatch stops
        ' the whole batch with nothing posted. The worker is then also asked to check each
        ' transaction. onlyNotSendToComanche is passed on to the listing query unchanged.
        Dim clsVariable As New ClassGlobalVariable
        If Not InitialConnectionToComanche(dbUtil, posConn, False, clsVariable, resultText) Then
            Return False
        End If

        If Not PMSComanche_CheckValidPOSSaleDateAndHotelDate(clsVariable, saleDate, -1, -1, resultText) Then
            CloseConnectionToComanche(clsVariable)
            Return False
        End If

        Dim tempSaleDate As String
        Dim dtAllTransaction As DataTable
        Dim sendData() As Integer
        Dim iCount As Integer
        ' Start and end date are the same string, so the listing covers exactly one sale day.
        tempSaleDate = FormatDateForMySQL(saleDate)

        dtAllTransaction = LinkComancheSQL.ListAllTransactionDetailForSendData(dbUtil, posConn, shopID, tempSaleDate, tempSaleDate, onlyNotSendToComanche)

        ' Builds the identity index list 0 to n-1 so the shared DataTable worker sends every
        ' listed row; three rows give {0, 1, 2}. ReDim to -1 makes an empty array, so an empty
        ' listing sends nothing and the worker still closes the connections and returns True.
        ReDim sendData(-1)
        For iCount = 0 To dtAllTransaction.Rows.Count - 1
            ReDim Preserve sendData(UBound(sendData) + 1)
            sendData(UBound(sendData)) = iCount
        Next

        ' The worker owns closing the connections from here on, on success and on failure.
        Return PMSComanche_SendTransactionFromDataTableToComancheDBProcess(clsVariable, dtAllTransaction, sendData, True, resultText)

    End Function


    Public Overloads Shared Function PMSComanche_SendTransactionFromDataTableToComancheDB(ByVal dbUtil As CDBUtil, _
                                           ByVal posConn As MySql.Data.MySqlClient.MySqlConnection, _
                                           ByVal dtAllTransaction As DataTable, _
                                           ByVal sendIndex() As Integer, ByRef resultText As String) As Boolean

        ' Sends only the rows of dtAllTransaction whose positions are listed in sendIndex, so a
        ' caller can resend a selected subset. It passes False, so neither a batch nor a
        ' per-transaction hotel-date check runs on this path. The worker closes the connections.
        Dim clsVariable As New ClassGlobalVariable
        If Not InitialConnectionToComanche(dbUtil, posConn, False, clsVariable, resultText) Then
            Return False
        End If

        Return PMSComanche_SendTransactionFromDataTableToComancheDBProcess(clsVariable, dtAllTransaction, sendIndex, False, resultText)

    End Function


    ''' <summary>
    ''' Walks sendIndex in order, rebuilds each receipt number from the row's document header, year,
    ''' month and receipt id, and sends the sale. Rows with TransactionStatusID 5, 8, 12 or 13 get a
    ''' second send with the void flag when isSendVoidTransaction is on, so both the sale and its
    ''' reversal reach the PMS. The first failure closes the connections and returns False, and rows
    ''' sent before it stay sent. On success this method, not its caller, closes the connections.
    ''' </summary>
    Private Shared Function PMSComanche_SendTransactionFromDataTableToComancheDBProcess(ByVal clsVariable As ClassGlobalVariable, _
                                           ByVal dtAllTransaction As DataTable, _
                                           ByVal sendIndex() As Integer, _
                                           ByVal isCheckValidHotelDate As Boolean, _
                                           ByRef resultText As String) As Boolean

        Dim i As Integer
        Dim receiptNo As String

        For i = 0 To sendIndex.Length - 1
            ' GetReceiptHeader is given a string header, so a DBNull header is replaced by an
            ' empty string in the table row itself; the same row then reads back as empty on a
            ' later pass.
            If IsDBNull(dtAllTransaction.Rows(sendIndex(i))("DocumentTypeHeader")) Then dtAllTransaction.Rows(sendIndex(i))("DocumentTypeHeader") = ""
            receiptNo = GetReceiptHeader(dtAllTransaction.Rows(sendIndex(i))("DocumentTypeHeader"), dtAllTransaction.Rows(sendIndex(i))("ReceiptYear"), _
                                         dtAllTransaction.Rows(sendIndex(i))("ReceiptMonth"), dtAllTransaction.Rows(sendIndex(i))("ReceiptID"))

            ' isFrontTable is False for every row on this path. The receipt number built above is
            ' used for both the sale and the void send of the same row.
            If Not PMSComanche_SendTransactionToComancheDBProcess(clsVariable, _
                                                                        dtAllTransaction.Rows(sendIndex(i))("TransactionID"), _
                                                                        dtAllTransaction.Rows(sendIndex(i))("ComputerID"), _
                                                                        False, receiptNo, False, isCheckValidHotelDate, resultText) Then
                CloseConnectionToComanche(clsVariable)
                Return False
            End If

            ' The status is read from the listing table as it was when the list was built, not
            ' from a fresh query.
            Select Case dtAllTransaction.Rows(sendIndex(i))("TransactionStatusID")
                Case 5, 8, 12, 13
                    If clsVariable.isSendVoidTransaction Then
                        If Not PMSComanche_SendTransactionToComancheDBProcess(clsVariable, _
                                                                        dtAllTransaction.Rows(sendIndex(i))("TransactionID"), _
                                                                        dtAllTransaction.Rows(sendIndex(i))("ComputerID"), _
                                                                        False, receiptNo, True, isCheckValidHotelDate, resultText) Then
                            CloseConnectionToComanche(clsVariable)
                            Return False
                        End If
                    End If
            End Select
        Next

        CloseConnectionToComanche(clsVariable)
        resultText = ""
        Return True
    End Function


    ''' <summary>
    ''' Posts one transaction to the PMS and returns True when it was sent or when there was nothing
    ''' to send. It needs a clsVariable prepared by InitialConnectionToComanche and leaves the
    ''' connections open for the caller. The steps are: screen open orders, check the hotel date,
    ''' recalculate the export figures, map shift and payments, and validate rooms and tran codes.
    ''' Then it reserves a folio sequence, posts revenue and payment lines per payment, posts GL
    ''' lines, writes AR transfers, sends the API payload and finally logs the export. Errors inside
    ''' the Try report the stage stored in tempLog.
    ''' </summary>
    Private Shared Function PMSComanche_SendTransactionToComancheDBProcess(ByVal clsVariable As ClassGlobalVariable, _
                                           ByVal transID As Integer, _
                                           ByVal transComID As Integer, _
                                           ByVal isFrontTable As Boolean, _
                                           ByVal receiptNo As String, _
                                           ByVal isForVoidOnly As Boolean, _
                                           ByVal isCheckValidHotelDate As Boolean, _
                                           ByRef resultText As String) As Boolean


        Dim myReceiptHeader As String
        Dim dtTranList As DataTable, dtActiveGuest As DataTable, dtARAccount As DataTable
        Dim totalPriceBeforeVAT As Decimal
        Dim vatBeforePay As Decimal, serviceChargeBeforePay As Decimal, serviceChargeLeftForOrderRows As Decimal
        Dim dtTransactionDetail As DataTable, dtShiftMapping As DataTable, dtPaymentMapping As DataTable, dtPayTypeMapping As DataTable
        Dim dtGLProdGroup As DataTable, dtGLProdDept As DataTable, dtTemp As DataTable, dtPaidStaff As DataTable
        Dim currentVATRecord As Integer, j As Integer, k As Integer, mulValueForVoid As Integer
        Dim folioSeq As Integer, posShiftID As Integer, productLevelID As Integer
        Dim folioTranNo As Integer, paymentFolioTranNo As Integer, posInfoNo As Integer, staffName As String
        Dim currentService As Decimal, currentVATPrice As Decimal
        Dim currentTotalPrice As Decimal, orderRowServiceCharge As Decimal, orderRowVATPrice As Decimal, vatLeftForOrderRows As Decimal
        Dim tempDate As Date, hotelDate As Date, shiftStartTime As Date, shiftEndTime As Date
        Dim tempSaleDate As String, tempHotelDate As String, tempMappingShiftTime As String, mappingShiftTime As String
        Dim guestPayType As Boolean
        Dim daySymbol As String, monthSymbol As String, creditCardNo As String, shiftCode As String, outletCode As String
        Dim displayComment As String, glDisplayComment As String, nonGuestRemark As String, tranCode As String
        Dim arAccountCode As String, arAccountDescription As String, arChargeToRoomNo As String, arStaffName As String
        Dim arPayType As String, memo As String
        Dim logMessage As String, arDocNo As String, selectCondition As String
        Dim isChargeToPayment As Boolean, isForExportToAR As Boolean
        Dim guestRowID As Integer, reservNo As Integer, rsvnNo As Integer, roomNo As String, guestNo As Integer, defFolio As Integer
        Dim guestResult() As DataRow, orderResult() As DataRow, tranResult() As DataRow, deptResult() As DataRow

        Dim apiGuestRoomResultList() As List(Of APIToCMC_Guest_RoomResult_Data)
        Dim apiSaleInfoData As APIToCMC_SendSale_SaleInfo_Data
        Dim apiSaleInfoDataList As List(Of APIToCMC_SendSale_SaleInfo_Data)
        Dim apiPostFolioData As APIToCMC_SendSale_PostFolio_Data
        Dim apiPostInfDetailData As APIToCMC_SendSale_PostInfDetail_Data
        Dim sendToComanche As Boolean

        ' Revenue and payment amounts are multiplied by this factor, so a void posts the same
        ' lines as the sale with the sign flipped; a 300 revenue line becomes -300.
        If isForVoidOnly Then
            mulValueForVoid = -1
        Else
            mulValueForVoid = 1
        End If

        logMessage = "Check if Send Data For TransactionID = " & transID & ", ComputerID = " & transComID
        WriteDataToLogFile(logMessage, "")

        ' ---------------------------------Get Transaction Detail----------------------------------------------------------------------
        dtTransactionDetail = POSDBSQLFront.POSManageTransaction.GetTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, isFrontTable)

        ' Only bills still in one of the three open-order states are screened; every other status
        ' goes straight on to the send. The screen looks at the first payment mapping row only. No
        ' row skips the bill, while a limit-account payment or a nonzero IsChargeToRoom makes it
        ' sendable. Otherwise both DummyRoom and TranCode must be set for it to be sent.
        Select Case dtTransactionDetail.Rows(0)("TransactionStatusID")
            Case GlobalVariable.transactionStatusID.OpenOrder, GlobalVariable.transactionStatusID.OpenAdvanceOrder, GlobalVariable.transactionStatusID.OpenOrderCanServeAdvanceOrder
                dtPaymentMapping = LinkComancheSQL.GetTransactionPMSCMCMappingPayment(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, dtTransactionDetail.Rows(0)("ShopID"), isFrontTable)
                If dtPaymentMapping.Rows.Count = 0 Then
                    ' --> ถ้าไม่เจอ Transaction ใน SaleDaily แสดงว่าแค่ Void มาจาก Front Table ให้ข้าม Transaction นี้ไป
                    isChargeToPayment = False
                Else
                    If dtPaymentMapping.Rows(0)("PaymentTypeID") = GlobalVariable.paymentType.NonCashLimitAccount Then
                        ' --> ถ้าบิลนี้จ่ายด้วยเงินเชื่อ ให้ส่งเข้าเป็น AR
                        isChargeToPayment = True
                    Else
                        If IsDBNull(dtPaymentMapping.Rows(0)("IsChargeToRoom")) Then dtPaymentMapping.Rows(0)("IsChargeToRoom") = 0
                        If dtPaymentMapping.Rows(0)("IsChargeToRoom") <> 0 Then
                            isChargeToPayment = True
                        Else
                            ' --> ถ้าไม่ตั้ง Payment นี้ให้ Charge to room ต้องมีการตั้ง Dummy Room Number ด้วย
                            ' --> ดึงข้อมูล Dummy Room Number จาก Mapping
                            If IsDBNull(dtPaymentMapping.Rows(0)("DummyRoom")) Then dtPaymentMapping.Rows(0)("DummyRoom") = ""
                            If IsDBNull(dtPaymentMapping.Rows(0)("TranCode")) Then dtPaymentMapping.Rows(0)("TranCode") = ""
                            If dtPaymentMapping.Rows(0)("DummyRoom") = "" Or dtPaymentMapping.Rows(0)("TranCode") = "" Then
                                isChargeToPayment = False
                            Else
                                isChargeToPayment = True
                            End If
                        End If
                    End If
                End If

                ' A skipped bill returns True with an empty resultText, so a batch send moves on
                ' to the next row instead of stopping.
                If Not isChargeToPayment Then
                    logMessage = "Not Send Data For TransactionID = " & transID & ", ComputerID = " & transComID & " (Other Receipt is not charge to room and not set dummy room or trancode.)"
                    WriteDataToLogFile(logMessage, "")
                    resultText = ""
                    Return True
                End If
        End Select


        Dim tempLog As String = ""

        logMessage = "Start Send Data For TransactionID = " & transID & ", ComputerID = " & transComID
        WriteDataToLogFile(logMessage, "")

        ' A failed check returns False without closing the connections; every caller of this
        ' worker closes them.
        If isCheckValidHotelDate Then
            If Not PMSComanche_CheckValidPOSSaleDateAndHotelDate(clsVariable, CDate(dtTransactionDetail.Rows(0)("SaleDate")), transID, transComID, resultText) Then
                Return False
            End If
        End If

        '----------------------------Declare Value----------------------------------------------------------------------------
        tempMappingShiftTime = FormatDateTimeForMySQL(POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))
        ' The server time read just above is stored in the export log at the end, while shift
        ' matching uses the bill's own time. The receipt header is cut to its first 20 characters
        ' before it serves as check number, reference and folio document number; a 24-character
        ' receipt keeps characters 1 to 20.
        myReceiptHeader = receiptNo
        If Len(myReceiptHeader) > 20 Then myReceiptHeader = Mid(myReceiptHeader, 1, 20)
        nonGuestRemark = ""

        ' The remark carries both transaction keys joined by "|", so a posted line can be traced
        ' back to the POS bill; transaction 1205 on computer 3 ends in "1205|3".
        displayComment = "From pRoMiSe System : " & transID & "|" & transComID
        apiSaleInfoDataList = New List(Of APIToCMC_SendSale_SaleInfo_Data)()
        apiSaleInfoData = New APIToCMC_SendSale_SaleInfo_Data()
        apiPostFolioData = New APIToCMC_SendSale_PostFolio_Data()
        apiPostInfDetailData = New APIToCMC_SendSale_PostInfDetail_Data()

        ' In API mode the single sale-info object is put in the list now and filled in place
        ' further down. The list is what CMCAPI_SendSaleTransactionToComanche receives at the end,
        ' so it holds exactly one sale per call.
        If clsVariable.isSendSaleDataViaAPI Then
            apiSaleInfoDataList.Add(apiSaleInfoData)
        End If


        Try
            '------------------------------------------------------------------------Check And Prepare Data Before Insert-----------------------------------------------------------
            tempLog = "Prepare Information Before Insert Data : Calculate Data For Export"
            ' The export figures are recalculated before any of the detail, payment, GL or order
            ' queries below run. A failure here returns False with this stage name prefixed to the
            ' message in the log.
            If Not CalculateDataForExportForOneTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, isFrontTable, resultText) Then
                logMessage = tempLog & " : " & resultText
                WriteDataToLogFile(logMessage, " ")
                Return False
            End If

            tempLog = "Prepare Information Before Insert Data : Retrieve Transaction For Send Data"
            ' The transaction detail is fetched again from the send-data query and replaces the
            ' row read earlier. From here on the totals, ReferenceNo, OutletCode, ShopID and
            ' ProductLevelCode all come from this table.
            dtTransactionDetail = LinkComancheSQL.GetTransactionDetailForSendData(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID)
            dtTemp = LinkComancheSQL.GetOtherIncomeTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID)

            ' A missing transaction counts as success with an empty resultText, so a batch send
            ' carries on.
            If dtTransactionDetail.Rows.Count = 0 Then
                logMessage = "Transaction Not Found!!"
                WriteDataToLogFile(logMessage, " ")
                resultText = ""
                Return True
            End If


            ' tempDate is the moment used to pick the shift: the open time when the setting says
            ' so, otherwise the paid time. Formatted by GetStringTimeFormatForSendToComanche, it
            ' is also the time sent with every posted line, and its date part is not used.
            If clsVariable.useTimeForMappingShiftType = GlobalVariable.USETIMEMAPPINGSHIFT_OPENTIME Then
                tempDate = CDate(dtTransactionDetail.Rows(0)("OpenTime"))
            Else
                tempDate = CDate(dtTransactionDetail.Rows(0)("PaidTime"))
            End If

            mappingShiftTime = GetStringTimeFormatForSendToComanche(tempDate)
            tempSaleDate = FormatDateForMySQL(dtTransactionDetail.Rows(0)("SaleDate"))
            ' The hotel's business date comes from the PMS database in direct mode or from the API
            ' in API mode.
            If Not clsVariable.isSendSaleDataViaAPI Then
                hotelDate = LinkComancheSQL.CMC_GetHotelDate(clsVariable.POSDBUtil, clsVariable.POSConn_Commanche)
            Else
                hotelDate = CMCAPI_GetHotelDate(clsVariable)
            End If

            ' An unset Date (Nothing) falls back to the sale date, so every folio and AR line
            ' still gets a posting date.
            If hotelDate = Nothing Then
                tempHotelDate = tempSaleDate
            Else
                tempHotelDate = FormatDateForMySQL(hotelDate)
            End If

            ' dtPaymentMapping now holds this bill's payment rows. The code below writes into it
            ' (RoomNo, DBNull defaults), and those in-memory edits feed the later steps of this
            ' call.
            dtPaymentMapping = LinkComancheSQL.GetTransactionPaymentDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, isFrontTable)

            tempLog = "Get Mapping Information"
            ' Both the shift mapping and the pay-type mapping are per shop, keyed by the
            ' transaction's ShopID.
            dtShiftMapping = LinkComancheSQL.ListAllCMCPMSShiftMapping(clsVariable.POSDBUtil, clsVariable.POSConn, dtTransactionDetail.Rows(0)("ShopID"))
            dtPayTypeMapping = LinkComancheSQL.ListAllCMCPMSPaymentMapping(clsVariable.POSDBUtil, clsVariable.POSConn, dtTransactionDetail.Rows(0)("ShopID"))

            tempLog = "Check Shift Mapping"
            ' dummyPayTypeRoom holds one code per payment: -99 means not mapped, and -1 means a
            ' room or account charge whose room comes from the payment's own card fields. Any
            ' other value is the index of the dtPayTypeMapping row to use for dummy room and
            ' TranCode. arPayTypeIndex holds -1, or the index of the mapping row that sends this
            ' payment to AR. Both arrays have one slot per payment row.
            Dim myShiftIndex As Integer = -1
            Dim dummyPayTypeRoom(dtPaymentMapping.Rows.Count - 1) As Integer
            Dim arPayTypeIndex(dtPaymentMapping.Rows.Count - 1) As Integer
            Dim i As Integer
            ' The first shift whose window contains tempDate wins, so with overlapping shifts the
            ' order of dtShiftMapping decides. No match leaves -1, and the send fails below.
            For i = 0 To dtShiftMapping.Rows.Count - 1
                shiftStartTime = dtShiftMapping.Rows(i)("StartTime")
                shiftEndTime = dtShiftMapping.Rows(i)("EndTime")
                If IsTimeBetween(tempDate, shiftStartTime, shiftEndTime) Then
                    myShiftIndex = i
                    Exit For
                End If
            Next

            tempLog = "Check Payment Mapping and Prepare Data To Calculate"
            Dim currentTotalAmount As Decimal = 0
            Dim currentAmount As Decimal = 0
            Dim totalCalculateVATRecord As Integer = 0

            currentVATRecord = 0
            guestPayType = True

            ' Besides mapping each payment, this loop sums the mapped amounts. currentTotalAmount
            ' covers every payment and later sizes the service shares, while currentAmount covers
            ' only the IsCalculateVAT payments and sizes the VAT shares. totalCalculateVATRecord
            ' counts the VAT payments so the last one can be recognised later.
            For i = 0 To dtPaymentMapping.Rows.Count - 1
                dummyPayTypeRoom(i) = -99
                arPayTypeIndex(i) = -1


                Select Case dtPaymentMapping.Rows(i)("PayTypeID")
                    ' Limit-account payments are always treated as charges, with no mapping row
                    ' and no AR index.
                    Case GlobalVariable.paymentType.NonCashLimitAccount
                        dummyPayTypeRoom(i) = -1
                    Case Else
                        ' Only the first mapping row with the same PayTypeID is examined. The Exit
                        ' For after the inner Select stops the search there, even when that row
                        ' leads to no usable mapping.
                        For j = 0 To dtPayTypeMapping.Rows.Count - 1
                            If dtPayTypeMapping.Rows(j)("PayTypeID") = dtPaymentMapping.Rows(i)("PayTypeID") Then
                                ' IsChargeToRoom 1 makes the payment a room charge;
                                ' IsSendPayTypeToAR 1 also marks it for AR through this same row.
                                Select Case dtPayTypeMapping.Rows(j)("IsChargeToRoom")
                                    Case 1
                                        dummyPayTypeRoom(i) = -1
                                        If dtPayTypeMapping.Rows(j)("IsSendPayTypeToAR") = 1 Then arPayTypeIndex(i) = j
                                    Case Else
                                        Select Case dtPaymentMapping.Rows(i)("PayTypeID")
                                            ' Pay type 2 is mapped per CreditCardTypeID, searching
                                            ' forward from the first matching row: an exact
                                            ' nonzero card type wins, otherwise a row with
                                            ' CreditCardTypeID 0 is the fallback. With rows 4
                                            ' (type 2, card 0) and 5 (type 2, card 3), a payment
                                            ' with card 3 maps to row 5 and card 7 maps to row 4.
                                            ' Without a card-0 row, card 7 stays -99 and the send
                                            ' fails.
                                            Case 2
                                                If dtPaymentMapping.Rows(i)("PayTypeID") = 2 Then
                                                    For k = j To dtPayTypeMapping.Rows.Count - 1
                                                        If dtPayTypeMapping.Rows(k)("PayTypeID") = dtPaymentMapping.Rows(i)("PayTypeID") And _
                                                            dtPayTypeMapping.Rows(k)("CreditCardTypeID") = dtPaymentMapping.Rows(i)("CreditCardType") And _
                                                            dtPaymentMapping.Rows(i)("CreditCardType") <> 0 Then

                                                            dummyPayTypeRoom(i) = k
                                                            Exit For
                                                        End If
                                                    Next

                                                    If dummyPayTypeRoom(i) = -99 Then
                                                        For k = j To dtPayTypeMapping.Rows.Count - 1
                                                            If dtPayTypeMapping.Rows(k)("PayTypeID") = dtPaymentMapping.Rows(i)("PayTypeID") And _
                                                                dtPayTypeMapping.Rows(k)("CreditCardTypeID") = 0 Then

                                                                dummyPayTypeRoom(i) = k
                                                                Exit For
                                                            End If
                                                        Next
                                                    End If
                                                End If

                                                ' The AR flag is read from the row actually chosen,
                                                ' which for pay type 2 can differ from the first
                                                ' matching row j.
                                                If dummyPayTypeRoom(i) <> -99 AndAlso dtPayTypeMapping.Rows(dummyPayTypeRoom(i))("IsSendPayTypeToAR") = 1 Then arPayTypeIndex(i) = dummyPayTypeRoom(i)

                                            ' Every other pay type uses row j directly.
                                            ' IsChargeToRoom 2 always sends the payment to AR
                                            ' through that row; for other values IsSendPayTypeToAR
                                            ' decides.
                                            Case Else
                                                dummyPayTypeRoom(i) = j
                                                If dtPayTypeMapping.Rows(j)("IsChargeToRoom") = 2 Then
                                                    arPayTypeIndex(i) = j
                                                Else
                                                    If dtPayTypeMapping.Rows(j)("IsSendPayTypeToAR") = 1 Then arPayTypeIndex(i) = j
                                                End If
                                        End Select
                                End Select
                                Exit For
                            End If
                        Next
                End Select

                ' One unmapped payment ends the scan and leaves later slots at their zero default;
                ' the send is refused below, after the shift check.
                If dummyPayTypeRoom(i) = -99 Then
                    ' --> ไม่มีการตั้งค่า mapping ให้ send payment นี้
                    guestPayType = False
                    Exit For
                Else

                    ' Only mapped payments reach the totals, so both sums cover every payment
                    ' exactly when the scan ran to the end.
                    currentTotalAmount = currentTotalAmount + dtPaymentMapping.Rows(i)("Amount")


                    If dtPaymentMapping.Rows(i)("IsCalculateVAT") = 1 Then
                        currentAmount = currentAmount + dtPaymentMapping.Rows(i)("Amount")
                        totalCalculateVATRecord = totalCalculateVATRecord + 1
                    End If
                End If
            Next


            ' The shift failure is reported before the payment failure, so a bill failing both
            ' shows only the shift message, with the time as HH:mm.
            If myShiftIndex = -1 Then
                logMessage = "Can not find Shift Mapping for this transaction. (" & Format(tempDate, "HH:mm") & ")"
                WriteDataToLogFile(logMessage, " ")
                resultText = logMessage
                Return False
            End If

            If Not guestPayType Then
                logMessage = "Can not find Payment Mapping for this transaction"
                WriteDataToLogFile(logMessage, "")
                resultText = logMessage
                Return False
            End If


            ' The chosen shift supplies the ids that scope the GL and order queries, plus the
            ' default TranCode and the VAT and service account codes. DBNull codes become empty
            ' strings so the later string tests and inserts get text.
            posShiftID = dtShiftMapping.Rows(myShiftIndex)("ShiftID")
            productLevelID = dtShiftMapping.Rows(myShiftIndex)("ProductLevelID")

            If IsDBNull(dtShiftMapping.Rows(myShiftIndex)("TranCode")) Then dtShiftMapping.Rows(myShiftIndex)("TranCode") = ""
            If IsDBNull(dtShiftMapping.Rows(myShiftIndex)("VAT_AccountCode")) Then dtShiftMapping.Rows(myShiftIndex)("VAT_AccountCode") = ""
            If IsDBNull(dtShiftMapping.Rows(myShiftIndex)("Service_AccountCode")) Then dtShiftMapping.Rows(myShiftIndex)("Service_AccountCode") = ""
            If IsDBNull(dtShiftMapping.Rows(myShiftIndex)("ShiftCode")) Then dtShiftMapping.Rows(myShiftIndex)("ShiftCode") = ""

            tempLog = "Get GL Data From ProductGroup/ Dept"
            ' dtGLProdGroup holds per-group GL totals keyed by Major, and dtGLProdDept holds
            ' department rows with Major and Minor. dtOrderMajor splits each payment by product
            ' group with PayDetailID, PayPrice, PayPriceVAT and TranCode, and drives both the
            ' revenue lines and the AR totals.
            dtGLProdGroup = LinkComancheSQL.GetGLDataFromProductGroup(clsVariable.POSDBUtil, clsVariable.POSConn, productLevelID, posShiftID, transID, transComID, isFrontTable)
            dtGLProdDept = LinkComancheSQL.GetGLDataFromProductDept(clsVariable.POSDBUtil, clsVariable.POSConn, productLevelID, posShiftID, transID, transComID)
            Dim dtOrderMajor As DataTable = LinkComancheSQL.GetPaymentByOrderDetailMappingProductGroup(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, posShiftID, productLevelID, isFrontTable)

            Dim allRoomNoList() As String, allTranCodeList() As String
            Dim paymentAmount As Decimal
            allRoomNoList = {}
            allTranCodeList = {}

            Dim tempRoomNo As String, tempTranCode As String
            tempRoomNo = ""
            tempTranCode = ""

            ' Each payment gets its room number written into its own RoomNo column: for charges
            ' (-1) the CreditCardNo value is the room, and for mapped payments it is the mapping's
            ' DummyRoom. The CardHolderName and CreditCardNo defaults also spare the later guest
            ' lookup from meeting DBNull.
            For i = 0 To dtPaymentMapping.Rows.Count - 1
                If dummyPayTypeRoom(i) = -1 Then
                    If IsDBNull(dtPaymentMapping.Rows(i)("CardHolderName")) Then dtPaymentMapping.Rows(i)("CardHolderName") = ""
                    If IsDBNull(dtPaymentMapping.Rows(i)("CreditCardNo")) Then dtPaymentMapping.Rows(i)("CreditCardNo") = ""
                    dtPaymentMapping.Rows(i)("RoomNo") = dtPaymentMapping.Rows(i)("CreditCardNo")
                Else
                    If IsDBNull(dtPayTypeMapping.Rows(dummyPayTypeRoom(i))("DummyRoom")) Then dtPayTypeMapping.Rows(dummyPayTypeRoom(i))("DummyRoom") = ""
                    dtPaymentMapping.Rows(i)("RoomNo") = dtPayTypeMapping.Rows(dummyPayTypeRoom(i))("DummyRoom")
                End If

                ' allRoomNoList gets exactly one entry per payment, in payment order, possibly
                ' empty. The API lookup relies on that order, because apiGuestRoomResultList is
                ' indexed the same way.
                ReDim Preserve allRoomNoList(allRoomNoList.Length)
                allRoomNoList(allRoomNoList.Length - 1) = dtPaymentMapping.Rows(i)("RoomNo")

                ' Mapped payments add their payment TranCode to the validation list. Room charges
                ' add none, because no payment counter-line is posted for them.
                If dummyPayTypeRoom(i) <> -1 Then
                    If IsDBNull(dtPayTypeMapping.Rows(dummyPayTypeRoom(i))("TranCode")) Then dtPayTypeMapping.Rows(dummyPayTypeRoom(i))("TranCode") = ""
                    tranCode = dtPayTypeMapping.Rows(dummyPayTypeRoom(i))("TranCode")


                    ReDim Preserve allTranCodeList(allTranCodeList.Length)
                    allTranCodeList(allTranCodeList.Length - 1) = tranCode
                End If

            Next
            ' A product-group row without a TranCode of its own takes the shift's TranCode. The
            ' default is written back into dtOrderMajor because the revenue loop reads TranCode
            ' from these rows, and every row's code is also added for validation.
            For i = 0 To dtOrderMajor.Rows.Count - 1
                If IsDBNull(dtOrderMajor.Rows(i)("TranCode")) Then dtOrderMajor.Rows(i)("TranCode") = ""
                If dtOrderMajor.Rows(i)("TranCode") = "" Then dtOrderMajor.Rows(i)("TranCode") = dtShiftMapping.Rows(myShiftIndex)("TranCode")

                ReDim Preserve allTranCodeList(allTranCodeList.Length)
                allTranCodeList(allTranCodeList.Length - 1) = dtOrderMajor.Rows(i)("TranCode")
            Next

            ' Both tables start empty so the API branch, which never fills them, still passes real
            ' objects around; apiGuestRoomResultList starts as an empty array.
            dtActiveGuest = New DataTable
            dtTranList = New DataTable
            ReDim apiGuestRoomResultList(-1)
            ' Every room and tran code is checked before anything is written, so one unknown room
            ' or code fails the whole send with nothing posted to the PMS.
            If Not clsVariable.isSendSaleDataViaAPI Then
                If Not GetAndCheckValidateGuestAndTranCodeForSendDataToComanche(clsVariable, allRoomNoList, allTranCodeList, dtTranList, dtActiveGuest, resultText) Then
                    Return False
                End If
            Else
                If Not GetAndCheckValidateGuestDetailForSendDataToComancheForUsingAPI(clsVariable, allRoomNoList, apiGuestRoomResultList, resultText) Then
                    Return False
                End If
            End If


            ' Room info from an earlier send of this transaction is deleted here, so the rows
            ' inserted below replace it rather than add to it.
            LinkComancheSQL.DeleteCMCPMSPaymentRoomInfo(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID)

            '------------------------------------------------------------------------------------------------------------
            '-----------------------------------------Get FolioSeq And Prepare Data----------------------------------
            tempLog = "Get FolioSeq"
            ' isForExportToAR decides whether a folio sequence is reserved. A bill containing any
            ' limit-account payment gets none.
            isForExportToAR = True
            sendToComanche = True

            If sendToComanche Then
                ' --> เช็คว่า ถ้าจ่ายด้วยเงินเงื่อ อนุญาตให้ Export เข้า AR ได้หรือไม่
                For i = 0 To dtPaymentMapping.Rows.Count - 1
                    If dtPaymentMapping.Rows(i)("PayTypeID") = GlobalVariable.paymentType.NonCashLimitAccount Then
                        isForExportToAR = False
                        Exit For
                    End If
                Next

            Else
                ' --> ถ้าไม่ใช่ เราอนุญาตให้ไม่ต้อง Export เข้า AR ได้เสมอ (หรือมีการรับชำระค่าห้อง Transaction นี้มาก่อน)
                isForExportToAR = True
            End If

            ' folioSeq 0 is then used for every folio line, and the blank-reference fallback below
            ' also takes 0.
            If Not isForExportToAR Then
                ' --> ถ้าไม่อนุญาต Export เข้า AR folioSeq ให้เป็น 0
                folioSeq = 0
            Else
                ' Otherwise the next number is the shop's stored maximum plus one. If the store
                ' holds 0, direct mode asks the PMS for the highest number already posted for this
                ' product level and takes its absolute value, since this code posts sequences
                ' negated; API mode starts from 0. A store at 41 gives 42, and an empty store with
                ' a PMS maximum of -57 gives 58.
                folioSeq = LinkComancheSQL.GetNewFolioSeq(clsVariable.POSDBUtil, clsVariable.POSConn, dtTransactionDetail.Rows(0)("ShopID"))
                If folioSeq = 0 Then
                    If Not clsVariable.isSendSaleDataViaAPI Then
                        folioSeq = LinkComancheSQL.CMC_GetNewFolioSeqFromFolioTran(clsVariable.POSDBUtil, clsVariable.POSConn_Commanche, dtTransactionDetail.Rows(0)("ProductLevelCode"), clsUtilData.POSDBName)
                    Else
                        folioSeq = 0
                    End If

                    If folioSeq = 0 Then
                        folioSeq = 0
                    Else
                        If folioSeq < 0 Then
                            folioSeq = folioSeq * -1
                        End If
                    End If
                    folioSeq = folioSeq + 1
                Else
                    folioSeq = folioSeq + 1
                End If
                ' The positive value is saved as the shop's new maximum before it is negated, so
                ' the next transaction continues from it; AR later uses Math.Abs to get it back.
                LinkComancheSQL.UpdateMaxFolioSeq(clsVariable.POSDBUtil, clsVariable.POSConn, dtTransactionDetail.Rows(0)("ShopID"), folioSeq)

                ' --> ต้องส่งเลขข้อมูลใน folio dbf ติดลบเสมอ เพราะcontent ของ รายการใน posinfodetail คือข้อมูล Void ของ Transaction นั้น
                folioSeq = folioSeq * -1
            End If


            dtPaidStaff = LinkComancheSQL.GetPaidStaffData(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, isFrontTable)

            ' The staff name sent is "*" plus the staff code, or "*" plus the paid staff id when
            ' the code is missing, such as "*S01" or "*17". dtPaidStaff must return at least one
            ' row.
            If IsDBNull(dtPaidStaff.Rows(0)("StaffCode")) Then
                staffName = "*" & dtPaidStaff.Rows(0)("PaidStaffID")
            Else
                staffName = "*" & dtPaidStaff.Rows(0)("StaffCode")
            End If

            If IsDBNull(dtTransactionDetail.Rows(0)("ReferenceNo")) Then dtTransactionDetail.Rows(0)("ReferenceNo") = ""
            If IsDBNull(dtTransactionDetail.Rows(0)("OutletCode")) Then dtTransactionDetail.Rows(0)("OutletCode") = ""
            outletCode = dtTransactionDetail.Rows(0)("OutletCode")

            ' A blank ReferenceNo takes the folio sequence, which is negative or 0 at this point,
            ' and any reference is cut to 7 characters, so -1234567 becomes -123456. The edited
            ' row value is what every later folio and GL insert sends.
            If dtTransactionDetail.Rows(0)("ReferenceNo") = "" Then dtTransactionDetail.Rows(0)("ReferenceNo") = folioSeq
            If Len(dtTransactionDetail.Rows(0)("ReferenceNo")) > 7 Then dtTransactionDetail.Rows(0)("ReferenceNo") = Mid(dtTransactionDetail.Rows(0)("ReferenceNo"), 1, 7)
            ' The API sale header always uses folio number 1 and carries the truncated receipt
            ' header as both check number and reference; only the direct-mode inserts use
            ' ReferenceNo.
            If clsVariable.isSendSaleDataViaAPI Then
                apiSaleInfoData.shiftcode = dtShiftMapping.Rows(myShiftIndex)("ShiftCode")
                apiSaleInfoData.outletcode = outletCode
                apiSaleInfoData.remark = displayComment
                apiSaleInfoData.checkNo = myReceiptHeader
                apiSaleInfoData.folioNumber = 1
                apiSaleInfoData.reference = myReceiptHeader
            End If


            tempLog = "PayDetail For Folio"

            ' Both start at the bill totals and are drawn down as shares are handed out, so the
            ' last payment to receive a share gets exactly what rounding left over.
            vatBeforePay = dtTransactionDetail.Rows(0)("TransactionVAT")
            serviceChargeBeforePay = dtTransactionDetail.Rows(0)("ServiceChargeBeforeVAT")

            tranCode = ""

            ' Per payment, this loop resolves the guest, masks the card number and works out this
            ' payment's VAT and service share. It then posts one revenue line per product-group
            ' row, posts the payment counter-line and records room info.
            For i = 0 To dtPaymentMapping.Rows.Count - 1

                logMessage = "Get Guest/ Room Detail "

                If Not clsVariable.isSendSaleDataViaAPI Then
                    ' In direct mode the guest comes from the rows loaded during validation. A
                    ' charge carrying a CardHolderName is matched on rowids against that value;
                    ' otherwise the match is on room number, and the first match is used. An empty
                    ' RoomNo or no match posts with guest fields 0, an empty room and folio 1.
                    If dtPaymentMapping.Rows(i)("RoomNo") = "" Then
                        guestResult = New DataRow() {}
                    Else
                        If dummyPayTypeRoom(i) = -1 AndAlso dtPaymentMapping.Rows(i)("CardHolderName") <> "" Then
                            guestResult = dtActiveGuest.Select("rowids = '" & ReplaceSuitableStringForSQL(dtPaymentMapping.Rows(i)("CardHolderName")) & "'")
                        Else
                            guestResult = dtActiveGuest.Select("room = '" & ReplaceSuitableStringForSQL(dtPaymentMapping.Rows(i)("RoomNo")) & "'")
                        End If
                    End If

                    If guestResult.Length = 0 Then
                        guestRowID = 0
                        reservNo = 0
                        rsvnNo = 0
                        roomNo = ""
                        guestNo = 0
                        defFolio = 1
                    Else
                        guestRowID = guestResult(0)("rowids")
                        reservNo = guestResult(0)("reservno")
                        rsvnNo = guestResult(0)("rsvnno")
                        roomNo = guestResult(0)("room")
                        guestNo = guestResult(0)("guestno")
                        defFolio = guestResult(0)("deffolio")
                    End If
                Else
                    ' In API mode the guest comes from the per-room search results. Reservation
                    ' numbers are not filled in this mode and stay 0, and the default folio comes
                    ' from the guest's foloNumber.
                    Dim tmpApiGuestResult As APIToCMC_Guest_GuestResult_Data = New APIToCMC_Guest_GuestResult_Data()
                    Dim tmpCMCGuestRoomData As APIToCMC_Guest_RoomResult_Data = New APIToCMC_Guest_RoomResult_Data()
                    Dim checkRoomResult As Boolean
                    If dtPaymentMapping.Rows(i)("RoomNo") = "" Then
                        checkRoomResult = False
                    Else
                        If dummyPayTypeRoom(i) = -1 AndAlso dtPaymentMapping.Rows(i)("CardHolderName") <> "" Then
                            checkRoomResult = SearchRoomAndGuestFromGuestIDForAPIGeustRoomResult(clsVariable, apiGuestRoomResultList, dtPaymentMapping.Rows(i)("CardHolderName"), tmpCMCGuestRoomData, tmpApiGuestResult)
                        Else
                            checkRoomResult = SearchRoomAndGuestFromRoomNoForAPIGeustRoomResult(clsVariable, apiGuestRoomResultList, dtPaymentMapping.Rows(i)("RoomNo"), tmpCMCGuestRoomData, tmpApiGuestResult)
                        End If
                    End If

                    If Not checkRoomResult Then
                        guestRowID = 0
                        reservNo = 0
                        rsvnNo = 0
                        roomNo = ""
                        guestNo = 0
                        defFolio = 1
                    Else
                        guestRowID = tmpApiGuestResult.GuestID
                        reservNo = 0
                        rsvnNo = 0
                        roomNo = tmpCMCGuestRoomData.RoomNumber
                        guestNo = tmpApiGuestResult.GustNo
                        defFolio = tmpApiGuestResult.foloNumber
                    End If
                End If

                ' Only pay type 2 sends a card number, masked by
                ' GetStringForCreditCardNoForSendToComanche; every other type sends an empty
                ' string.
                If dtPaymentMapping.Rows(i)("PayTypeID") = 2 Then
                    If IsDBNull(dtPaymentMapping.Rows(i)("CreditCardNo")) Then dtPaymentMapping.Rows(i)("CreditCardNo") = ""
                    creditCardNo = GetStringForCreditCardNoForSendToComanche(dtPaymentMapping.Rows(i)("CreditCardNo"))
                Else
                    creditCardNo = ""
                End If


                ' paymentAmount is negated and made absolute again further down, in that order.
                paymentAmount = dtPaymentMapping.Rows(i)("Amount")

                ' VAT is shared only among payments flagged IsCalculateVAT, in proportion to their
                ' amount over currentAmount, and the last flagged payment takes the remainder. VAT
                ' 70 over flagged payments of 600 and 400 gives 42, then the remaining 28.
                ' Unflagged payments carry no VAT.
                If dtPaymentMapping.Rows(i)("IsCalculateVAT") = 1 Then
                    currentVATRecord = currentVATRecord + 1

                    If currentVATRecord = totalCalculateVATRecord Then
                        currentVATPrice = Format(vatBeforePay, clsVariable.stringFormat_PMS_Price)
                        vatBeforePay = 0
                    Else
                        ' --> Calculate All Payment For This Amount To CMC.
                        If currentAmount = 0 Then
                            currentVATPrice = 0
                        Else
                            ' Each share is rounded by converting it through the price format
                            ' string back to Decimal; if that format keeps two decimals, 33.333
                            ' becomes 33.33.
                            currentVATPrice = Format((dtTransactionDetail.Rows(0)("TransactionVAT") * paymentAmount / currentAmount), clsVariable.stringFormat_PMS_Price)
                        End If
                        vatBeforePay = vatBeforePay - currentVATPrice
                    End If
                Else
                    currentVATPrice = 0
                End If


                ' Service charge is shared over all payments by amount over currentTotalAmount,
                ' and the last payment by position takes the remainder; service 100 over payments
                ' of 250 and 750 gives 25, then 75.
                If i = dtPaymentMapping.Rows.Count - 1 Then
                    currentService = Format(serviceChargeBeforePay, clsVariable.stringFormat_PMS_Price)
                    serviceChargeBeforePay = 0
                Else
                    If currentTotalAmount = 0 Then
                        currentService = 0
                    Else
                        currentService = Format((dtTransactionDetail.Rows(0)("ServiceChargeBeforeVAT") * paymentAmount / currentTotalAmount), clsVariable.stringFormat_PMS_Price)
                    End If
                    serviceChargeBeforePay = serviceChargeBeforePay - currentService
                End If


                ' PayDetailID picks this payment's product-group rows. A payment with no such rows
                ' posts no revenue line, and its VAT and service shares only reach the
                ' counter-line and room info.
                selectCondition = "PayDetailID = " & dtPaymentMapping.Rows(i)("PayDetailID")

                orderResult = dtOrderMajor.Select(selectCondition)

                ' This payment's VAT and service shares are split again across its product-group
                ' rows, in proportion to PayPrice over the payment amount, and the last row takes
                ' what is left. Example: a payment of 300 with VAT 30 over rows of 100 and 200
                ' gives 10.00, then the remaining 20.00.
                vatLeftForOrderRows = currentVATPrice
                serviceChargeLeftForOrderRows = currentService

                For k = 0 To orderResult.Length - 1
                    currentTotalPrice = orderResult(k)("PayPrice")

                    ' A zero VAT share gives every row zero VAT without dividing; otherwise the
                    ' share is split by PayPrice over the payment amount, and the last row takes
                    ' the rest.
                    If vatLeftForOrderRows = 0 Then
                        orderRowVATPrice = 0
                    Else
                        If k = orderResult.Length - 1 Then
                            orderRowVATPrice = Format(vatLeftForOrderRows, clsVariable.stringFormat_PMS_Price)
                            vatLeftForOrderRows = 0
                        Else
                            If paymentAmount = 0 Then
                                orderRowVATPrice = 0
                            Else
                                orderRowVATPrice = Format(((currentVATPrice * currentTotalPrice) / paymentAmount), clsVariable.stringFormat_PMS_Price)
                            End If
                            vatLeftForOrderRows = vatLeftForOrderRows - orderRowVATPrice
                        End If
                    End If

                    ' Service follows the same split but has no zero shortcut, so the last row
                    ' always receives whatever service is left.
                    If k = orderResult.Length - 1 Then
                        orderRowServiceCharge = Format(serviceChargeLeftForOrderRows, clsVariable.stringFormat_PMS_Price)
                        serviceChargeLeftForOrderRows = 0
                    Else
                        If paymentAmount = 0 Then
                            orderRowServiceCharge = 0
                        Else
                            orderRowServiceCharge = Format(((currentService * currentTotalPrice) / paymentAmount), clsVariable.stringFormat_PMS_Price)
                        End If
                        serviceChargeLeftForOrderRows = serviceChargeLeftForOrderRows - orderRowServiceCharge
                    End If

                    ' The revenue line's code is empty for room charges and for mappings with
                    ' IsChargeToRoom 3, and "I" for every other mapped payment.
                    If dummyPayTypeRoom(i) = -1 Then
                        shiftCode = ""
                    Else
                        If dtPayTypeMapping.Rows(dummyPayTypeRoom(i))("IsChargeToRoom") = 3 Then
                            shiftCode = ""
                        Else
                            shiftCode = "I"
                        End If
                    End If

                    ' The void factor is applied after the split, so a void's per-row shares match
                    ' the sale's exactly with the sign flipped.
                    currentTotalPrice = mulValueForVoid * currentTotalPrice
                    orderRowVATPrice = mulValueForVoid * orderRowVATPrice
                    orderRowServiceCharge = mulValueForVoid * orderRowServiceCharge


                    ' Each revenue line is posted under its product group's TranCode, which the
                    ' pre-validation step already confirmed or filled from the shift.
                    tranCode = orderResult(k)("TranCode")

                    ' In direct mode the line's TranCode is looked up in the tran list loaded
                    ' during validation for its description and tax settings. A code not found is
                    ' logged and the line is skipped rather than failing the send.
                    If Not clsVariable.isSendSaleDataViaAPI Then
                        tranResult = dtTranList.Select("code = '" & ReplaceSuitableStringForSQL(tranCode) & "'")

                        If tranResult.Count = 0 Then
                            logMessage = "Can not find TranList For TransCode (TranCode = " & tranCode & ") "
                            WriteDataToLogFile(logMessage, " ")
                        End If

                        If tranResult.Count > 0 Then
                            tempLog = "Insert Data To FolioTran (For Revenue)"

                            ' The running number is fetched right before each insert. folioTranNo
                            ' keeps the last revenue line's number, and the room-info row and
                            ' every GL row below reuse that value.
                            folioTranNo = LinkComancheSQL.CMC_GetMaxRunningNo(clsVariable.POSDBUtil, clsVariable.POSConn_Commanche, "foliotran", "tranno", True, True)

                            logMessage = "Insert Data To FolioTran For Revenue : folioTranNo = " & folioTranNo & ", folioSeq = " & folioSeq
                            WriteDataToLogFile(logMessage, " ")

                            If IsDBNull(tranResult(0)("vat_per")) Then tranResult(0)("vat_per") = 0
                            If IsDBNull(tranResult(0)("serv_per")) Then tranResult(0)("serv_per") = 0
                            If IsDBNull(tranResult(0)("additiontaxper")) Then tranResult(0)("additiontaxper") = 0
                            LinkComancheSQL.CMC_InsertFolioTran(clsVariable.POSDBUtil, clsVariable.POSConn_Commanche, defFolio, guestRowID, reservNo, tempHotelDate, rsvnNo, roomNo, guestNo, tranCode, myReceiptHeader, shiftCode, currentTotalPrice, folioSeq, currentTotalPrice, staffName, folioTranNo, displayComment, mappingShiftTime, orderRowVATPrice, orderRowServiceCharge, nonGuestRemark, tranResult(0)("description"), tranResult(0)("vat_per"), tranResult(0)("serv_per"), tranResult(0)("caltaxfrom"), dtTransactionDetail.Rows(0)("ReferenceNo"), dtPaymentMapping.Rows(i)("PayTypeCode"), 0, tranResult(0)("taxcalctype"), 0, tranResult(0)("additiontaxper"), tempHotelDate, creditCardNo, outletCode, clsUtilData.POSDBName, dtPaymentMapping.Rows(i)("PaidByName"))
                        End If
                    Else
                        ' API mode appends the same figures as a post-folio entry instead of
                        ' writing a row, so no running number is taken and folioTranNo keeps its
                        ' earlier value.
                        apiSaleInfoData.postFolio.Add(APIToCMC_SendSale_PostFolio_Data.NewPostFolioTran(clsVariable, roomNo, guestNo, tranCode, "", nonGuestRemark, dtPaymentMapping.Rows(i)("PaidByName"), shiftCode, currentTotalPrice, orderRowVATPrice, 0, orderRowServiceCharge))
                    End If

                Next

                ' --------------------------------------------------Insert Payment-------------------------------------------------------------------------------------
                If dummyPayTypeRoom(i) = -1 Then
                    ' guestPayType is reused from the mapping scan as the switch for posting a
                    ' payment counter-line; room charges never get one.
                    guestPayType = False
                Else
                    ' A mapping with IsChargeToRoom 3 also gets no counter-line, matching its
                    ' empty revenue code above.
                    If dtPayTypeMapping.Rows(dummyPayTypeRoom(i))("IsChargeToRoom") = 3 Then
                        guestPayType = False
                    Else
                        guestPayType = True
                    End If
                End If

                ' Counter-lined payments post the whole payment, with its VAT and service shares,
                ' under the pay type's own TranCode. tranCode keeps this value for the room-info
                ' row.
                If guestPayType Then
                    If IsDBNull(dtPayTypeMapping.Rows(dummyPayTypeRoom(i))("TranCode")) Then dtPayTypeMapping.Rows(dummyPayTypeRoom(i))("TranCode") = ""
                    tranCode = dtPayTypeMapping.Rows(dummyPayTypeRoom(i))("TranCode")

                    tempLog = "Insert Data To FolioTran (For Payment)"
                    ' The counter-line is marked "C" for a void send and "P" for a sale.
                    If isForVoidOnly Then
                        shiftCode = "C"
                    Else
                        shiftCode = "P"
                    End If


                    ' Negating first turns the payment into a credit against the revenue lines,
                    ' then the void factor flips it back. A 300 payment posts -300 for the sale
                    ' and +300 for its void.
                    paymentAmount = paymentAmount * -1
                    currentVATPrice = currentVATPrice * -1
                    currentService = currentService * -1

                    paymentAmount = mulValueForVoid * paymentAmount
                    currentVATPrice = mulValueForVoid * currentVATPrice
                    currentService = mulValueForVoid * currentService


                    If Not clsVariable.isSendSaleDataViaAPI Then
                        tranResult = dtTranList.Select("code = '" & ReplaceSuitableStringForSQL(tranCode) & "'")

                        If tranResult.Count = 0 Then
                            logMessage = "Can not find TranList For TransCode For Other Payment TypeID : " & dtPaymentMapping.Rows(i)("PayTypeID") & "  (TranCode = " & tranCode & ") "
                            WriteDataToLogFile(logMessage, " ")
                        End If
                        If tranResult.Count > 0 Then
                            ' The counter-line takes its own running number, stored separately
                            ' from the revenue folioTranNo in the room-info row.
                            paymentFolioTranNo = LinkComancheSQL.CMC_GetMaxRunningNo(clsVariable.POSDBUtil, clsVariable.POSConn_Commanche, "foliotran", "tranno", True, True)

                            logMessage = "Insert Data To FolioTran For Payment : folioTranNo = " & paymentFolioTranNo & ", folioSeq = " & folioSeq
                            WriteDataToLogFile(logMessage, " ")

                            If IsDBNull(tranResult(0)("vat_per")) Then tranResult(0)("vat_per") = 0
                            If IsDBNull(tranResult(0)("serv_per")) Then tranResult(0)("serv_per") = 0
                            If IsDBNull(tranResult(0)("additiontaxper")) Then tranResult(0)("additiontaxper") = 0
                            If IsDBNull(tranResult(0)("caltaxfrom")) Then tranResult(0)("caltaxfrom") = 0
                            LinkComancheSQL.CMC_InsertFolioTran(clsVariable.POSDBUtil, clsVariable.POSConn_Commanche, defFolio, guestRowID, reservNo, tempHotelDate, rsvnNo, roomNo, guestNo, tranCode, myReceiptHeader, shiftCode, paymentAmount, folioSeq, paymentAmount, staffName, paymentFolioTranNo, displayComment, mappingShiftTime, currentVATPrice, currentService, nonGuestRemark, tranResult(0)("description"), tranResult(0)("vat_per"), tranResult(0)("serv_per"), tranResult(0)("caltaxfrom"), dtTransactionDetail.Rows(0)("ReferenceNo"), dtPaymentMapping.Rows(i)("PayTypeCode"), 0, tranResult(0)("taxcalctype"), 0, tranResult(0)("additiontaxper"), tempHotelDate, creditCardNo, outletCode, clsUtilData.POSDBName, dtPaymentMapping.Rows(i)("PaidByName"))
                        End If
                    Else
                        apiSaleInfoData.postFolio.Add(APIToCMC_SendSale_PostFolio_Data.NewPostFolioTran(clsVariable, roomNo, guestNo, tranCode, "", nonGuestRemark, dtPaymentMapping.Rows(i)("PaidByName"), shiftCode, paymentAmount, currentVATPrice, 0, currentService))
                        ' In API mode paymentFolioTranNo is set to -99 to mark a counter-line
                        ' posted through the API rather than under a database row number.
                        paymentFolioTranNo = -99
                    End If
                Else
                    ' 0 marks that no counter-line was posted for this payment.
                    paymentFolioTranNo = 0
                End If

                ' -------------------------------------------Insert Room Info--------------------------------------------------------------------------
                tempLog = "Insert CMC PMS Payment Room Info"
                ' j is reused here as a flag: 1 for a room-charge payment, 0 for a mapped one.
                If dummyPayTypeRoom(i) = -1 Then
                    j = 1
                Else
                    j = 0
                End If


                ' Room info stores unsigned figures whether this is a sale or a void, together
                ' with the negative folioSeq, the last revenue folioTranNo, and the counter-line
                ' number. tranCode is the pay type's code for counter-lined payments; otherwise it
                ' is whatever the revenue loop last set.
                paymentAmount = Math.Abs(paymentAmount)
                currentVATPrice = Math.Abs(currentVATPrice)
                currentService = Math.Abs(currentService)
                LinkComancheSQL.InsertCMCPMSPaymentRoomInfo(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, dtTransactionDetail.Rows(0)("ShopID"), tempSaleDate, dtPaymentMapping.Rows(i)("PayDetailID"), paymentAmount, dtPaymentMapping.Rows(i)("PayTypeID"), j, tranCode, currentVATPrice, currentService, folioSeq, folioTranNo, paymentFolioTranNo, guestRowID, roomNo)

            Next
            ' Every GL line below uses code "P" and is posted under the shift's TranCode.
            shiftCode = "P"


            tranCode = dtShiftMapping.Rows(myShiftIndex)("TranCode")

            ' The shift-level line posts the whole bill's retail, service, VAT and discount with
            ' "@DSV" in both symbol fields. It is sent only when the shift has a VAT or service
            ' account code.
            If dtShiftMapping.Rows(myShiftIndex)("VAT_AccountCode") <> "" Or dtShiftMapping.Rows(myShiftIndex)("Service_AccountCode") <> "" Then

                monthSymbol = "@DSV"
                daySymbol = "@DSV"
                glDisplayComment = "VAT/ Tax and Service"

                tempLog = "Insert GL Data For Shift"

                If Not clsVariable.isSendSaleDataViaAPI Then
                    ' Direct mode takes a fresh posinfdetail row number for each GL line and
                    ' passes folioTranNo, linking the line to the last revenue folio line; API
                    ' mode collects the same values in postInfdetail.
                    posInfoNo = LinkComancheSQL.CMC_GetMaxRunningNo(clsVariable.POSDBUtil, clsVariable.POSConn_Commanche, "posinfdetail", "rowids", True, True)
                    LinkComancheSQL.CMC_InsertPOSInfoDetail(clsVariable.POSDBUtil, clsVariable.POSConn_Commanche, folioTranNo, outletCode, dtShiftMapping.Rows(myShiftIndex)("ShiftCode"), dtTransactionDetail.Rows(0)("ReferenceNo"), monthSymbol, daySymbol, tranCode, glDisplayComment, dtTransactionDetail.Rows(0)("TotalRetailPriceBeforeVAT"), dtTransactionDetail.Rows(0)("ServiceChargeBeforeVAT"), dtTransactionDetail.Rows(0)("TransactionVAT"), dtTransactionDetail.Rows(0)("DiscountPriceBeforeVAT"), "", "", dtShiftMapping.Rows(myShiftIndex)("Service_AccountCode"), dtShiftMapping.Rows(myShiftIndex)("VAT_AccountCode"), staffName, mappingShiftTime, tempSaleDate, shiftCode, posInfoNo, "", 0, "")
                Else
                    apiSaleInfoData.postInfdetail.Add(APIToCMC_SendSale_PostInfDetail_Data.NewPostInfDetail(clsVariable, monthSymbol, daySymbol, tranCode, glDisplayComment, dtTransactionDetail.Rows(0)("TotalRetailPriceBeforeVAT"), dtTransactionDetail.Rows(0)("ServiceChargeBeforeVAT"), dtTransactionDetail.Rows(0)("TransactionVAT"), dtTransactionDetail.Rows(0)("DiscountPriceBeforeVAT"), 0, "", "", dtShiftMapping.Rows(myShiftIndex)("Service_AccountCode"), dtShiftMapping.Rows(myShiftIndex)("VAT_AccountCode"), "", shiftCode, ""))
                End If
            End If


            ' For each product group with a non-blank Major, its departments are posted first and
            ' subtracted from the group row, then whatever is left is posted at group level with
            ' day symbol "-". A group with retail 1000 and a mapped department of 600 posts 600 at
            ' department level and 400 at group level.
            For i = 0 To dtGLProdGroup.Rows.Count - 1

                If IsDBNull(dtGLProdGroup.Rows(i)("Major")) Then dtGLProdGroup.Rows(i)("Major") = ""
                If IsDBNull(dtGLProdGroup.Rows(i)("MajorName")) Then dtGLProdGroup.Rows(i)("MajorName") = ""

                If Trim(dtGLProdGroup.Rows(i)("Major")) <> "" Then
                    If dtGLProdDept.Rows.Count > 0 Then
                        tempLog = "Get ProductDept For This ProductGroup (Major = " & dtGLProdGroup.Rows(i)("Major") & ")"

                        ' Department rows are matched to the group by Major alone, and the group's
                        ' Major is escaped for the filter string.
                        deptResult = dtGLProdDept.Select("Major = '" & ReplaceSuitableStringForSQL(dtGLProdGroup.Rows(i)("Major")) & "' ")

                        If deptResult.Length > 0 Then

                            For j = 0 To deptResult.Length - 1
                                If IsDBNull(deptResult(j)("Minor")) Then deptResult(j)("Minor") = ""
                                If IsDBNull(deptResult(j)("MinorName")) Then deptResult(j)("MinorName") = ""

                                ' A department is posted only if its Minor is set, its net (retail
                                ' minus discount plus service plus VAT) is not zero, and at least
                                ' one of its four account codes is set. Only posted departments
                                ' are subtracted from the group, so unposted amounts stay in the
                                ' group remainder.
                                If Trim(deptResult(j)("Minor")) <> "" Then
                                    logMessage = "Insert GL Data For ProductDept ( Minor = " & deptResult(j)("Minor") & ") "

                                    totalPriceBeforeVAT = deptResult(j)("TotalRetailPriceBeforeVAT") - deptResult(j)("DiscountPriceBeforeVAT") + _
                                                                    deptResult(j)("ServiceChargeBeforeVAT") + deptResult(j)("TotalVAT")

                                    If totalPriceBeforeVAT <> 0 Then
                                        If IsDBNull(deptResult(j)("TotalPrice_AccountCode")) Then deptResult(j)("TotalPrice_AccountCode") = ""
                                        If IsDBNull(deptResult(j)("DiscountPrice_AccountCode")) Then deptResult(j)("DiscountPrice_AccountCode") = ""
                                        If IsDBNull(deptResult(j)("VAT_AccountCode")) Then deptResult(j)("VAT_AccountCode") = ""
                                        If IsDBNull(deptResult(j)("Service_AccountCode")) Then deptResult(j)("Service_AccountCode") = ""

                                        If Trim(deptResult(j)("TotalPrice_AccountCode")) <> "" Or _
                                            Trim(deptResult(j)("DiscountPrice_AccountCode")) <> "" Or _
                                            Trim(deptResult(j)("VAT_AccountCode")) <> "" Or _
                                            Trim(deptResult(j)("Service_AccountCode")) <> "" Then

                                            monthSymbol = deptResult(j)("Major")
                                            daySymbol = deptResult(j)("Minor")
                                            glDisplayComment = deptResult(j)("MinorName")

                                            If Not clsVariable.isSendSaleDataViaAPI Then
                                                tempLog = "Insert GL Data For ProductDept"

                                                posInfoNo = LinkComancheSQL.CMC_GetMaxRunningNo(clsVariable.POSDBUtil, clsVariable.POSConn_Commanche, "posinfdetail", "rowids", True, True)
                                                LinkComancheSQL.CMC_InsertPOSInfoDetail(clsVariable.POSDBUtil, clsVariable.POSConn_Commanche, folioTranNo, outletCode, dtShiftMapping.Rows(myShiftIndex)("ShiftCode"), dtTransactionDetail.Rows(0)("ReferenceNo"), monthSymbol, daySymbol, tranCode, glDisplayComment, deptResult(j)("TotalRetailPriceBeforeVAT"), deptResult(j)("ServiceChargeBeforeVAT"), deptResult(j)("TotalVAT"), deptResult(j)("DiscountPriceBeforeVAT"), deptResult(j)("TotalPrice_AccountCode"), deptResult(j)("DiscountPrice_AccountCode"), deptResult(j)("Service_AccountCode"), deptResult(j)("VAT_AccountCode"), staffName, mappingShiftTime, tempSaleDate, shiftCode, posInfoNo, "", 0, "")
                                            Else
                                                apiSaleInfoData.postInfdetail.Add(APIToCMC_SendSale_PostInfDetail_Data.NewPostInfDetail(clsVariable, monthSymbol, daySymbol, tranCode, glDisplayComment, deptResult(j)("TotalRetailPriceBeforeVAT"), deptResult(j)("ServiceChargeBeforeVAT"), deptResult(j)("TotalVAT"), deptResult(j)("DiscountPriceBeforeVAT"), 0, deptResult(j)("TotalPrice_AccountCode"), deptResult(j)("DiscountPrice_AccountCode"), deptResult(j)("Service_AccountCode"), deptResult(j)("VAT_AccountCode"), "", shiftCode, ""))
                                            End If

                                            ' These subtractions change dtGLProdGroup in memory
                                            ' only, which is what keeps the group line from
                                            ' posting the department amounts twice.
                                            dtGLProdGroup.Rows(i)("TotalRetailPriceBeforeVAT") -= deptResult(j)("TotalRetailPriceBeforeVAT")
                                            dtGLProdGroup.Rows(i)("DiscountPriceBeforeVAT") -= deptResult(j)("DiscountPriceBeforeVAT")
                                            dtGLProdGroup.Rows(i)("ServiceChargeBeforeVAT") -= deptResult(j)("ServiceChargeBeforeVAT")
                                            dtGLProdGroup.Rows(i)("TotalVAT") -= deptResult(j)("TotalVAT")

                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If


                    ' The group remainder uses the same net test and account-code test as the
                    ' departments, so a group fully covered by its departments posts nothing here.
                    totalPriceBeforeVAT = dtGLProdGroup.Rows(i)("TotalRetailPriceBeforeVAT") - dtGLProdGroup.Rows(i)("DiscountPriceBeforeVAT") + _
                                                                dtGLProdGroup.Rows(i)("ServiceChargeBeforeVAT") + dtGLProdGroup.Rows(i)("TotalVAT")


                    If totalPriceBeforeVAT <> 0 Then
                        logMessage = "Insert GL Data For ProductGroup ( Major = " & dtGLProdGroup.Rows(i)("Major") & ") "

                        If IsDBNull(dtGLProdGroup.Rows(i)("TotalPrice_AccountCode")) Then dtGLProdGroup.Rows(i)("TotalPrice_AccountCode") = ""
                        If IsDBNull(dtGLProdGroup.Rows(i)("DiscountPrice_AccountCode")) Then dtGLProdGroup.Rows(i)("DiscountPrice_AccountCode") = ""
                        If IsDBNull(dtGLProdGroup.Rows(i)("VAT_AccountCode")) Then dtGLProdGroup.Rows(i)("VAT_AccountCode") = ""
                        If IsDBNull(dtGLProdGroup.Rows(i)("Service_AccountCode")) Then dtGLProdGroup.Rows(i)("Service_AccountCode") = ""

                        If Trim(dtGLProdGroup.Rows(i)("TotalPrice_AccountCode")) <> "" Or _
                                                Trim(dtGLProdGroup.Rows(i)("DiscountPrice_AccountCode")) <> "" Or _
                                                Trim(dtGLProdGroup.Rows(i)("VAT_AccountCode")) <> "" Or _
                                                Trim(dtGLProdGroup.Rows(i)("Service_AccountCode")) <> "" Then

                            monthSymbol = dtGLProdGroup.Rows(i)("Major")
                            daySymbol = "-"
                            glDisplayComment = dtGLProdGroup.Rows(i)("MajorName")

                            If Not clsVariable.isSendSaleDataViaAPI Then
                                tempLog = "Insert GL Data For ProductGroup"

                                posInfoNo = LinkComancheSQL.CMC_GetMaxRunningNo(clsVariable.POSDBUtil, clsVariable.POSConn_Commanche, "posinfdetail", "rowids", True, True)
                                LinkComancheSQL.CMC_InsertPOSInfoDetail(clsVariable.POSDBUtil, clsVariable.POSConn_Commanche, folioTranNo, outletCode, dtShiftMapping.Rows(myShiftIndex)("ShiftCode"), dtTransactionDetail.Rows(0)("ReferenceNo"), monthSymbol, daySymbol, tranCode, glDisplayComment, dtGLProdGroup.Rows(i)("TotalRetailPriceBeforeVAT"), dtGLProdGroup.Rows(i)("ServiceChargeBeforeVAT"), dtGLProdGroup.Rows(i)("TotalVAT"), dtGLProdGroup.Rows(i)("DiscountPriceBeforeVAT"), dtGLProdGroup.Rows(i)("TotalPrice_AccountCode"), dtGLProdGroup.Rows(i)("DiscountPrice_AccountCode"), dtGLProdGroup.Rows(i)("Service_AccountCode"), dtGLProdGroup.Rows(i)("VAT_AccountCode"), staffName, mappingShiftTime, tempSaleDate, shiftCode, posInfoNo, "", 0, 0)
                            Else
                                apiSaleInfoData.postInfdetail.Add(APIToCMC_SendSale_PostInfDetail_Data.NewPostInfDetail(clsVariable, monthSymbol, daySymbol, tranCode, glDisplayComment, dtGLProdGroup.Rows(i)("TotalRetailPriceBeforeVAT"), dtGLProdGroup.Rows(i)("ServiceChargeBeforeVAT"), dtGLProdGroup.Rows(i)("TotalVAT"), dtGLProdGroup.Rows(i)("DiscountPriceBeforeVAT"), 0, dtGLProdGroup.Rows(i)("TotalPrice_AccountCode"), dtGLProdGroup.Rows(i)("DiscountPrice_AccountCode"), dtGLProdGroup.Rows(i)("Service_AccountCode"), dtGLProdGroup.Rows(i)("VAT_AccountCode"), "", shiftCode, ""))
                            End If
                        End If
                    End If

                End If

            Next
            '------------------------------------------------------------------------------------------------------------
            'Insert Data To Sales Info For Export Data To AR
            If clsVariable.isExportDataToAR Then
                ' AR rows stored for this transaction are cleared first so a resend replaces them.
                ' This and the AR transfers below happen only when AR export is enabled.
                LinkComancheSQL.DeleteCMCPMSPaymentARAccountInfo(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID)

                tempLog = "Export Data To AR Database"
                arStaffName = ""

                ' arPayTypeIndex runs parallel to the payment rows, so index i addresses both its
                ' AR mapping row and dtPaymentMapping row i.
                For i = 0 To arPayTypeIndex.Length - 1
                    If arPayTypeIndex(i) <> -1 Then
                        If IsDBNull(dtPayTypeMapping.Rows(arPayTypeIndex(i))("AccountNoForAR")) Then dtPayTypeMapping.Rows(arPayTypeIndex(i))("AccountNoForAR") = ""


                        ' The AR document number joins the two transaction keys with "|", in the
                        ' same order as the folio remark.
                        arDocNo = transID & "|" & transComID


                        logMessage = "Insert Data To AR Transfer : AccountNoForAR = " & dtPayTypeMapping.Rows(arPayTypeIndex(i))("AccountNoForAR") & ", folioSeq = " & folioSeq
                        WriteDataToLogFile(logMessage, " ")

                        ' An empty account number skips the AR lookup. A missing account is
                        ' logged, but the transfer is still written with an empty code and
                        ' description.
                        If dtPayTypeMapping.Rows(arPayTypeIndex(i))("AccountNoForAR") = "" Then
                            dtARAccount = New DataTable
                        Else
                            dtARAccount = LinkComancheSQL.CMC_GetARAccount(clsVariable.POSDBUtil, clsVariable.POSConn_AR, dtPayTypeMapping.Rows(arPayTypeIndex(i))("AccountNoForAR"))
                        End If

                        If dtARAccount.Rows.Count = 0 Then
                            logMessage = "Can not find AR AccountNo For AccountCode = " & dtPayTypeMapping.Rows(arPayTypeIndex(i))("AccountNoForAR") & ") "
                            WriteDataToLogFile(logMessage, " ")

                            arAccountCode = ""
                            arAccountDescription = ""
                        Else
                            arAccountCode = dtPayTypeMapping.Rows(arPayTypeIndex(i))("AccountNoForAR")
                            If IsDBNull(dtARAccount.Rows(0)("acct_desc")) Then dtARAccount.Rows(0)("acct_desc") = ""
                            arAccountDescription = dtARAccount.Rows(0)("acct_desc")
                        End If


                        ' For IsChargeToRoom 2 the AR number is the payment's CreditCardNo value;
                        ' otherwise it is the mapping's MST_ARNo when that column exists, else
                        ' empty.
                        If dtPayTypeMapping.Rows(arPayTypeIndex(i))("IsChargeToRoom") = 2 Then
                            arChargeToRoomNo = dtPaymentMapping.Rows(i)("CreditCardNo")
                        Else
                            If dtPayTypeMapping.Columns.Contains("MST_ARNo") Then
                                If IsDBNull(dtPayTypeMapping.Rows(arPayTypeIndex(i))("MST_ARNo")) Then dtPayTypeMapping.Rows(arPayTypeIndex(i))("MST_ARNo") = ""
                                arChargeToRoomNo = dtPayTypeMapping.Rows(arPayTypeIndex(i))("MST_ARNo")
                            Else
                                arChargeToRoomNo = ""
                            End If
                        End If
                        ' The AR amounts come from the same product-group rows the revenue lines
                        ' used, selected by this payment's PayDetailID.
                        selectCondition = "PayDetailID = " & dtPaymentMapping.Rows(i)("PayDetailID")
                        orderResult = dtOrderMajor.Select(selectCondition)

                        ' nonVATAmount is never changed in this loop, so every AR transfer sends 0
                        ' for it.
                        Dim nonVATAmount As Decimal = 0
                        Dim vatAmount As Decimal = 0
                        Dim totalPayment As Decimal = 0

                        ' totalPayment sums PayPrice. vatAmount sums the PayPriceVAT column.
                        For j = 0 To orderResult.Length - 1
                            totalPayment = totalPayment + orderResult(j)("PayPrice")
                            vatAmount = vatAmount + orderResult(j)("PayPriceVAT")
                        Next

                        ' The AR pay type is "CC" for pay type 2, which also sends the masked card
                        ' number, and "CT" for every other type.
                        If dtPaymentMapping.Rows(i)("PayTypeID") = 2 Then
                            If IsDBNull(dtPaymentMapping.Rows(i)("CreditCardNo")) Then dtPaymentMapping.Rows(i)("CreditCardNo") = ""
                            creditCardNo = GetStringForCreditCardNoForSendToComanche(dtPaymentMapping.Rows(i)("CreditCardNo"))
                            arPayType = "CC"
                        Else
                            creditCardNo = ""
                            arPayType = "CT"
                        End If
                        memo = ""

                        ' The transfer goes to the AR database, and a matching record goes to the
                        ' POS database with the same figures. Both use the positive folio
                        ' sequence, so a bill with no reserved sequence sends 0.
                        LinkComancheSQL.CMC_InsertACTransfer(clsVariable.POSDBUtil, clsVariable.POSConn_AR, arDocNo, dtPaymentMapping.Rows(i)("PayDetailID"), tempHotelDate, arAccountCode, arAccountDescription, arStaffName, myReceiptHeader, nonVATAmount, vatAmount, totalPayment, memo, arChargeToRoomNo, arPayType, Math.Abs(folioSeq), creditCardNo)

                        ' The POS record also keeps the raw payment Amount next to the summed
                        ' order totals, and uses PayDetailID in two of its arguments.
                        LinkComancheSQL.InsertCMCPMSPaymentARAccountInfo(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, dtTransactionDetail.Rows(0)("ShopID"), tempSaleDate, dtPaymentMapping.Rows(i)("PayDetailID"), dtPaymentMapping.Rows(i)("Amount"), dtPaymentMapping.Rows(i)("PayTypeID"), arAccountCode, arAccountDescription, arStaffName, myReceiptHeader, nonVATAmount, vatAmount, totalPayment, memo, arChargeToRoomNo, arPayType, Math.Abs(folioSeq), creditCardNo, dtPaymentMapping.Rows(i)("PayDetailID"), arDocNo)
                    End If
                Next
            End If

            ' The API payload is sent only after every line has been collected; a failure returns
            ' before the export log is written.
            If clsVariable.isSendSaleDataViaAPI Then
                If Not CMCAPI_SendSaleTransactionToComanche(clsVariable, transID, transComID, CDate(dtTransactionDetail.Rows(0)("SaleDate")), tempDate, staffName, apiSaleInfoDataList, resultText) Then
                    Return False
                End If
            End If


            tempLog = "Insert ExportTransaction Log Data"
            ' The export log records the send mode (1 for API, 0 for direct) and the server time
            ' read at the start. It is the last step and is reached only when every earlier step
            ' succeeded.
            If clsVariable.isSendSaleDataViaAPI Then
                i = 1
            Else
                i = 0
            End If
            LinkComancheSQL.InsertCMCPMSExportTransactionLog(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, _
                                                               dtTransactionDetail.Rows(0)("ShopID"), tempSaleDate, tempMappingShiftTime, i)

        Catch ex As Exception
            ' Any exception ends the send. resultText names the stage last stored in tempLog and
            ' adds the exception text, and the log entry gets the exception in its second
            ' argument.
            logMessage = "Send Data For TransactionID = " & transID & ", ComputerID = " & transComID & " Failed. : " & tempLog
            WriteDataToLogFile(logMessage, ex.ToString)
            resultText = tempLog & " : " & ex.ToString
            Return False
        End Try

        logMessage = "Finish Send Data For TransactionID = " & transID & ", ComputerID = " & transComID
        WriteDataToLogFile(logMessage, " ")

        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Masks a card number for the PMS. Up to 10 characters pass unchanged; longer numbers keep the
    ''' first 6 and the last 4 characters, with an X for each character between. The 16-digit
    ''' 1234567890123456 becomes 123456XXXXXX3456, and an empty string comes back empty.
    ''' </summary>
    Private Shared Function GetStringForCreditCardNoForSendToComanche(ByVal creditCardNo As String) As String
        Dim stringLen As Integer
        stringLen = Len(creditCardNo)

        If stringLen <= 10 Then
            Return creditCardNo
        End If
        Dim i As Integer
        Dim firstString As String, secondString As String, lastString As String
        firstString = Mid(creditCardNo, 1, 6)
        lastString = Mid(creditCardNo, stringLen - 3)
        ' The middle length is the total minus the 6 kept in front and the 4 at the end, so 16 -
        ' 10 = 6 X characters; an 11-character number gets one X.
        secondString = Mid(creditCardNo, 7, stringLen - 10)

        stringLen = Len(secondString)
        secondString = ""

        For i = 0 To stringLen - 1
            secondString = secondString & "X"
        Next

        GetStringForCreditCardNoForSendToComanche = firstString & secondString & lastString
    End Function

    ' --- Standard CMC (Not Using Api)---
    Private Shared Function GetAndCheckValidateGuestAndTranCodeForSendDataToComanche(ByVal clsVariable As ClassGlobalVariable, _
                                                                                     ByVal allRoomNoList() As String, _
                                                                                     ByVal allTranCodeList() As String, _
                                                                                     ByRef dtTranCode As DataTable, _
                                                                                     ByRef dtGuest As DataTable, _
                                                                                     ByRef resultText As String) As Boolean
        ' Loads the guest rows for every room in one query and the tran-list rows for every code
        ' in another, and returns them through dtGuest and dtTranCode for the send's later
        ' lookups. It fails on the first non-empty room or code without a match. Empty entries
        ' still go into the query lists but are never checked.
        Dim tmpQuery As String = ""
        Dim i As Integer

        ' Each value is quoted and followed by ", ", and Mid then drops the last two characters;
        ' rooms 101 and 102 give '101', '102'.
        For i = 0 To allRoomNoList.Length - 1
            tmpQuery = tmpQuery & "'" & ReplaceSuitableStringForSQL(allRoomNoList(i)) & "', "
        Next
        dtGuest = LinkComancheSQL.CMC_GetGuestDetailByGroupOfRoomNo(clsVariable.POSDBUtil, clsVariable.POSConn_Commanche, Mid(tmpQuery, 1, Len(tmpQuery) - 2))

        ' ------>Check Valid Guest---0
        For i = 0 To allRoomNoList.Length - 1
            ' Empty rooms are allowed, because payments without a room are posted with no guest.
            If allRoomNoList(i) <> "" Then
                Dim tempResult() As DataRow
                tempResult = dtGuest.Select("room = '" & ReplaceSuitableStringForSQL(allRoomNoList(i)) & "'")
                If tempResult.Length = 0 Then
                    resultText = "Can not find Guest/ Room information For RoomNo = " & allRoomNoList(i)
                    WriteDataToLogFile(resultText, " ")
                    Return False
                End If
            End If
        Next
        '-------------------------------------------


        ' ------>Check TranCode Name---20140930-------
        tmpQuery = ""

        ' tmpQuery is rebuilt from scratch for the codes, in the same quoted, comma-separated form
        ' as the rooms.
        For i = 0 To allTranCodeList.Length - 1
            tmpQuery = tmpQuery & "'" & ReplaceSuitableStringForSQL(allTranCodeList(i)) & "', "
        Next
        ' Returned through dtTranCode, this table is the tran list the send worker's revenue and
        ' counter-line lookups search.
        dtTranCode = LinkComancheSQL.CMC_GetGroupOfTranList(clsVariable.POSDBUtil, clsVariable.POSConn_Commanche, Mid(tmpQuery, 1, Len(tmpQuery) - 2))

        For i = 0 To allTranCodeList.Length - 1
            If allTranCodeList(i) <> "" Then
                Dim tempResult() As DataRow
                tempResult = dtTranCode.Select("code = '" & ReplaceSuitableStringForSQL(allTranCodeList(i)) & "'")
                If tempResult.Length = 0 Then
                    resultText = "Can not find TranList For TransCode (TranCode = " & allTranCodeList(i) & ") "
                    WriteDataToLogFile(resultText, " ")
                    Return False
                End If
            End If
        Next
        '------------------------------------------------
        resultText = ""
        Return True
    End Function

    ' --- Api For CMC (Using Api)---
    Private Shared Function GetAndCheckValidateGuestDetailForSendDataToComancheForUsingAPI(ByVal clsVariable As ClassGlobalVariable, _
                                                                                     ByVal allRoomNoList() As String, _
                                                                                     ByRef apiGuestRoomResultList() As List(Of APIToCMC_Guest_RoomResult_Data), _
                                                                                     ByRef resultText As String) As Boolean
        ' Searches the API once per room entry, empty ones included, and appends each result list,
        ' so apiGuestRoomResultList(i) belongs to allRoomNoList(i). The first failed search aborts
        ' with the room number and the API's message in resultText.
        Dim i As Integer
        ReDim apiGuestRoomResultList(-1)


        Dim apiGuestRoomResultListTemp As List(Of APIToCMC_Guest_RoomResult_Data)
        Dim tmpQuery As String = ""
        ' ------>Check Valid Guest---0
        For i = 0 To allRoomNoList.Length - 1
            apiGuestRoomResultListTemp = New List(Of APIToCMC_Guest_RoomResult_Data)()

            If Not CMCAPI_SearchGeust(clsVariable, allRoomNoList(i), GlobalVariable.searchGuestType.RoomNumber, apiGuestRoomResultListTemp, resultText) Then
                resultText = "Can not find Guest/ Room information For RoomNo = " & allRoomNoList(i) & " : " & resultText
                WriteDataToLogFile(resultText, " ")
                Return False
            End If

            ' The array grows by one per room, and ReDim Preserve keeps the results already
            ' stored.
            ReDim Preserve apiGuestRoomResultList(apiGuestRoomResultList.Count)
            apiGuestRoomResultList(apiGuestRoomResultList.Count - 1) = apiGuestRoomResultListTemp
        Next
        '-------------------------------------------
        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Posts one transaction directly to the PMS database, querying guests and tran lists per
    ''' payment. Compared with PMSComanche_SendTransactionToComancheDBProcess, it has no open-order
    ''' screen, hotel-date check, API path or AR transfer, and it always reserves a folio sequence.
    ''' It posts each payment as one revenue line on the shift TranCode instead of per product
    ''' group. Connections stay open for the caller.
    ''' </summary>
    Private Shared Function PMSComanche_SendTransactionToComancheDBProcess_Old(ByVal clsVariable As ClassGlobalVariable, _
                                           ByVal transID As Integer, _
                                           ByVal transComID As Integer, _
                                           ByVal isFrontTable As Boolean, _
                                           ByVal receiptNo As String, _
                                           ByVal isForVoidOnly As Boolean, _
                                           ByRef resultText As String) As Boolean


        Dim dtTranList As DataTable, dtActiveGuest As DataTable
        Dim totalPriceBeforeVAT As Decimal
        Dim vatBeforePay As Decimal, serviceChargeBeforePay As Decimal
        Dim dtTransactionDetail As DataTable, dtShiftMapping As DataTable, dtPaymentMapping As DataTable, dtPayTypeMapping As DataTable
        Dim dtGLProdGroup As DataTable, dtGLProdDept As DataTable, dtTemp As DataTable, dtPaidStaff As DataTable
        Dim currentVATRecord As Integer, j As Integer
        Dim folioSeq As Integer, posShiftID As Integer, productLevelID As Integer
        Dim folioTranNo As Integer, paymentFolioTranNo As Integer, posInfoNo As Integer, staffName As String
        Dim currentService As Decimal, currentVATPrice As Decimal, currentTotalPrice As Decimal
        Dim tempDate As Date, hotelDate As Date, shiftStartTime As Date, shiftEndTime As Date
        Dim tempSaleDate As String, tempHotelDate As String, tempMappingShiftTime As String, mappingShiftTime As String
        Dim guestPayType As Boolean
        Dim daySymbol As String, monthSymbol As String, creditCardNo As String, shiftCode As String, outletCode As String
        Dim displayComment As String, glDisplayComment As String, tranCode As String
        Dim logMessage As String, selectCondition As String
        Dim guestRowID As Integer, reservNo As Integer, rsvnNo As Integer, roomNo As String, guestNo As Integer, defFolio As Integer
        Dim orderResult() As DataRow, deptResult() As DataRow
        Dim tempLog As String = ""

        '-----------------------------------------------------------------------------------------------------------

        logMessage = "Start Send Data For TransactionID = " & transID & ", ComputerID = " & transComID
        WriteDataToLogFile(logMessage, "")


        '----------------------------Declare Value----------------------------------------------------------------------------
        tempMappingShiftTime = FormatDateTimeForMySQL(POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))


        Try

            '------------------------------------------------------------------------Check And Prepare Data Before Insert-----------------------------------------------------------

            tempLog = "Prepare Information Before Insert Data : Calculate Data For Export"
            If Not CalculateDataForExportForOneTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, isFrontTable, resultText) Then
                logMessage = tempLog & " : " & resultText
                WriteDataToLogFile(logMessage, " ")
                Return False
            End If

            tempLog = "Prepare Information Before Insert Data : Retrieve Transaction For Send Data"
            dtTransactionDetail = LinkComancheSQL.GetTransactionDetailForSendData(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID)
            dtTemp = LinkComancheSQL.GetOtherIncomeTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID)

            If dtTransactionDetail.Rows.Count = 0 Then
                logMessage = "Transaction Not Found!!"
                WriteDataToLogFile(logMessage, " ")
                resultText = ""
                Return True
            End If

            If clsVariable.useTimeForMappingShiftType = GlobalVariable.USETIMEMAPPINGSHIFT_OPENTIME Then
                tempDate = CDate(dtTransactionDetail.Rows(0)("OpenTime"))
            Else
                tempDate = CDate(dtTransactionDetail.Rows(0)("PaidTime"))
            End If

            mappingShiftTime = GetStringTimeFormatForSendToComanche(tempDate)
            tempSaleDate = FormatDateForMySQL(dtTransactionDetail.Rows(0)("SaleDate"))

            hotelDate = LinkComancheSQL.CMC_GetHotelDate(clsVariable.POSDBUtil, clsVariable.POSConn_Commanche)
            If hotelDate = Nothing Then
                tempHotelDate = tempSaleDate
            Else
                tempHotelDate = FormatDateForMySQL(hotelDate)
            End If

            dtPaymentMapping = LinkComancheSQL.GetTransactionPaymentDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, isFrontTable)

            tempLog = "Get Mapping Information"
            dtShiftMapping = LinkComancheSQL.ListAllCMCPMSShiftMapping(clsVariable.POSDBUtil, clsVariable.POSConn, dtTransactionDetail.Rows(0)("ShopID"))
            dtPayTypeMapping = LinkComancheSQL.ListAllCMCPMSPaymentMapping(clsVariable.POSDBUtil, clsVariable.POSConn, dtTransactionDetail.Rows(0)("ShopID"))

            tempLog = "Check Shift Mapping"
            Dim myShiftIndex As Integer = -1
            ' Codes as in the main worker: -99 unmapped, -1 room charge, else a mapping row index.
            ' Here IsChargeToRoom 1 is the only charge case, pay type 2 is not matched by card
            ' type, and there is no AR index.
            Dim dummyPayTypeRoom(dtPaymentMapping.Rows.Count - 1) As Integer

            Dim i As Integer
            For i = 0 To dtShiftMapping.Rows.Count - 1
                shiftStartTime = dtShiftMapping.Rows(i)("StartTime")
                shiftEndTime = dtShiftMapping.Rows(i)("EndTime")

                If IsTimeBetween(tempDate, shiftStartTime, shiftEndTime) Then
                    myShiftIndex = i
                    Exit For
                End If
            Next

            tempLog = "Check Payment Mapping and Prepare Data To Calculate"
            Dim currentTotalAmount As Decimal = 0
            Dim currentAmount As Decimal = 0
            Dim totalCalculateVATRecord As Integer = 0

            currentVATRecord = 0
            guestPayType = True

            For i = 0 To dtPaymentMapping.Rows.Count - 1
                dummyPayTypeRoom(i) = -99

                Select Case dtPaymentMapping.Rows(i)("PayTypeID")
                    Case GlobalVariable.paymentType.NonCashLimitAccount
                        dummyPayTypeRoom(i) = -1
                    Case Else
                        For j = 0 To dtPayTypeMapping.Rows.Count - 1
                            If dtPayTypeMapping.Rows(j)("PayTypeID") = dtPaymentMapping.Rows(i)("PayTypeID") Then
                                If dtPayTypeMapping.Rows(j)("IsChargeToRoom") = 1 Then
                                    dummyPayTypeRoom(i) = -1
                                Else
                                    dummyPayTypeRoom(i) = j
                                End If
                                Exit For
                            End If
                        Next
                End Select

                If dummyPayTypeRoom(i) = -99 Then
                    ' --> ไม่มีการตั้งค่า mapping ให้ send payment นี้
                    guestPayType = False
                    Exit For
                Else
                    ' --> คำนวณภาษีและบริการ
                    currentTotalAmount = currentTotalAmount + dtPaymentMapping.Rows(i)("Amount")
                    If dtPaymentMapping.Rows(i)("IsCalculateVAT") = 1 Then
                        currentAmount = currentAmount + dtPaymentMapping.Rows(i)("Amount")
                        totalCalculateVATRecord = totalCalculateVATRecord + 1
                    End If
                End If
            Next


            ' As in the main worker, the shift failure is reported ahead of the payment failure.
            If myShiftIndex = -1 Then
                logMessage = "Can not find Shift Mapping for this transaction. (" & Format(tempDate, "HH:mm") & ")"
                WriteDataToLogFile(logMessage, " ")
                resultText = logMessage
                Return False
            End If

            If Not guestPayType Then
                logMessage = "Can not find Payment Mapping for this transaction"
                WriteDataToLogFile(logMessage, "")
                resultText = logMessage
                Return False
            End If


            posShiftID = dtShiftMapping.Rows(myShiftIndex)("ShiftID")
            productLevelID = dtShiftMapping.Rows(myShiftIndex)("ProductLevelID")

            tempLog = "Get GL Data From ProductGroup/ Dept"
            dtGLProdGroup = LinkComancheSQL.GetGLDataFromProductGroup(clsVariable.POSDBUtil, clsVariable.POSConn, productLevelID, posShiftID, transID, transComID, isFrontTable)
            dtGLProdDept = LinkComancheSQL.GetGLDataFromProductDept(clsVariable.POSDBUtil, clsVariable.POSConn, productLevelID, posShiftID, transID, transComID)
            Dim dtOrderMajor As DataTable = LinkComancheSQL.GetPaymentByOrderDetailMappingProductGroup(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, posShiftID, productLevelID, isFrontTable)

            ' Earlier room info for this transaction is removed so the rows written below replace
            ' it.
            LinkComancheSQL.DeleteCMCPMSPaymentRoomInfo(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID)

            '------------------------------------------------------------------------------------------------------------
            '-----------------------------------------Get FolioSeq And Prepare Data----------------------------------
            tempLog = "Get FolioSeq"
            ' Same sequence rule as the main worker, except the PMS is always queried when the
            ' shop store holds 0, and the value is negated without the limit-account exception.
            folioSeq = LinkComancheSQL.GetNewFolioSeq(clsVariable.POSDBUtil, clsVariable.POSConn, dtTransactionDetail.Rows(0)("ShopID"))
            If folioSeq = 0 Then
                folioSeq = LinkComancheSQL.CMC_GetNewFolioSeqFromFolioTran(clsVariable.POSDBUtil, clsVariable.POSConn_Commanche, dtTransactionDetail.Rows(0)("ProductLevelCode"), clsUtilData.POSDBName)
                If folioSeq = 0 Then
                    folioSeq = 0
                Else
                    If folioSeq < 0 Then
                        folioSeq = folioSeq * -1
                    End If
                End If
                folioSeq = folioSeq + 1
            Else
                folioSeq = folioSeq + 1
            End If
            LinkComancheSQL.UpdateMaxFolioSeq(clsVariable.POSDBUtil, clsVariable.POSConn, dtTransactionDetail.Rows(0)("ShopID"), folioSeq)

            ' --> มันมี bug อะไรสักอย่าง ที่ต้องส่ง Folio DBF เป็น - ไม่งั้น Comanche รับไม่ได้
            folioSeq = folioSeq * -1


            dtPaidStaff = LinkComancheSQL.GetPaidStaffData(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, isFrontTable)

            If IsDBNull(dtPaidStaff.Rows(0)("StaffCode")) Then
                staffName = "*" & dtPaidStaff.Rows(0)("PaidStaffID")
            Else
                staffName = "*" & dtPaidStaff.Rows(0)("StaffCode")
            End If

            If IsDBNull(dtTransactionDetail.Rows(0)("ReferenceNo")) Then dtTransactionDetail.Rows(0)("ReferenceNo") = ""
            If IsDBNull(dtTransactionDetail.Rows(0)("OutletCode")) Then dtTransactionDetail.Rows(0)("OutletCode") = ""
            outletCode = dtTransactionDetail.Rows(0)("OutletCode")

            ' This worker's remark puts the keys in parentheses separated by " : ".
            displayComment = "From pRoMiSe System : (" & transID & " : " & transComID & ") "

            vatBeforePay = dtTransactionDetail.Rows(0)("TransactionVAT")
            serviceChargeBeforePay = dtTransactionDetail.Rows(0)("ServiceChargeBeforeVAT")

            For i = 0 To dtPaymentMapping.Rows.Count - 1

                logMessage = "Get Guest/ Room Detail "
                ' Guests are queried per payment: room charges by card holder name when it is
                ' present, mapped payments by their DummyRoom. No match is logged and posted with
                ' guest fields 0, an empty room and folio 1.
                If dummyPayTypeRoom(i) = -1 Then

                    If IsDBNull(dtPaymentMapping.Rows(i)("CreditCardNo")) Then dtPaymentMapping.Rows(i)("CreditCardNo") = ""
                    roomNo = dtPaymentMapping.Rows(i)("CreditCardNo")

                    If IsDBNull(dtPaymentMapping.Rows(i)("CardHolderName")) Then dtPaymentMapping.Rows(i)("CardHolderName") = ""

                    If dtPaymentMapping.Rows(i)("CardHolderName") <> "" Then
                        dtActiveGuest = LinkComancheSQL.CMC_GetGuestDetail(clsVariable.POSDBUtil, clsVariable.POSConn_Commanche, dtPaymentMapping.Rows(i)("CardHolderName"))
                    Else
                        dtActiveGuest = New DataTable
                    End If
                Else
                    If IsDBNull(dtPayTypeMapping.Rows(dummyPayTypeRoom(i))("DummyRoom")) Then dtPayTypeMapping.Rows(dummyPayTypeRoom(i))("DummyRoom") = ""
                    roomNo = dtPayTypeMapping.Rows(dummyPayTypeRoom(i))("DummyRoom")

                    If roomNo <> "" Then
                        dtActiveGuest = LinkComancheSQL.CMC_GetGuestDetailByRoomNo(clsVariable.POSDBUtil, clsVariable.POSConn_Commanche, roomNo)
                    Else
                        dtActiveGuest = New DataTable
                    End If
                End If

                If dtActiveGuest.Rows.Count = 0 Then
                    logMessage = "Can not find Guest/ Room information For PayTypeID = " & dtPaymentMapping.Rows(i)("PayDetailID") & " : RoomNo = " & roomNo
                    WriteDataToLogFile(logMessage, " ")
                    guestRowID = 0
                    reservNo = 0
                    rsvnNo = 0
                    roomNo = ""
                    guestNo = 0
                    defFolio = 1
                Else
                    guestRowID = dtActiveGuest.Rows(0)("rowids")
                    reservNo = dtActiveGuest.Rows(0)("reservno")
                    rsvnNo = dtActiveGuest.Rows(0)("rsvnno")
                    roomNo = dtActiveGuest.Rows(0)("room")
                    guestNo = dtActiveGuest.Rows(0)("guestno")
                    defFolio = dtActiveGuest.Rows(0)("deffolio")
                End If

                If dtPaymentMapping.Rows(i)("PayTypeID") = 2 Then
                    If IsDBNull(dtPaymentMapping.Rows(i)("CreditCardNo")) Then dtPaymentMapping.Rows(i)("CreditCardNo") = ""
                    creditCardNo = GetStringForCreditCardNoForSendToComanche(dtPaymentMapping.Rows(i)("CreditCardNo"))
                Else
                    creditCardNo = ""
                End If

                selectCondition = "TransactionID = " & dtPaymentMapping.Rows(i)("TransactionID") & " AND ComputerID = " & dtPaymentMapping.Rows(i)("ComputerID") & " AND " & "PayDetailID = " & dtPaymentMapping.Rows(i)("PayDetailID")
                orderResult = dtOrderMajor.Select(selectCondition)


                ' The whole payment amount is the revenue figure. VAT and service shares follow
                ' the main worker's rule: the last VAT-flagged payment and the last payment take
                ' the remainders.
                currentTotalPrice = dtPaymentMapping.Rows(i)("Amount")

                If dtPaymentMapping.Rows(i)("IsCalculateVAT") = 1 Then
                    currentVATRecord = currentVATRecord + 1

                    If currentVATRecord = totalCalculateVATRecord Then
                        currentVATPrice = Format(vatBeforePay, clsVariable.stringFormat_PMS_Price)
                        vatBeforePay = 0
                    Else
                        ' --> Calculate All Payment For This Amount To CMC.
                        currentVATPrice = Format((dtTransactionDetail.Rows(0)("TransactionVAT") * currentTotalPrice / currentAmount), clsVariable.stringFormat_PMS_Price)
                        vatBeforePay = vatBeforePay - currentVATPrice
                    End If
                Else
                    currentVATPrice = 0
                End If


                If i = dtPaymentMapping.Rows.Count - 1 Then
                    currentService = Format(serviceChargeBeforePay, clsVariable.stringFormat_PMS_Price)
                    serviceChargeBeforePay = 0
                Else
                    currentService = Format((dtTransactionDetail.Rows(0)("ServiceChargeBeforeVAT") * currentTotalPrice / currentTotalAmount), clsVariable.stringFormat_PMS_Price)
                    serviceChargeBeforePay = serviceChargeBeforePay - currentService
                End If

                If IsDBNull(dtShiftMapping.Rows(myShiftIndex)("TranCode")) Then dtShiftMapping.Rows(myShiftIndex)("TranCode") = ""
                tranCode = dtShiftMapping.Rows(myShiftIndex)("TranCode")

                ' The tran list is queried per payment for the shift TranCode. Without it, neither
                ' the revenue nor the counter-line is posted for this payment, but room info is
                ' still written.
                dtTranList = LinkComancheSQL.CMC_GetTranList(clsVariable.POSDBUtil, clsVariable.POSConn_Commanche, tranCode)
                If dtTranList.Rows.Count = 0 Then
                    logMessage = "Can not find TranList For TransCode (TranCode = " & tranCode & ") "
                    WriteDataToLogFile(logMessage, " ")
                End If

                ' Here only room charges get an empty code; every mapped payment is "I".
                If dummyPayTypeRoom(i) = -1 Then
                    shiftCode = ""
                Else
                    shiftCode = "I"
                End If

                If dtTranList.Rows.Count > 0 Then
                    tempLog = "Insert Data To FolioTran (For Revenue)"

                    folioTranNo = LinkComancheSQL.CMC_GetMaxRunningNo(clsVariable.POSDBUtil, clsVariable.POSConn_Commanche, "foliotran", "tranno", True, True)

                    logMessage = "Insert Data To FolioTran For Revenue : folioTranNo = " & folioTranNo & ", folioSeq = " & folioSeq
                    WriteDataToLogFile(logMessage, " ")

                    If IsDBNull(dtTranList.Rows(0)("vat_per")) Then dtTranList.Rows(0)("vat_per") = 0
                    If IsDBNull(dtTranList.Rows(0)("serv_per")) Then dtTranList.Rows(0)("serv_per") = 0
                    If IsDBNull(dtTranList.Rows(0)("additiontaxper")) Then dtTranList.Rows(0)("additiontaxper") = 0
                    LinkComancheSQL.CMC_InsertFolioTran(clsVariable.POSDBUtil, clsVariable.POSConn_Commanche, defFolio, guestRowID, reservNo, tempHotelDate, rsvnNo, roomNo, guestNo, tranCode, receiptNo, shiftCode, currentTotalPrice, folioSeq, currentTotalPrice, staffName, folioTranNo, displayComment, mappingShiftTime, currentVATPrice, currentService, "", dtTranList.Rows(0)("description"), dtTranList.Rows(0)("vat_per"), dtTranList.Rows(0)("serv_per"), dtTranList.Rows(0)("caltaxfrom"), dtTransactionDetail.Rows(0)("ReferenceNo"), dtPaymentMapping.Rows(i)("PayTypeCode"), 0, dtTranList.Rows(0)("taxcalctype"), 0, dtTranList.Rows(0)("additiontaxper"), tempHotelDate, creditCardNo, outletCode, clsUtilData.POSDBName, dtPaymentMapping.Rows(i)("PaidByName"))

                    ' --------------------------------------------------Insert Payment-------------------------------------------------------------------------------------
                    If dummyPayTypeRoom(i) <> -1 Then
                        ' Mapped payments get a negated counter-line on the pay type's TranCode,
                        ' marked "P" whatever isForVoidOnly is; tranCode keeps this value for the
                        ' room-info row.
                        If IsDBNull(dtPayTypeMapping.Rows(dummyPayTypeRoom(i))("TranCode")) Then dtPayTypeMapping.Rows(dummyPayTypeRoom(i))("TranCode") = ""
                        tranCode = dtPayTypeMapping.Rows(dummyPayTypeRoom(i))("TranCode")

                        tempLog = "Insert Data To FolioTran (For Payment)"

                        shiftCode = "P"

                        dtTranList = LinkComancheSQL.CMC_GetTranList(clsVariable.POSDBUtil, clsVariable.POSConn_Commanche, tranCode)
                        If dtTranList.Rows.Count = 0 Then
                            logMessage = "Can not find TranList For TransCode For Other Payment TypeID : " & dtPaymentMapping.Rows(i)("PayTypeID") & "  (TranCode = " & tranCode & ") "
                            WriteDataToLogFile(logMessage, " ")
                        End If

                        If dtTranList.Rows.Count > 0 Then
                            currentTotalPrice = currentTotalPrice * -1
                            currentVATPrice = currentVATPrice * -1
                            currentService = currentService * -1

                            paymentFolioTranNo = LinkComancheSQL.CMC_GetMaxRunningNo(clsVariable.POSDBUtil, clsVariable.POSConn_Commanche, "foliotran", "tranno", True, True)

                            logMessage = "Insert Data To FolioTran For Payment : folioTranNo = " & paymentFolioTranNo & ", folioSeq = " & folioSeq
                            WriteDataToLogFile(logMessage, " ")

                            If IsDBNull(dtTranList.Rows(0)("vat_per")) Then dtTranList.Rows(0)("vat_per") = 0
                            If IsDBNull(dtTranList.Rows(0)("serv_per")) Then dtTranList.Rows(0)("serv_per") = 0
                            If IsDBNull(dtTranList.Rows(0)("additiontaxper")) Then dtTranList.Rows(0)("additiontaxper") = 0
                            LinkComancheSQL.CMC_InsertFolioTran(clsVariable.POSDBUtil, clsVariable.POSConn_Commanche, defFolio, guestRowID, reservNo, tempHotelDate, rsvnNo, roomNo, guestNo, tranCode, receiptNo, shiftCode, currentTotalPrice, folioSeq, currentTotalPrice, staffName, paymentFolioTranNo, displayComment, mappingShiftTime, currentVATPrice, currentService, "", dtTranList.Rows(0)("description"), dtTranList.Rows(0)("vat_per"), dtTranList.Rows(0)("serv_per"), dtTranList.Rows(0)("caltaxfrom"), dtTransactionDetail.Rows(0)("ReferenceNo"), dtPaymentMapping.Rows(i)("PayTypeCode"), 0, dtTranList.Rows(0)("taxcalctype"), 0, dtTranList.Rows(0)("additiontaxper"), tempHotelDate, creditCardNo, outletCode, clsUtilData.POSDBName, dtPaymentMapping.Rows(i)("PaidByName"))
                        End If
                    Else
                        paymentFolioTranNo = 0
                    End If
                End If

                ' -------------------------------------------Insert Room Info--------------------------------------------------------------------------
                tempLog = "Insert CMC PMS Payment Room Info"
                If dummyPayTypeRoom(i) = -1 Then
                    j = 1
                Else
                    j = 0
                End If

                ' Room info stores unsigned values, whether or not the counter-line negated them.
                currentTotalPrice = Math.Abs(currentTotalPrice)
                currentVATPrice = Math.Abs(currentVATPrice)
                currentService = Math.Abs(currentService)

                LinkComancheSQL.InsertCMCPMSPaymentRoomInfo(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, dtTransactionDetail.Rows(0)("ShopID"), tempSaleDate, dtPaymentMapping.Rows(i)("PayDetailID"), currentTotalPrice, dtPaymentMapping.Rows(i)("PayTypeID"), j, tranCode, currentVATPrice, currentService, folioSeq, folioTranNo, paymentFolioTranNo, guestRowID, roomNo)
            Next


            ' GL posting follows the same shift, department and group rules as the main worker and
            ' always uses direct inserts linked to the last revenue folioTranNo.
            shiftCode = "P"
            tranCode = dtShiftMapping.Rows(myShiftIndex)("TranCode")
            If IsDBNull(dtShiftMapping.Rows(myShiftIndex)("VAT_AccountCode")) Then dtShiftMapping.Rows(myShiftIndex)("VAT_AccountCode") = ""
            If IsDBNull(dtShiftMapping.Rows(myShiftIndex)("Service_AccountCode")) Then dtShiftMapping.Rows(myShiftIndex)("Service_AccountCode") = ""
            If IsDBNull(dtShiftMapping.Rows(myShiftIndex)("ShiftCode")) Then dtShiftMapping.Rows(myShiftIndex)("ShiftCode") = ""

            If dtShiftMapping.Rows(myShiftIndex)("VAT_AccountCode") <> "" Or dtShiftMapping.Rows(myShiftIndex)("Service_AccountCode") <> "" Then

                monthSymbol = "@DSV"
                daySymbol = "@DSV"
                glDisplayComment = "VAT/ Tax and Service"

                tempLog = "Insert GL Data For Shift"

                posInfoNo = LinkComancheSQL.CMC_GetMaxRunningNo(clsVariable.POSDBUtil, clsVariable.POSConn_Commanche, "posinfdetail", "rowids", True, True)
                LinkComancheSQL.CMC_InsertPOSInfoDetail(clsVariable.POSDBUtil, clsVariable.POSConn_Commanche, folioTranNo, outletCode, dtShiftMapping.Rows(myShiftIndex)("ShiftCode"), dtTransactionDetail.Rows(0)("ReferenceNo"), monthSymbol, daySymbol, tranCode, glDisplayComment, dtTransactionDetail.Rows(0)("TotalRetailPriceBeforeVAT"), dtTransactionDetail.Rows(0)("ServiceChargeBeforeVAT"), dtTransactionDetail.Rows(0)("TransactionVAT"), dtTransactionDetail.Rows(0)("DiscountPriceBeforeVAT"), "", "", dtShiftMapping.Rows(myShiftIndex)("Service_AccountCode"), dtShiftMapping.Rows(myShiftIndex)("VAT_AccountCode"), staffName, mappingShiftTime, tempSaleDate, shiftCode, posInfoNo, "", 0, 0)
            End If

            For i = 0 To dtGLProdGroup.Rows.Count - 1

                If IsDBNull(dtGLProdGroup.Rows(i)("Major")) Then dtGLProdGroup.Rows(i)("Major") = ""
                If IsDBNull(dtGLProdGroup.Rows(i)("MajorName")) Then dtGLProdGroup.Rows(i)("MajorName") = ""

                If Trim(dtGLProdGroup.Rows(i)("Major")) <> "" Then
                    If dtGLProdDept.Rows.Count > 0 Then

                        tempLog = "Get ProductDept For This ProductGroup (Major = " & dtGLProdGroup.Rows(i)("Major") & ")"

                        deptResult = dtGLProdDept.Select("Major = '" & ReplaceSuitableStringForSQL(dtGLProdGroup.Rows(i)("Major")) & "' ")

                        If deptResult.Length > 0 Then

                            For j = 0 To deptResult.Length - 1
                                If IsDBNull(deptResult(j)("Minor")) Then deptResult(j)("Minor") = ""
                                If IsDBNull(deptResult(j)("MinorName")) Then deptResult(j)("MinorName") = ""

                                If Trim(deptResult(j)("Minor")) <> "" Then
                                    logMessage = "Insert GL Data For ProductDept ( Minor = " & deptResult(j)("Minor") & ") "

                                    totalPriceBeforeVAT = deptResult(j)("TotalRetailPriceBeforeVAT") - deptResult(j)("DiscountPriceBeforeVAT") + _
                                                                    deptResult(j)("ServiceChargeBeforeVAT") + deptResult(j)("TotalVAT")


                                    If totalPriceBeforeVAT <> 0 Then
                                        If IsDBNull(deptResult(j)("TotalPrice_AccountCode")) Then deptResult(j)("TotalPrice_AccountCode") = ""
                                        If IsDBNull(deptResult(j)("DiscountPrice_AccountCode")) Then deptResult(j)("DiscountPrice_AccountCode") = ""
                                        If IsDBNull(deptResult(j)("VAT_AccountCode")) Then deptResult(j)("VAT_AccountCode") = ""
                                        If IsDBNull(deptResult(j)("Service_AccountCode")) Then deptResult(j)("Service_AccountCode") = ""

                                        If Trim(deptResult(j)("TotalPrice_AccountCode")) <> "" Or _
                                            Trim(deptResult(j)("DiscountPrice_AccountCode")) <> "" Or _
                                            Trim(deptResult(j)("VAT_AccountCode")) <> "" Or _
                                            Trim(deptResult(j)("Service_AccountCode")) <> "" Then

                                            monthSymbol = deptResult(j)("Major")
                                            daySymbol = deptResult(j)("Minor")
                                            glDisplayComment = deptResult(j)("MinorName")

                                            tempLog = "Insert GL Data For ProductDept"

                                            posInfoNo = LinkComancheSQL.CMC_GetMaxRunningNo(clsVariable.POSDBUtil, clsVariable.POSConn_Commanche, "posinfdetail", "rowids", True, True)
                                            LinkComancheSQL.CMC_InsertPOSInfoDetail(clsVariable.POSDBUtil, clsVariable.POSConn_Commanche, folioTranNo, outletCode, dtShiftMapping.Rows(myShiftIndex)("ShiftCode"), dtTransactionDetail.Rows(0)("ReferenceNo"), monthSymbol, daySymbol, tranCode, glDisplayComment, deptResult(j)("TotalRetailPriceBeforeVAT"), deptResult(j)("ServiceChargeBeforeVAT"), deptResult(j)("TotalVAT"), deptResult(j)("DiscountPriceBeforeVAT"), deptResult(j)("TotalPrice_AccountCode"), deptResult(j)("DiscountPrice_AccountCode"), deptResult(j)("VAT_AccountCode"), deptResult(j)("Service_AccountCode"), staffName, mappingShiftTime, tempSaleDate, shiftCode, posInfoNo, "", 0, 0)

                                            dtGLProdGroup.Rows(i)("TotalRetailPriceBeforeVAT") -= deptResult(j)("TotalRetailPriceBeforeVAT")
                                            dtGLProdGroup.Rows(i)("DiscountPriceBeforeVAT") -= deptResult(j)("DiscountPriceBeforeVAT")
                                            dtGLProdGroup.Rows(i)("ServiceChargeBeforeVAT") -= deptResult(j)("ServiceChargeBeforeVAT")
                                            dtGLProdGroup.Rows(i)("TotalVAT") -= deptResult(j)("TotalVAT")

                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If


                    totalPriceBeforeVAT = dtGLProdGroup.Rows(i)("TotalRetailPriceBeforeVAT") - dtGLProdGroup.Rows(i)("DiscountPriceBeforeVAT") + _
                                                                dtGLProdGroup.Rows(i)("ServiceChargeBeforeVAT") + dtGLProdGroup.Rows(i)("TotalVAT")


                    If totalPriceBeforeVAT <> 0 Then
                        logMessage = "Insert GL Data For ProductGroup ( Major = " & dtGLProdGroup.Rows(i)("Major") & ") "

                        If IsDBNull(dtGLProdGroup.Rows(i)("TotalPrice_AccountCode")) Then dtGLProdGroup.Rows(i)("TotalPrice_AccountCode") = ""
                        If IsDBNull(dtGLProdGroup.Rows(i)("DiscountPrice_AccountCode")) Then dtGLProdGroup.Rows(i)("DiscountPrice_AccountCode") = ""
                        If IsDBNull(dtGLProdGroup.Rows(i)("VAT_AccountCode")) Then dtGLProdGroup.Rows(i)("VAT_AccountCode") = ""
                        If IsDBNull(dtGLProdGroup.Rows(i)("Service_AccountCode")) Then dtGLProdGroup.Rows(i)("Service_AccountCode") = ""

                        If Trim(dtGLProdGroup.Rows(i)("TotalPrice_AccountCode")) <> "" Or _
                                                Trim(dtGLProdGroup.Rows(i)("DiscountPrice_AccountCode")) <> "" Or _
                                                Trim(dtGLProdGroup.Rows(i)("VAT_AccountCode")) <> "" Or _
                                                Trim(dtGLProdGroup.Rows(i)("Service_AccountCode")) <> "" Then

                            monthSymbol = dtGLProdGroup.Rows(i)("Major")
                            daySymbol = "-"
                            glDisplayComment = dtGLProdGroup.Rows(i)("MajorName")

                            tempLog = "Insert GL Data For ProductGroup"

                            posInfoNo = LinkComancheSQL.CMC_GetMaxRunningNo(clsVariable.POSDBUtil, clsVariable.POSConn_Commanche, "posinfdetail", "rowids", True, True)
                            LinkComancheSQL.CMC_InsertPOSInfoDetail(clsVariable.POSDBUtil, clsVariable.POSConn_Commanche, folioTranNo, outletCode, dtShiftMapping.Rows(myShiftIndex)("ShiftCode"), dtTransactionDetail.Rows(0)("ReferenceNo"), monthSymbol, daySymbol, tranCode, glDisplayComment, dtGLProdGroup.Rows(i)("TotalRetailPriceBeforeVAT"), dtGLProdGroup.Rows(i)("ServiceChargeBeforeVAT"), dtGLProdGroup.Rows(i)("TotalVAT"), dtGLProdGroup.Rows(i)("DiscountPriceBeforeVAT"), dtGLProdGroup.Rows(i)("TotalPrice_AccountCode"), dtGLProdGroup.Rows(i)("DiscountPrice_AccountCode"), dtGLProdGroup.Rows(i)("VAT_AccountCode"), dtGLProdGroup.Rows(i)("Service_AccountCode"), staffName, mappingShiftTime, tempSaleDate, shiftCode, posInfoNo, "", 0, 0)
                        End If
                    End If

                End If

            Next

            tempLog = "Insert ExportTransaction Log Data"
            ' The export log takes the mode flag from clsVariable as in the main worker, even
            ' though this worker posts only through the database connection.
            If clsVariable.isSendSaleDataViaAPI Then
                i = 1
            Else
                i = 0
            End If
            LinkComancheSQL.InsertCMCPMSExportTransactionLog(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, _
                                                               dtTransactionDetail.Rows(0)("ShopID"), tempSaleDate, tempMappingShiftTime, i)


        Catch ex As Exception
            logMessage = "Send Data For TransactionID = " & transID & ", ComputerID = " & transComID & " Failed. : " & tempLog
            WriteDataToLogFile(logMessage, ex.ToString)
            resultText = tempLog & " : " & ex.ToString
            Return False
        End Try

        logMessage = "Finish Send Data For TransactionID = " & transID & ", ComputerID = " & transComID
        WriteDataToLogFile(logMessage, " ")

        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Writes the day's usage-stock CSV when the setting IsExportSaleUsageStockTextFileAtEndDay
    ''' exists and is nonzero; otherwise it returns True having done nothing. Initialisation passes
    ''' True, so no PMS or AR connection is opened and none needs closing.
    ''' </summary>
    Public Shared Function PMSComanche_ExportUsageStockAtEndDay(ByVal dbUtil As CDBUtil, _
                                   ByVal posConn As MySql.Data.MySqlClient.MySqlConnection, _
                                   ByVal saleDate As Date, ByVal shopID As Integer, _
                                   ByRef resultText As String) As Boolean
        Dim clsVariable As New ClassGlobalVariable
        Dim tmpSetting As DataTable
        Dim defaultFolderExportFile As String

        If Not InitialConnectionToComanche(dbUtil, posConn, True, clsVariable, resultText) Then
            Return False
        End If

        ' The settings are read again because InitialConnectionToComanche copies only selected
        ' fields into clsVariable, and the export flag and folder are not among them.
        tmpSetting = LinkComancheSQL.GetPMSCMCSetting(clsVariable.POSDBUtil, clsVariable.POSConn)
        If Not tmpSetting.Columns.Contains("IsExportSaleUsageStockTextFileAtEndDay") Then
            resultText = ""
            Return True
        End If

        If tmpSetting.Rows(0)("IsExportSaleUsageStockTextFileAtEndDay") = 0 Then
            resultText = ""
            Return True
        End If

        If IsDBNull(tmpSetting.Rows(0)("DefaultFolderExportUsageStockTextFile")) Then tmpSetting.Rows(0)("DefaultFolderExportUsageStockTextFile") = ""
        defaultFolderExportFile = tmpSetting.Rows(0)("DefaultFolderExportUsageStockTextFile")

        ' With no folder configured, the file goes to an ExportUsageStock folder beside the
        ' executable, created when missing. A configured folder is passed on as given, without an
        ' existence check.
        If defaultFolderExportFile = "" Then
            defaultFolderExportFile = Application.StartupPath & System.IO.Path.DirectorySeparatorChar & "ExportUsageStock" & System.IO.Path.DirectorySeparatorChar
            If Not System.IO.Directory.Exists(defaultFolderExportFile) Then
                System.IO.Directory.CreateDirectory(defaultFolderExportFile)
            End If
        End If

        Return ExportUsageStockToTextFile.ExportUsageStockSaleStockMaterialToCSV(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                 saleDate, shopID, defaultFolderExportFile, resultText)
    End Function

    Public Shared Sub PMSComanche_ManualExportUsageStock(ByVal dbUtil As CDBUtil, _
                                   ByVal posConn As MySql.Data.MySqlClient.MySqlConnection)
        ' Opens the usage-stock export dialog with settings loaded but no PMS connection. A
        ' settings failure exits silently, because the message in tmpResultText is never shown or
        ' logged.
        Dim tmpResultText As String = ""
        Dim clsVariable As New ClassGlobalVariable
        Dim dialogExport As frmExportUsageStockToTextFile

        If Not InitialConnectionToComanche(dbUtil, posConn, True, clsVariable, tmpResultText) Then
            Exit Sub
        End If

        ' The dialog gets clsVariable, whose POS connection and formats were filled by the
        ' initialisation above.
        dialogExport = New frmExportUsageStockToTextFile(clsVariable)
        dialogExport.ShowDialog()

    End Sub

End Class
