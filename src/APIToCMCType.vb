''' <summary>
''' Holds the integer IDs that select each API call, plus HTTP status codes kept as strings because
''' reply codes are compared as text.
''' </summary>
Class APIToCMCType
#Region "Const for Function CMC API"
    Public Const CMCAPI_HOTELDATE As Integer = 1
    Public Const CMCAPI_GUEST As Integer = 2
    Public Const CMCAPI_POSTSALE As Integer = 3

    '#Send API return Result Message
    Public Const RESULT_MESSAGE_OK As String = "200"
    Public Const RESULT_MESSAGE_ERROR As String = "400"
    Public Const RESULT_MESSAGE_UNAUTHORIZE As String = "403"
    Public Const RESULT_MESSAGE_NOTFOUND As String = "404"
    Public Const RESULT_MESSAGE_INTERNALERROR As String = "500"

#End Region


End Class
