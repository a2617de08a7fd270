' Calls a hotel system's JSON web API to fetch the hotel date, search in-house guests, and post
' sale transactions. Each call follows the same steps. It builds a request object and resolves its
' URL from a database row, falling back to a built-in path. It sends the request through one
' shared HTTP helper that logs everything and maps errors to user text. It then deserializes the
' reply and accepts it only when the body's status code is "200". Two helpers then pick a room and
' guest out of search results, either by room number or by guest ID.
Imports System.Net
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates

Imports MySql.Data.MySqlClient


Module APICMCModule

#Region "Call API Function"

    ''' <summary>
    ''' Returns the hotel date from the first result entry. It returns Nothing, the Date default
    ''' value, when the request fails, when the status is not "200", when the result list is empty,
    ''' or when the date text does not parse.
    ''' </summary>
    Friend Function CMCAPI_GetHotelDate(ByVal clsVariable As ClassGlobalVariable) As Date
        'URL = CMC_URL = "/hoteldate" Method = GET

        Dim apiResultObj As New APIToCMC_HotelDate_Reponse_Data
        Dim jsSerial As New System.Web.Script.Serialization.JavaScriptSerializer()
        Dim resultString, resultJsonString As String, logMessage As String = ""

        logMessage = "Get Hotel Date"
        WriteDataToLogFile(logMessage)

        Dim apiType As Integer = APIToCMCType.CMCAPI_HOTELDATE
        Dim urlString As String = GetCMCAPIFullURL(clsVariable, apiType)

        resultJsonString = ""
        resultString = ""
        ' The empty body is fine because the helper always sends hotel-date requests as GET. On
        ' failure the user text in resultString is dropped, and only the helper's log keeps it.
        If POSTOrGetDataToCMCAPIWebServiceAndSaveLogInfo(clsVariable, apiType, urlString, "", resultJsonString, resultString) = False Then
            Return Nothing
        End If

        Try
            ' If this throws, apiResultObj keeps the empty object created above. Its status code
            ' is Nothing, so the check below rejects it.
            apiResultObj = jsSerial.Deserialize(Of APIToCMC_HotelDate_Reponse_Data)(resultJsonString)
        Catch ex As Exception
            resultString = "Deserialize JSon Failed : " & ex.ToString
            WriteDataToLogFile(resultString, " ")
        End Try

        resultString = ""
        If ValidateReturnCodeAndMessage(apiResultObj.HttpStatusCode, apiResultObj.HttpStatusMessage, apiResultObj.HttpStatusDescription, apiType, resultString) = False Then
            WriteDataToLogFile("Get Hotel Date - Failed : " & _
                             "Code = " & apiResultObj.HttpStatusCode & " : " & _
                             "message = " & apiResultObj.HttpStatusMessage & " : " & _
                             "Description = " & apiResultObj.HttpStatusDescription, " ")
            Return Nothing
        End If

        Dim hotelDate As Date
        If apiResultObj.Result.Count > 0 Then
            ' A missing date becomes an empty string, which splits into a single part and so
            ' converts to Nothing.
            If apiResultObj.Result(0).HotelDate Is Nothing Then apiResultObj.Result(0).HotelDate = ""
            hotelDate = CMCAPI_ReturnStringToDate(clsVariable, apiResultObj.Result(0).HotelDate)
        Else
            hotelDate = Nothing
        End If

        WriteDataToLogFile("Get Hotel Date Finish", " ")

        Return hotelDate
    End Function

    ''' <summary>
    ''' Searches in-house guests by one field. It returns True with guestRoomList set to the
    ''' server's room list. On any failure it returns False, with the reason in resultText and
    ''' guestRoomList left as the empty list made at the start.
    ''' </summary>
    Friend Function CMCAPI_SearchGeust(ByVal clsVariable As ClassGlobalVariable, ByVal searchText As String, ByVal searchType As GlobalVariable.searchGuestType, ByRef guestRoomList As List(Of APIToCMC_Guest_RoomResult_Data), ByRef resultText As String) As Boolean
        'URL = CMC_URL = "/guest" Method = POST
        Dim apiGuestRequestObj As New APIToCMC_Guest_Request_Data
        Dim apiGuestResultObj As New APIToCMC_Guest_Reponse_Data
        Dim jsSerial As New System.Web.Script.Serialization.JavaScriptSerializer()
        Dim resultJsonString As String, requestJsonObj As String
        Dim logMessage As String = ""
        guestRoomList = New List(Of APIToCMC_Guest_RoomResult_Data)

        Dim apiType As Integer

        logMessage = "Search Guest List : SearchText = " & searchText
        Select Case searchType
            Case GlobalVariable.searchGuestType.RoomNumber
                logMessage &= " : By RoomNumber"
            Case GlobalVariable.searchGuestType.guestName
                logMessage &= " : By GuestName"
            Case GlobalVariable.searchGuestType.ArrivalDate
                logMessage &= " : By ArrivalDate"
            Case GlobalVariable.searchGuestType.DepartureDate
                logMessage &= " : By DepartureDate"
        End Select
        WriteDataToLogFile(logMessage)

        ' The request time comes from the database server clock, while the date below comes from
        ' the POS current date.
        Dim serverDate As Date = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)

        apiType = APIToCMCType.CMCAPI_GUEST
        apiGuestRequestObj.transactionDate = GetStringDateFormatForSendToComanche(FrontUtil.clsUtilData.POSCurrentDate)
        apiGuestRequestObj.transactionTime = GetStringTimeFormatForSendToComanche(serverDate)
        apiGuestRequestObj.params = New List(Of APIToCMC_Guest_SearchParam_Data)

        Dim searchParamObj As New APIToCMC_Guest_SearchParam_Data
        apiGuestRequestObj.params.Add(searchParamObj)
        ' Maps the search type to the API field name. A type not listed here leaves field as
        ' Nothing, which the serializer sends as null.
        Select Case searchType
            Case GlobalVariable.searchGuestType.RoomNumber
                searchParamObj.field = "RoomNumber"
            Case GlobalVariable.searchGuestType.guestName
                searchParamObj.field = "Name"
            Case GlobalVariable.searchGuestType.ArrivalDate
                searchParamObj.field = "Arrival"
            Case GlobalVariable.searchGuestType.DepartureDate
                searchParamObj.field = "Departure"
        End Select
        searchParamObj.value = searchText
        ' Every search is restricted to the Inhouse status, whatever the search type.
        searchParamObj.status = "Inhouse"

        Dim urlString As String = GetCMCAPIFullURL(clsVariable, apiType)

        resultJsonString = ""
        requestJsonObj = jsSerial.Serialize(apiGuestRequestObj)
        If POSTOrGetDataToCMCAPIWebServiceAndSaveLogInfo(clsVariable, apiType, urlString, requestJsonObj, resultJsonString, resultText) = False Then
            Return False
        End If

        Try
            ' A failed parse leaves the empty response object, whose Nothing status code then
            ' fails validation below.
            apiGuestResultObj = jsSerial.Deserialize(Of APIToCMC_Guest_Reponse_Data)(resultJsonString)
        Catch ex As Exception
            resultText = "Deserialize JSon Failed : " & ex.ToString
            WriteDataToLogFile(resultText, " ")
        End Try

        resultText = ""
        If ValidateReturnCodeAndMessage(apiGuestResultObj.HttpStatusCode, apiGuestResultObj.HttpStatusMessage, apiGuestResultObj.HttpStatusDescription, apiType, resultText) = False Then
            WriteDataToLogFile("Send Sale Transaction - Failed : " & _
                             "Code = " & apiGuestResultObj.HttpStatusCode & " : " & _
                             "message = " & apiGuestResultObj.HttpStatusMessage & " : " & _
                             "Description = " & apiGuestResultObj.HttpStatusDescription, " ")
            Return False
        End If

        ' The server's list replaces the empty list made at the start.
        guestRoomList = apiGuestResultObj.Result

        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Posts one transaction and its sale lines. It returns True only when the HTTP call succeeds
    ''' and the reply body reports "200"; otherwise it returns False with the reason in resultText.
    ''' transID and transComID are used only in the log.
    ''' </summary>
    Friend Function CMCAPI_SendSaleTransactionToComanche(ByVal clsVariable As ClassGlobalVariable, _
                                                         ByVal transID As Integer, ByVal transComID As Integer, _
                                                         ByVal transDate As Date, ByVal transTime As Date, _
                                                         ByVal postBy As String, ByVal saleDataList As List(Of APIToCMC_SendSale_SaleInfo_Data), _
                                                         ByRef resultText As String) As Boolean
        'URL = CMC_URL = "/posting" Method = POST
        Dim apiSendSaleRequestObj As New APIToCMC_SendSale_Request_Data
        Dim apiSendSaleResultObj As New APIToCMC_SendSale_Reponse_Data
        Dim jsSerial As New System.Web.Script.Serialization.JavaScriptSerializer()
        Dim resultJsonString As String, requestJsonObj As String, logMessage As String

        logMessage = "Send Data For TransactionID = " & transID & ", ComputerID = " & transComID & " To API."
        WriteDataToLogFile(logMessage)

        Dim apiType As Integer = APIToCMCType.CMCAPI_POSTSALE
        apiSendSaleRequestObj.transactionDate = GetStringDateFormatForSendToComanche(transDate)
        apiSendSaleRequestObj.transactionTime = GetStringTimeFormatForSendToComanche(transTime)
        apiSendSaleRequestObj.transactionUser = postBy
        ' The POS database name is sent as the transaction source.
        apiSendSaleRequestObj.transactionSource = FrontUtil.clsUtilData.POSDBName
        apiSendSaleRequestObj.params = saleDataList

        Dim urlString As String = GetCMCAPIFullURL(clsVariable, apiType)

        resultJsonString = ""
        requestJsonObj = jsSerial.Serialize(apiSendSaleRequestObj)
        If POSTOrGetDataToCMCAPIWebServiceAndSaveLogInfo(clsVariable, apiType, urlString, requestJsonObj, resultJsonString, resultText) = False Then
            Return False
        End If

        Try
            apiSendSaleResultObj = jsSerial.Deserialize(Of APIToCMC_SendSale_Reponse_Data)(resultJsonString)
        Catch ex As Exception
            resultText = "Deserialize JSon Failed : " & ex.ToString
            WriteDataToLogFile(resultText, " ")
        End Try

        resultText = ""
        If ValidateReturnCodeAndMessage(apiSendSaleResultObj.HttpStatusCode, apiSendSaleResultObj.HttpStatusMessage, apiSendSaleResultObj.HttpStatusDescription, apiType, resultText) = False Then
            WriteDataToLogFile("Send Sale Transaction - Failed : " & _
                               "Code = " & apiSendSaleResultObj.HttpStatusCode & " : " & _
                               "message = " & apiSendSaleResultObj.HttpStatusMessage & " : " & _
                               "Description = " & apiSendSaleResultObj.HttpStatusDescription, " ")
            Return False
        End If

        WriteDataToLogFile("Send Sale Transaction To CMC Finish", " ")

        resultText = ""
        Return True
    End Function

#Region "Conversion Function"

    ''' <summary>
    ''' Parses year-month-day text into a Date; any other shape returns Nothing, which for Date is
    ''' its default value.
    ''' </summary>
    Friend Function CMCAPI_ReturnStringToDate(ByVal clsVariable As ClassGlobalVariable, ByVal dateString As String) As Date
        Dim stringResult() As String = Split(dateString, "-")
        Dim myYear As Integer, myMonth As Integer, myDay As Integer
        ' Parts beyond the third are ignored, so "12-1-5-x" still gives year 12, month 1, day 5.
        ' Text with fewer than three parts returns at once.
        If stringResult.Length >= 3 Then
            If IsNumeric(stringResult(0)) Then
                myYear = CInt(stringResult(0))
            Else
                myYear = -1
            End If

            If IsNumeric(stringResult(1)) Then
                myMonth = CInt(stringResult(1))
            Else
                myMonth = -1
            End If

            If IsNumeric(stringResult(2)) Then
                myDay = CInt(stringResult(2))
            Else
                myDay = -1
            End If
        Else
            Return Nothing
        End If
        ' -1 marks a non-numeric part. For example, a third part like "05T10" fails IsNumeric, so
        ' the whole result is Nothing.
        If myYear = -1 Or myMonth = -1 Or myDay = -1 Then
            Return Nothing
        End If

        ' The Date constructor throws for out-of-range values, such as month 13 or day 31 in a
        ' 30-day month, and those become Nothing here.
        Try
            Return New Date(myYear, myMonth, myDay)
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

#End Region

#Region "Global Function"

    ''' <summary>
    ''' Shared transport for every call: it sets headers from the stored application ID and token,
    ''' logs the URL and body, and sends the request. On success it returns True with the raw reply
    ''' in jsonResultString. On failure it returns False, leaves jsonResultString untouched, and
    ''' puts a user-facing message in resultText.
    ''' </summary>
    Private Function POSTOrGetDataToCMCAPIWebServiceAndSaveLogInfo(ByVal clsVariable As ClassGlobalVariable, _
                                                                   ByVal apiType As Integer, _
                                                                   ByVal url As String, _
                                                                   ByVal POSTValueString As String, _
                                                                   ByRef jsonResultString As String, _
                                                                   ByRef resultText As String) As Boolean

        pRoMiSeUtil.pRoMiSeUtil.SetNetSecurityToSSL2()

        Dim client As New WebClient()

        client.Headers("Content-Type") = "application/json"
        client.Headers("Accept") = "application/json"
        client.Headers("Application-ID") = clsVariable.CMCAPI_ApplicationID
        ' The stored token is sent as-is, with no scheme prefix added here.
        client.Headers("Authorization") = clsVariable.CMCAPI_Token
        client.Encoding = System.Text.Encoding.UTF8

        Dim logMessage As String = "CMC API URL : " & url
        WriteDataToLogFile(logMessage)
        If POSTValueString <> "" Then
            logMessage = "POST Value : " & POSTValueString
            WriteDataToLogFile(logMessage)
        End If

        Dim resultString As String
        Try
            ' Only the hotel-date call is a GET. Every other API type, including unknown ones, is
            ' POSTed with the given body.
            If apiType = APIToCMCType.CMCAPI_HOTELDATE Then
                resultString = client.DownloadString(url)
            Else
                resultString = client.UploadString(url, "POST", POSTValueString)
            End If

            logMessage = "Result : " & resultString
            WriteDataToLogFile(logMessage)
        Catch wEx As WebException
            ' The numeric WebExceptionStatus and the full exception go to the log, while the user
            ' gets the shorter mapped message.
            resultString = CInt(wEx.Status) & " : " & wEx.ToString
            WriteDataToLogFile(resultString)

            resultText = GetCMCErrorMessageFromWebException(wEx, apiType)

            Return False
        Catch ex As Exception
            resultString = "OtherException : " & ex.ToString
            WriteDataToLogFile(resultString)

            ' All non-web exceptions get the same fixed message, whatever their cause.
            resultText = "พบปัญหาการเชื่อมต่อ กรุณาตรวจสอบการตั้งค่ากับ Comanche"

            Return False
        End Try

        jsonResultString = resultString
        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Turns a WebException into user text. HTTP error replies are mapped by status code; failures
    ''' with no HTTP reply, such as timeouts or connection failures, use the exception's own
    ''' message.
    ''' </summary>
    Private Function GetCMCErrorMessageFromWebException(ByVal wEx As WebException, ByVal apiType As Integer) As String
        Dim reText As String

        If wEx.Status = WebExceptionStatus.ProtocolError Then
            ' ProtocolError means the server answered with an error status, so a response object
            ' is present to read.
            Dim webResponse As HttpWebResponse = DirectCast(wEx.Response, HttpWebResponse)
            ' The code is compared as text, so HttpStatusCode 404 becomes "404" to match
            ' RESULT_MESSAGE_NOTFOUND.
            Dim strResultCode As String = CStr(CInt(webResponse.StatusCode))

            Select Case strResultCode
                Case "412"
                    reText = FrontUtil.POSLanguageFunction.GetLanguageText(72, 15, "Token ไม่ถูกต้อง") & " (Code : " & strResultCode & ") "
                    Return reText

                ' A 404 becomes a not-found message only for guest searches. For other API types
                ' it falls through to the generic text below.
                Case APIToCMCType.RESULT_MESSAGE_NOTFOUND
                    '404 บางงานจะ return เพราะหาไม่เจออยู่แล้ว
                    Select Case apiType
                        Case APIToCMCType.CMCAPI_GUEST
                            reText = FrontUtil.POSLanguageFunction.GetLanguageText(67, 45, "Search Not Found.")

                            Return reText
                        Case Else

                    End Select

            End Select

            ' Generic form, e.g. "500 : Internal Server Error".
            reText = CInt(webResponse.StatusCode) & " : " & webResponse.StatusDescription
        Else
            reText = wEx.Message

        End If

        Return reText
    End Function

    ''' <summary>
    ''' Builds the full URL from the stored base URL plus a path. The path comes from the CallAPIURL
    ''' column of the API type's row. A missing row or a null or blank value falls back to a
    ''' built-in path, and an unknown type gets an empty path, so the URL is just the base.
    ''' </summary>
    Private Function GetCMCAPIFullURL(ByVal clsVariable As ClassGlobalVariable, ByVal apiType As Integer) As String
        Dim apiTypeTb As DataTable = LinkComancheSQL.GetAPIType(clsVariable.POSDBUtil, clsVariable.POSConn, apiType)
        Dim apiURL As String

        If apiTypeTb.Rows.Count = 0 Then
            apiURL = ""
        Else
            If IsDBNull(apiTypeTb.Rows(0).Item("CallAPIURL")) Then
                apiURL = ""
            Else
                apiURL = Trim(CType(apiTypeTb.Rows(0).Item("CallAPIURL"), String))
            End If
        End If

        If apiURL = "" Then
            Select Case apiType
                Case APIToCMCType.CMCAPI_HOTELDATE
                    apiURL = "/hoteldate"
                Case APIToCMCType.CMCAPI_GUEST
                    apiURL = "/guest"
                Case APIToCMCType.CMCAPI_POSTSALE
                    apiURL = "/posting"
                Case Else
                    apiURL = ""
            End Select

        End If

        ' Plain concatenation, e.g. base "B" and path "/guest" give "B/guest".
        apiURL = clsVariable.CMCAPI_URL & apiURL

        Return apiURL
    End Function

    ''' <summary>
    ''' Success depends on the code alone: only exactly "200" passes, so "201" or a Nothing code
    ''' fails. The failure text is the message and description joined by " : ".
    ''' </summary>
    Private Function ValidateReturnCodeAndMessage(ByVal code As String, ByVal message As String, ByVal description As String, ByVal apiType As Integer, ByRef resultText As String) As Boolean
        Select Case code
            Case APIToCMCType.RESULT_MESSAGE_OK
                resultText = ""
                Return True
            Case Else
                resultText = message & " : " & description
                Return False
        End Select

    End Function

#End Region

#End Region

#Region "Add Data To Guest Room Reuslt List"

    ''' <summary>
    ''' Finds a room by exact room number across several result lists and returns its first guest.
    ''' With no match it returns False and both outputs are new empty objects. A room with no guests
    ''' returns the room with an empty guest object.
    ''' </summary>
    Friend Function SearchRoomAndGuestFromRoomNoForAPIGeustRoomResult(ByVal clsVariable As ClassGlobalVariable, _
                                                                      ByVal apiGuestRoomResultList() As List(Of APIToCMC_Guest_RoomResult_Data), _
                                                                      ByVal searchRoomNumber As String, _
                                                                      ByRef roomResult As APIToCMC_Guest_RoomResult_Data, _
                                                                      ByRef guestResult As APIToCMC_Guest_GuestResult_Data) As Boolean

        roomResult = New APIToCMC_Guest_RoomResult_Data
        guestResult = New APIToCMC_Guest_GuestResult_Data

        Dim foundData As Boolean = False
        For ss = 0 To apiGuestRoomResultList.Length - 1
            For ri = 0 To apiGuestRoomResultList(ss).Count - 1
                If apiGuestRoomResultList(ss)(ri).RoomNumber = searchRoomNumber Then
                    roomResult = apiGuestRoomResultList(ss)(ri)
                    If apiGuestRoomResultList(ss)(ri).Guest.Count <> 0 Then
                        guestResult = apiGuestRoomResultList(ss)(ri).Guest(0)

                    End If
                    foundData = True
                    ' Exit For leaves only the inner room loop, so later lists are still scanned
                    ' and a match there replaces this one.
                    Exit For
                End If
            Next

        Next

        Return foundData

    End Function

    ''' <summary>
    ''' Finds the room and guest whose GuestID equals guestID, checking every guest of every room in
    ''' every list. With no match it returns False and both outputs are new empty objects.
    ''' </summary>
    Friend Function SearchRoomAndGuestFromGuestIDForAPIGeustRoomResult(ByVal clsVariable As ClassGlobalVariable, _
                                                                      ByVal apiGuestRoomResultList() As List(Of APIToCMC_Guest_RoomResult_Data), _
                                                                      ByVal guestID As String, _
                                                                      ByRef roomResult As APIToCMC_Guest_RoomResult_Data, _
                                                                      ByRef guestResult As APIToCMC_Guest_GuestResult_Data) As Boolean


        roomResult = New APIToCMC_Guest_RoomResult_Data
        guestResult = New APIToCMC_Guest_GuestResult_Data

        Dim foundData As Boolean = False
        For ss = 0 To apiGuestRoomResultList.Length - 1
            For ri = 0 To apiGuestRoomResultList(ss).Count - 1
                For gi = 0 To apiGuestRoomResultList(ss)(ri).Guest.Count - 1
                    If apiGuestRoomResultList(ss)(ri).Guest(gi).GuestID = guestID Then
                        roomResult = apiGuestRoomResultList(ss)(ri)
                        guestResult = apiGuestRoomResultList(ss)(ri).Guest(gi)
                        foundData = True
                        ' Exit For ends only the guest loop, so the remaining rooms and lists are
                        ' still checked and the last match found is the one returned.
                        Exit For
                    End If
                Next

            Next

        Next

        Return foundData

    End Function

#End Region

End Module
