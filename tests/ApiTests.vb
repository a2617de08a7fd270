' Sending and the guest dialog in API mode, against the PMS API stand-in, which this test run starts
' on 127.0.0.1:18089 with token "test-token" and application id "test-app".
Imports Link = POSLinkToComanche.POSLinkToComanche

Public Class ApiServerFixture
    Implements IDisposable

    ''' <summary>
    ''' The port, token and application id must match what the tests write into
    ''' PMSCMC_ConfigSetting, and the server reads the same cmcpms database that DbTest rebuilds, so
    ''' it sees each test's changes to the PMS data.
    ''' </summary>
    Public ReadOnly Server As New PMSApiServer(18089, "test-token", "test-app",
        "Server=127.0.0.1;Port=3306;Database=cmcpms;Uid=posuser;Pwd=pospass;SslMode=None;CharacterSet=utf8mb4")

    Public Sub New()
        Server.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Stop()
    End Sub
End Class

Public Class ApiTests
    Inherits DbTest
    Implements IClassFixture(Of ApiServerFixture)

    ''' <summary>
    ''' Runs after DbTest has rebuilt the databases, so every test here starts in API mode
    ''' (SendSaleToCMCType 1) pointed at the fixture's server.
    ''' </summary>
    Public Sub New(ByVal fixture As ApiServerFixture)
        Exec(pos, "UPDATE PMSCMC_ConfigSetting SET SendSaleToCMCType = @p0, CMCAPIURLAddress = @p1, CMCAPIToken = @p2, CMCAPIApplicationID = @p3",
             1, "http://127.0.0.1:18089", "test-token", "test-app")
    End Sub

    Private Function Send() As Boolean
        ' Sends bill 1 of computer 1 as a sale, not a void, under receipt RC0001; the library's
        ' message lands in resultText, which the assertions print on failure.
        Return Link.PMSComanche_SendTransactionToComancheDB(dbUtil, pos, 1, 1, False, "RC0001", False, resultText)
    End Function

    <Fact>
    Public Sub SendTransaction_PostsTheSaleThroughTheAPIAndLogsItAsSentByAPI()
        Assert.True(Send(), resultText)

        ' The same folio split as in database mode, plus the guestno column: 5005 for the house
        ' room 9901 and 5001 for room 101.
        Assert.Equal({"I|9901|5005|B01|65.7900|4.3100|5.5900", "I|9901|5005|F01|184.2100|12.0500|15.6500", "P|9901|5005|P01|-250.0000|-16.3600|-21.2400",
                      "|101|5001|B01|51.9100|3.3900|4.4100", "|101|5001|F01|145.3500|9.5100|12.3500"},
                     Lines(pms, "SELECT payf, room_no, guestno, tran_code, amount, vat_amt, serv_amt FROM foliotran ORDER BY tranno"))
        Assert.Equal({"@DSV|@DSV|380.0000|SVC", "BEV|-|100.0000|4100", "FOOD|THAI|200.0000|4100", "FOOD|-|80.0000|4100"},
                     Lines(pms, "SELECT majorgroup, minorgroup, totalamt, acc_servamt FROM posinfdetail ORDER BY rowids"))
        ' ExportToCMCAPI 1 marks a bill sent through the API; database mode logs 0 here.
        Assert.Equal({"1|1"}, Lines(pos, "SELECT TransactionID, ExportToCMCAPI FROM PMSCMC_ExportTransactionLog"))
    End Sub

    <Theory>
    <InlineData("pms", "DELETE FROM tranlist WHERE code = @p0", "P01", "Bad Request : Unknown tranCode P01")>
    <InlineData("pms", "UPDATE config SET hotel_date = hotel_date + INTERVAL @p0 DAY", 1, "วันที่การขายของ POS ไม่เท่ากับวันที่การขายของระบบ PMS")>
    <InlineData("pos", "UPDATE PMSCMC_ConfigSetting SET CMCAPIToken = @p0", "wrong-token", "Can not find Guest/ Room information For RoomNo = 9901 : Token ไม่ถูกต้อง (Code : 412) ")>
    <InlineData("pms", "DELETE FROM guest WHERE rowids = @p0", 1005, "Can not find Guest/ Room information For RoomNo = 9901 : Search Not Found.")>
    Public Sub SendTransaction_RefusedByThePMS_ReturnsWhyAndLogsNothing(ByVal database As String, ByVal sql As String, ByVal value As Object, ByVal expected As String)
        ' Each case breaks one precondition on the database it names before the send: a missing
        ' tran code, a PMS date a day ahead, a wrong token or a deleted house-room guest.
        Exec(If(database = "pos", pos, pms), sql, value)

        Assert.False(Send())

        Assert.Equal(expected, resultText)
        ' A refused send must leave nothing half-done: no folio line in the PMS and no export log
        ' row in the POS.
        Assert.Empty(Lines(pms, "SELECT tranno FROM foliotran"))
        Assert.Empty(Lines(pos, "SELECT TransactionID FROM PMSCMC_ExportTransactionLog"))
    End Sub
End Class
