' Stand-in for the hotel PMS's JSON web API, which cannot be had: a small HTTP server on 127.0.0.1
' that answers GET /hoteldate, POST /guest and POST /posting (any path ending in these names)
' from and into the PMS stand-in database. Every request must carry the Authorization token and
' Application-ID it was started with, or it gets HTTP 412.
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Threading
Imports System.Web.Script.Serialization

Public Class PMSApiServer
    Private ReadOnly listener As New HttpListener()
    Private ReadOnly token As String
    Private ReadOnly applicationID As String
    Private ReadOnly connectionString As String
    Private ReadOnly json As New JavaScriptSerializer()

    Public Sub New(ByVal port As Integer, ByVal token As String, ByVal applicationID As String, ByVal connectionString As String)
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        Me.token = token
        Me.applicationID = applicationID
        Me.connectionString = connectionString
    End Sub

    Public Sub Start()
        listener.Start()
        Dim worker As New Thread(AddressOf Serve)
        worker.IsBackground = True
        worker.Start()
    End Sub

    Public Sub [Stop]()
        listener.Close()
    End Sub

    Private Sub Serve()
        While listener.IsListening
            Dim context As HttpListenerContext
            Try
                context = listener.GetContext()
            Catch ex As Exception
                Exit Sub
            End Try
            Try
                Handle(context)
            Catch ex As Exception
                Reply(context, 500, Status("500", "Internal Server Error", ex.Message))
            End Try
        End While
    End Sub

    Private Sub Handle(ByVal context As HttpListenerContext)
        Dim request As HttpListenerRequest = context.Request
        If request.Headers("Authorization") <> token OrElse request.Headers("Application-ID") <> applicationID Then
            Reply(context, 412, Status("412", "Precondition Failed", "Invalid token or application id"))
            Exit Sub
        End If
        Dim body As String
        Using reader As New StreamReader(request.InputStream, System.Text.Encoding.UTF8)
            body = reader.ReadToEnd()
        End Using
        Dim path As String = request.Url.AbsolutePath.TrimEnd("/"c).ToLowerInvariant()
        Using conn As New MySqlConnection(connectionString)
            conn.Open()
            If path.EndsWith("/hoteldate") AndAlso request.HttpMethod = "GET" Then
                Dim answer As Dictionary(Of String, Object) = Status("200", "OK", "")
                Dim hotelDate As Object = StubSql.Query(conn, "SELECT hotel_date FROM config").Rows(0)(0)
                answer("Result") = {New Dictionary(Of String, Object) From {{"HotelDate", CDate(hotelDate).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)}}}
                Reply(context, 200, answer)
            ElseIf path.EndsWith("/guest") AndAlso request.HttpMethod = "POST" Then
                SearchGuest(context, conn, body)
            ElseIf path.EndsWith("/posting") AndAlso request.HttpMethod = "POST" Then
                Posting(context, conn, body)
            Else
                Reply(context, 404, Status("404", "Not Found", path))
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Each params entry narrows the in-house guests: RoomNumber and Name match a part of the room
    ''' number or of the first or last name, Arrival and Departure match a yyyy-MM-dd date.
    ''' </summary>
    Private Sub SearchGuest(ByVal context As HttpListenerContext, ByVal conn As MySqlConnection, ByVal body As String)
        Dim sql As String = "SELECT * FROM guest WHERE status = 'I'"
        Dim values As New List(Of Object)
        Try
            For Each param As Dictionary(Of String, Object) In ReadParams(json.Deserialize(Of Dictionary(Of String, Object))(body))
                Dim value As String = CStr(param("value"))
                Dim p As String = "@p" & values.Count
                If CStr(param("status")) <> "Inhouse" Then Throw New InvalidDataException("unknown status " & CStr(param("status")))
                Select Case CStr(param("field"))
                    Case "RoomNumber"
                        sql &= " AND room LIKE " & p
                        values.Add("%" & value & "%")
                    Case "Name"
                        sql &= " AND (first LIKE " & p & " OR last LIKE " & p & ")"
                        values.Add("%" & value & "%")
                    Case "Arrival", "Departure"
                        sql &= If(CStr(param("field")) = "Arrival", " AND arrive = ", " AND depart = ") & p
                        values.Add(Date.ParseExact(value, "yyyy-MM-dd", CultureInfo.InvariantCulture))
                    Case Else
                        Throw New InvalidDataException("unknown field " & CStr(param("field")))
                End Select
            Next
        Catch ex As Exception
            Reply(context, 200, Status("400", "Bad Request", ex.Message))
            Exit Sub
        End Try
        Dim guests As DataTable = StubSql.Query(conn, sql & " ORDER BY room, rowids", values.ToArray())
        If guests.Rows.Count = 0 Then
            Reply(context, 404, Status("404", "Not Found", "No in-house guest matches"))
            Exit Sub
        End If
        Dim rooms As New List(Of Dictionary(Of String, Object))
        For Each guest As DataRow In guests.Rows
            If rooms.Count = 0 OrElse CStr(rooms.Last()("RoomNumber")) <> CStr(guest("room")) Then
                rooms.Add(New Dictionary(Of String, Object) From {
                    {"RoomNumber", guest("room")}, {"RoomType", guest("rmtype")}, {"RoomName", guest("rmtype")},
                    {"ReservationNumber", CStr(guest("reservno"))}, {"Reference", CStr(guest("rsvnno"))},
                    {"GuestStatus", "Inhouse"}, {"Guest", New List(Of Object)}})
            End If
            CType(rooms.Last()("Guest"), List(Of Object)).Add(New Dictionary(Of String, Object) From {
                {"GuestID", CStr(guest("rowids"))}, {"GustNo", CStr(guest("guestno"))},
                {"foloNumber", If(IsDBNull(guest("deffolio")), "1", CStr(guest("deffolio")))},
                {"Title", Text(guest("title"))}, {"FirstName", Text(guest("first"))}, {"LastName", Text(guest("last"))},
                {"Arrival", DateText(guest("arrive"))}, {"Departure", DateText(guest("depart"))},
                {"Pax", If(IsDBNull(guest("pax")), Nothing, CStr(guest("pax")))}, {"GuestMaster", ""}, {"SharedID", ""},
                {"GuestVIP", Text(guest("gst_vip"))}, {"SpecialService", ""}, {"Remark", Text(guest("remark"))}})
        Next
        Dim answer As Dictionary(Of String, Object) = Status("200", "OK", "")
        answer("Result") = rooms
        Reply(context, 200, answer)
    End Sub

    ''' <summary>
    ''' Reads the whole request first, so that a body it cannot read, or one with a tranCode missing
    ''' from tranlist, stores nothing; then stores the folio and GL lines of every params entry in
    ''' one database transaction.
    ''' </summary>
    Private Sub Posting(ByVal context As HttpListenerContext, ByVal conn As MySqlConnection, ByVal body As String)
        Dim folioLines As New List(Of Object())
        Dim glLines As New List(Of Object())
        Try
            Dim request As Dictionary(Of String, Object) = json.Deserialize(Of Dictionary(Of String, Object))(body)
            Dim tranDate As Date = Date.ParseExact(CStr(request("transactionDate")), "yyyyMMdd", CultureInfo.InvariantCulture)
            Dim time As String = CStr(request("transactionTime"))
            Dim user As String = CStr(request("transactionUser"))
            Dim tranCodes As List(Of String) = StubSql.Query(conn, "SELECT code FROM tranlist").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToList()
            For Each sale As Dictionary(Of String, Object) In ReadParams(request)
                For Each line As Dictionary(Of String, Object) In CType(sale("postFolio"), ArrayList).Cast(Of Object).Concat(CType(sale("postInfdetail"), ArrayList).Cast(Of Object))
                    If Not tranCodes.Contains(CStr(line("tranCode"))) Then Throw New InvalidDataException("Unknown tranCode " & CStr(line("tranCode")))
                Next
                For Each line As Dictionary(Of String, Object) In CType(sale("postFolio"), ArrayList)
                    folioLines.Add({CInt(sale("folioNumber")), line("roomNumber"), CInt(line("guestNo")), line("tranCode"), line("description"),
                        line("billRemark"), line("paymentRemark"), line("paymentFlag"), Amount(line("amount")), Amount(line("tax")),
                        Amount(line("additionalTax")), Amount(line("service")), tranDate, time, user, sale("remark"), sale("checkNo"),
                        sale("reference"), sale("outletcode"), request("transactionSource")})
                Next
                For Each line As Dictionary(Of String, Object) In CType(sale("postInfdetail"), ArrayList)
                    glLines.Add({sale("outletcode"), sale("shiftcode"), sale("checkNo"), line("majorgroup"), line("minorgroup"),
                        line("tranCode"), line("description"), Amount(line("totalAmount")), Amount(line("serviceAmount")),
                        Amount(line("vatAmount")), Amount(line("discountAmount")), Amount(line("exciseAmount")), line("accToalAmount"),
                        line("accDiscountAmount"), line("accServAmount"), line("accVatAmount"), line("accExciseAmount"), line("status"),
                        line("offline"), user, time, tranDate})
                Next
            Next
        Catch ex As Exception
            Reply(context, 200, Status("400", "Bad Request", ex.Message))
            Exit Sub
        End Try
        Dim tranNos As New List(Of Object)
        Using dbTransaction As MySqlTransaction = conn.BeginTransaction()
            For Each values() As Object In folioLines
                Dim tranNo As Integer = NextNumber(conn, "foliotran", "tranno")
                StubSql.Execute(conn, "INSERT INTO foliotran (foliono, room_no, guestno, tran_code, description, billremark, payremark2, " &
                    "payf, amount, vat_amt, additiontax, serv_amt, tran_date, tran_time, tranuser, remark, checkno, reference, outletcode, " &
                    "source_db, tranno, org_amount, original_date) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, " &
                    "@p12, @p13, @p14, @p15, @p16, @p17, @p18, @p19, @p20, @p8, @p12)", values.Concat({CObj(tranNo)}).ToArray())
                tranNos.Add(tranNo)
            Next
            For Each values() As Object In glLines
                StubSql.Execute(conn, "INSERT INTO posinfdetail (outletcode, shiftcode, checkno, majorgroup, minorgroup, tran_code, " &
                    "description, totalamt, servamt, vatamt, discountamt, exciseamt, acc_totalamt, acc_discountamt, acc_servamt, acc_vatamt, " &
                    "acc_exciseamt, status, offline, postby, posttime, posdate, rowids) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, " &
                    "@p9, @p10, @p11, @p12, @p13, @p14, @p15, @p16, @p17, @p18, @p19, @p20, @p21, @p22)",
                    values.Concat({CObj(NextNumber(conn, "posinfdetail", "rowids"))}).ToArray())
            Next
            dbTransaction.Commit()
        End Using
        Dim answer As Dictionary(Of String, Object) = Status("200", "OK", "")
        answer("Result") = tranNos
        Reply(context, 200, answer)
    End Sub

    Private Shared Function ReadParams(ByVal request As Dictionary(Of String, Object)) As List(Of Dictionary(Of String, Object))
        If request Is Nothing OrElse Not request.ContainsKey("params") OrElse Not TypeOf request("params") Is ArrayList Then
            Throw New InvalidDataException("params is missing")
        End If
        Return CType(request("params"), ArrayList).Cast(Of Dictionary(Of String, Object)).ToList()
    End Function

    ''' <summary>The next number of a column, kept in step with tablerunno as the PMS does.</summary>
    Private Function NextNumber(ByVal conn As MySqlConnection, ByVal table As String, ByVal column As String) As Integer
        Dim used As Object = StubSql.Query(conn, "SELECT MAX(" & column & ") FROM " & table).Rows(0)(0)
        Dim run As DataTable = StubSql.Query(conn, "SELECT runno FROM tablerunno WHERE theruntable = @p0 AND therunfield = @p1", table, column)
        Dim nextNo As Integer = If(IsDBNull(used), 1, CInt(used) + 1)
        If run.Rows.Count > 0 Then nextNo = Math.Max(nextNo, CInt(run.Rows(0)(0)) + 1)
        StubSql.Execute(conn, "UPDATE tablerunno SET runno = @p0 WHERE theruntable = @p1 AND therunfield = @p2", nextNo, table, column)
        Return nextNo
    End Function

    Private Shared Function Amount(ByVal value As Object) As Decimal
        Return Decimal.Parse(CStr(value), NumberStyles.Number, CultureInfo.InvariantCulture)
    End Function

    Private Shared Function Text(ByVal value As Object) As String
        Return If(IsDBNull(value), "", CStr(value))
    End Function

    Private Shared Function DateText(ByVal value As Object) As String
        Return If(IsDBNull(value), "", CDate(value).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture))
    End Function

    Private Shared Function Status(ByVal code As String, ByVal message As String, ByVal description As String) As Dictionary(Of String, Object)
        Return New Dictionary(Of String, Object) From {
            {"HttpTransactionDate", Date.Now.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)},
            {"HttpStatusCode", code}, {"HttpStatusMessage", message}, {"HttpStatusDescription", description}}
    End Function

    Private Sub Reply(ByVal context As HttpListenerContext, ByVal httpStatus As Integer, ByVal answer As Object)
        Dim bytes() As Byte = System.Text.Encoding.UTF8.GetBytes(json.Serialize(answer))
        context.Response.StatusCode = httpStatus
        context.Response.ContentType = "application/json; charset=utf-8"
        context.Response.ContentLength64 = bytes.Length
        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
        context.Response.Close()
    End Sub
End Class

Module Program
    ''' <summary>
    ''' PMSApiServer.exe port token applicationID [dbHost dbPort dbName dbUser dbPassword]; the
    ''' database defaults to the PMS stand-in of the example (cmcpms on 127.0.0.1 as posuser).
    ''' </summary>
    Sub Main(ByVal args() As String)
        Dim db() As String = If(args.Length >= 8, args.Skip(3).ToArray(), {"127.0.0.1", "3306", "cmcpms", "posuser", "pospass"})
        Dim server As New PMSApiServer(CInt(args(0)), args(1), args(2), "Server=" & db(0) & ";Port=" & db(1) & ";Database=" & db(2) &
                                       ";Uid=" & db(3) & ";Pwd=" & db(4) & ";SslMode=None;CharacterSet=utf8mb4")
        server.Start()
        Console.WriteLine("PMS API stand-in listening on http://127.0.0.1:" & args(0) & "/")
        Thread.Sleep(Timeout.Infinite)
    End Sub
End Module
