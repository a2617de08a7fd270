' The dialogs (guest, AR account, manual usage-stock export), opened as the POS program opens them
' and driven through their controls on the Xvfb display. Demo guests: 101 John Smith (arrived 2 days
' ago), 102 Mary Jones (no POS posting, leaves tomorrow), 103 Ken Tanaka (all lock flags set), 104
' Lena Meyer (left yesterday), 9901 the outlet's house account. AR accounts: AR001 Siam Travel Co.,
' AR002 Orchid Events.
Imports System.Globalization
Imports POSTypeClass
Imports Link = POSLinkToComanche.POSLinkToComanche

Public Class DialogTests
    Inherits DbTest
    Implements IClassFixture(Of ApiServerFixture)

    ''' <summary>
    ''' The charge call's outputs; rowID starts at -5, a value no demo guest has, so an expected
    ''' 1001 shows the call wrote it.
    ''' </summary>
    Private guestName As String = "", roomNo As String = "", rowID As Integer = -5
    ''' <summary>
    ''' Demo bill 1 on computer 1, the bill whose 197.26 the charge dialogs are opened for.
    ''' </summary>
    Private ReadOnly bill As New Data_TransactionDetail With {.TransactionID = 1, .ComputerID = 1}

    Public Sub New(ByVal fixture As ApiServerFixture)
    End Sub

    Private Function ChargeToRoom(ByVal driver As FormDriver, Optional ByVal chargeType As Integer = 1) As Boolean
        ' chargeType 1 opens the guest search; the AR tests pass 2, which opens the AR account
        ' search and returns the account through the same outputs.
        Return driver.Run(Function() Link.PMSComanche_ChargeToRoomPayment(dbUtil, pos, bill, 197.26D, chargeType, guestName, roomNo, rowID, resultText))
    End Function

    <Fact>
    Public Sub ChargeToRoom_SearchByRoomAndSelect_ReturnsTheGuestAndShowsTheRemark()
        Dim remark As New List(Of String)
        Dim driver As FormDriver = New FormDriver().Type("txtSearch", "101").Click("xcmdSearch").Pick(0).Read("txtRemark", remark).Click("xcmdSelectGuest")

        ' Uses the overload without a charge type, which behaves as a room charge.
        Assert.True(driver.Run(Function() Link.PMSComanche_ChargeToRoomPayment(dbUtil, pos, bill, 197.26D, guestName, roomNo, rowID, resultText)))

        ' The expected name holds two spaces between first and last name, exactly as the library
        ' builds it.
        Assert.Equal({"John  Smith", "101", "1001", ""}, {guestName, roomNo, CStr(rowID), resultText})
        Assert.Equal({"Late check-out"}, remark)
    End Sub

    <Fact>
    Public Sub ChargeToRoom_SelectingAGuest_ShowsThePictureAndSignatureFromThePMS()
        ' Gives room 101's guest (5001) a picture and a signature of different sizes, so the sizes
        ' read back tell which image went into which box.
        Insert(pms, "guestprofile", 5001, Png(3, 2), Png(4, 1), "", "", "")
        Dim picture As New List(Of String), signature As New List(Of String)
        Dim driver As FormDriver = New FormDriver().Type("txtSearch", "101").Click("xcmdSearch").Pick(0) _
            .Read("picGuestPicture", picture).Read("picSignature", signature).Click("xcmdClose")

        ChargeToRoom(driver)

        Assert.Equal({"3x2", "4x1"}, picture.Concat(signature))
    End Sub

    ''' <summary>
    ''' A blank bitmap saved as PNG bytes: enough for the dialog to decode an image whose width and
    ''' height can be checked.
    ''' </summary>
    Private Shared Function Png(ByVal width As Integer, ByVal height As Integer) As Byte()
        Using image As New Drawing.Bitmap(width, height), stream As New MemoryStream()
            image.Save(stream, Drawing.Imaging.ImageFormat.Png)
            Return stream.ToArray()
        End Using
    End Function

    <Theory>
    <InlineData("optRoomNumber", "10", 0, "101 102 103 104")>
    <InlineData("optGuestName", "tanaka", 0, "103")>
    <InlineData("optArrivalDate", "", -2, "101")>
    <InlineData("optDepartureDate", "", 1, "102")>
    Public Sub ChargeToRoom_SearchListsInHouseGuestsAndCancelReturnsNothing(ByVal searchBy As String, ByVal text As String, ByVal days As Integer, ByVal rooms As String)
        ' A room-info row already stored for payment 2 of bill 1; after Close the table must be
        ' empty, so cancelling is expected to clear any earlier room choice for the payment.
        Insert(pos, "PMSCMC_PaymentRoomInfo (TransactionID, ComputerID, PayDetailID)", 1, 1, 2)
        Dim listed As New List(Of String)
        ' Column 1 of the result list holds the room number; the date picker is set in every case
        ' but only the date modes use it (2 days ago matches 101's arrival, tomorrow matches 102's
        ' departure).
        Dim driver As FormDriver = New FormDriver().Check(searchBy).Type("txtSearch", text).SetDate("dtpSearch", Today.AddDays(days)) _
            .Click("xcmdSearch").Read("lvwSearchResult", listed, 1).Click("xcmdClose")

        Assert.False(ChargeToRoom(driver))

        Assert.Equal(rooms, String.Join(" ", listed))
        Assert.Equal("", resultText)
        Assert.Empty(Lines(pos, "SELECT * FROM PMSCMC_PaymentRoomInfo"))
    End Sub

    <Theory>
    <InlineData("102", 0, "ระบบไม่อนุญาตให้ทำการ charge to room ของแขกท่านนี้")>
    <InlineData("103", 0, "ระบบไม่อนุญาตให้ทำการ charge to room ของแขกท่านนี้")>
    <InlineData("104", 0, "ระบบไม่อนุญาตให้ทำการ charge to room ของแขกท่านนี้ (Depart Date < POS Date)")>
    <InlineData("101", 1, "วันที่การขายของ POS ไม่เท่ากับวันที่การขายของระบบ PMS")>
    <InlineData("", 0, "กรุณาใส่ข้อมูลเพื่อทำการค้นหา")>
    Public Sub ChargeToRoom_RefusedGuest_ShowsWhyAndKeepsTheDialogOpen(ByVal room As String, ByVal hotelDateAhead As Integer, ByVal message As String)
        ' hotelDateAhead 0 leaves the PMS date alone; 1 puts it one day ahead of the POS date,
        ' which refuses even a guest who may be charged.
        Exec(pms, "UPDATE config SET hotel_date = hotel_date + INTERVAL @p0 DAY", hotelDateAhead)
        Dim driver As FormDriver = New FormDriver().Type("txtSearch", room).Click("xcmdSearch")
        ' An empty search returns no list to pick from, so only the search click is queued and its
        ' warning is the one message.
        If room <> "" Then driver.Pick(0).Click("xcmdSelectGuest")
        Dim stillOpen As New List(Of String)
        ' Reading the header after the refusal proves the search dialog is still on top; the close
        ' then ends it so the charge call returns False.
        driver.Read("lblHeader", stillOpen).Click("xcmdClose")

        Assert.False(ChargeToRoom(driver))

        Assert.Equal({message}, driver.Messages)
        Assert.Equal({"Search Guest "}, stillOpen)
    End Sub

    <Fact>
    Public Sub ChargeToRoom_InAPIMode_SearchesAndSelectsThroughThePMSAPI()
        Exec(pos, "UPDATE PMSCMC_ConfigSetting SET SendSaleToCMCType = @p0, CMCAPIURLAddress = @p1, CMCAPIToken = @p2, CMCAPIApplicationID = @p3",
             1, "http://127.0.0.1:18089", "test-token", "test-app")
        ' A guest with no pax value must still be listed and selectable through the API.
        Exec(pms, "UPDATE guest SET pax = NULL WHERE rowids = @p0", 1001)
        ' The first search, for 999, finds nothing; its "Search Not Found." message is read and
        ' closed by the driver, and the second search for 101 then succeeds.
        Dim driver As FormDriver = New FormDriver().Type("txtSearch", "999").Click("xcmdSearch") _
            .Type("txtSearch", "101").Click("xcmdSearch").Pick(0).Click("xcmdSelectGuest")

        Assert.True(ChargeToRoom(driver), resultText)

        Assert.Equal({"Search Not Found."}, driver.Messages)
        Assert.Equal({"John  Smith", "101", "1001"}, {guestName, roomNo, CStr(rowID)})
    End Sub

    <Theory>
    <InlineData("optARNo", "AR002")>
    <InlineData("optName", "orchid")>
    <InlineData("optTelephone", "333-4444")>
    Public Sub ChargeToAR_SearchAndSelect_ReturnsTheAccount(ByVal searchBy As String, ByVal text As String)
        ' Every search mode must find AR002 only, so Pick(0) selects it.
        Dim driver As FormDriver = New FormDriver().Check(searchBy).Type("txtSearch", text).Click("xcmdSearch").Pick(0).Click("xcmdSelectAccount")

        Assert.True(ChargeToRoom(driver, 2), resultText)

        ' For an AR charge the outputs carry the account name, the account number and its row id 2
        ' instead of guest, room and room row id.
        Assert.Equal({"Orchid Events", "AR002", "2"}, {guestName, roomNo, CStr(rowID)})
    End Sub

    <Fact>
    Public Sub ManualExport_OpensOnThePOSDateAndWritesTheFileIntoTheSetFolder()
        Dim folder As String = NewFolder()
        Exec(pos, "UPDATE PMSCMC_ConfigSetting SET DefaultFolderExportUsageStockTextFile = @p0", folder)
        ' The dialog should open on the POS date, yesterday here; DbTest resets this static for
        ' the next test.
        FrontUtil.clsUtilData.POSCurrentDate = Today.AddDays(-1)
        Dim shownDate As New List(Of String)
        ' Setting the picker to today before the export makes the file name carry today's date,
        ' which the last assertion builds.
        Dim driver As FormDriver = New FormDriver().Read("dtpExportSaleDate", shownDate).SetDate("dtpExportSaleDate", Today) _
            .Click("xcmdExportData").Click("xcmdCancel")

        ' The lambda returns True only so that Run(Of T) has a value to hand back.
        driver.Run(Function()
                       Link.PMSComanche_ManualExportUsageStock(dbUtil, pos)
                       Return True
                   End Function)

        Assert.Equal({Today.AddDays(-1).ToString("yyyy-MM-dd")}, shownDate)
        Assert.Equal({"ทำการ export ข้อมูลเรียบร้อย : " & folder}, driver.Messages)
        ' Three lines in UsageStock<outlet code S01>_dd_MM_yyyy.csv in the configured folder.
        Assert.Equal(3, File.ReadAllLines(Path.Combine(folder, "UsageStockS01_" & Today.ToString("dd_MM_yyyy", CultureInfo.InvariantCulture) & ".csv")).Length)
    End Sub
End Class
