' Helpers for sending POS sale data to an external hotel system. They append timestamped entries
' to a per-day text log under the application's Log folder, and they check that the POS sale date
' matches the hotel date. The hotel date comes from SQL or from the API, depending on a flag. Date
' mismatches are written to that log, and a localized message goes back through the ByRef
' argument. The remaining functions format dates and times as strings for the hotel system.
Imports POSMySQL.PosMySQL
Imports FrontUtil.POSLanguageFunction
Module LinkComancheUtilModule
    Friend Function WriteDataToLogFile(ByVal logHeader As String, Optional ByVal logDetail As String = "") As Boolean
        Dim invariantCulture As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
        Dim logFolder As String = Application.StartupPath & System.IO.Path.DirectorySeparatorChar & "Log"

        If System.IO.Directory.Exists(logFolder) = False Then
            System.IO.Directory.CreateDirectory(logFolder)
        End If

        ' The day stamp in the file name uses the invariant culture, so each calendar day gets its
        ' own log file whatever the regional settings.
        Dim asDateString As String = Now.ToString("ddMMyyyy", invariantCulture)
        logFolder = "SendDataToCMCLog" & "_" & asDateString & ".txt"
        logFolder = Application.StartupPath & System.IO.Path.DirectorySeparatorChar & "Log" & System.IO.Path.DirectorySeparatorChar & logFolder

        Try
            ' Append creates the file if it is missing, and FileShare.Write lets other writers
            ' hold it open at the same time; any exception makes the function return False instead
            ' of throwing.
            Dim logFileStream As New System.IO.FileStream _
                    (logFolder, System.IO.FileMode.Append, System.IO.FileAccess.Write, System.IO.FileShare.Write)
            Dim logStreamWriter As New System.IO.StreamWriter(logFileStream)
            If Trim(logHeader) <> "" Then
                logStreamWriter.WriteLine(Format(Now, "dd-MM-yyyy HH:mm:ss.fff") & " : " & logHeader)
            End If
            ' The separator line follows any non-empty detail, so whitespace-only detail produces
            ' just the separator.
            If logDetail <> "" Then
                If Trim(logDetail) <> "" Then
                    logStreamWriter.WriteLine(logDetail)
                End If
                logStreamWriter.WriteLine("--------------------------------------------------------------------------------")
            End If
            logStreamWriter.Close()
            logFileStream.Close()
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Friend Function PMSComanche_CheckValidPOSSaleDateAndHotelDate(ByVal clsVariable As ClassGlobalVariable _
                                       , ByVal posSaleDate As Date _
                                       , ByVal forTransID As Integer _
                                       , ByVal forTransComID As Integer _
                                       , ByRef resultText As String) As Boolean
        ' When the check is turned off, every sale date is accepted.
        If clsVariable.isCheckSaleDateAndHotelDate = False Then Return True
        Dim hotelDate As Date
        If clsVariable.isSendSaleDataViaAPI = False Then
            hotelDate = LinkComancheSQL.CMC_GetHotelDate(clsVariable.POSDBUtil, clsVariable.POSConn_Commanche)
        Else
            hotelDate = APICMCModule.CMCAPI_GetHotelDate(clsVariable)
        End If

        ' A hotel date equal to Nothing is treated as unavailable, and the sale date then passes.
        If hotelDate <> Nothing And hotelDate <> posSaleDate Then
            Dim logStr As String = "Invalid SaleDate (" & Format(posSaleDate, "dd/MM/yyyy") & ") and HotelDate (" & Format(hotelDate, "dd/MM/yyyy") & ")"
            ' The transaction is named only when both IDs are positive; the zero passed by callers
            ' leaves it out.
            If forTransID > 0 And forTransComID > 0 Then
                logStr &= " For TransactionID = " & CStr(forTransID) & ", ComputerID = " & CStr(forTransComID)
            End If
            LinkComancheUtilModule.WriteDataToLogFile(logStr, "")

            ' resultText is assigned only on a mismatch and is left untouched otherwise.
            resultText = GetLanguageText(67, 25, "วันที่การขายของ POS ไม่เท่ากับวันที่การขายของระบบ PMS")
            Return False
        End If
        Return True
    End Function

    Friend Function GetStringTimeFormatForSendToComanche(ByVal dTime As DateTime) As String
        ' The 24-hour pattern turns 2:05 PM into "14:05".
        Return Format(dTime, "HH:mm")
    End Function

    Friend Function GetStringDateFormatForSendToComanche(ByVal dDate As DateTime) As String
        Dim invariantCulture As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture

        ' Gives compact digits such as "20240305", unlike the dashed "2024-03-05" used for guest
        ' searches below.
        Return dDate.ToString("yyyyMMdd", invariantCulture)
    End Function

    Friend Function GetStringDateFormatForSearchGuestToComanche(ByVal dDate As DateTime) As String
        Dim invariantCulture As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture

        Return dDate.ToString("yyyy-MM-dd", invariantCulture)
    End Function
End Module
