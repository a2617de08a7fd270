''' <summary>
''' Holds shared state: a database utility, MySQL connections, CMC API address and credentials, PMS
''' format strings, a display-language table and behaviour flags. The usage stock export form reads
''' POSDBUtil and POSConn from the instance it is given.
''' </summary>
Friend Class ClassGlobalVariable
    Friend POSDBUtil As POSMySQL.POSControl.CDBUtil
    Friend POSConn As MySql.Data.MySqlClient.MySqlConnection
    Friend POSConn_Commanche As MySql.Data.MySqlClient.MySqlConnection = Nothing
    Friend POSConn_AR As MySql.Data.MySqlClient.MySqlConnection = Nothing
    Friend CMCAPI_URL As String
    Public CMCAPI_Token As String
    Public CMCAPI_ApplicationID As String

    Friend stringFormat_PMS_Amount As String
    Friend stringFormat_PMS_Price As String
    Friend stringFormat_PMS_Date As String
    Friend stringFormat_PMS_Time As String

    Friend dtDisplayLang As DataTable

    Friend isSendSaleDataViaAPI As Boolean
    Friend useTimeForMappingShiftType As Integer

    Friend isCheckSaleDateAndHotelDate As Boolean
    Friend isSendVoidTransaction As Boolean
    Friend isExportDataToAR As Boolean = False
End Class
