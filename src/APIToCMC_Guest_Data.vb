' Shapes the JSON for the guest search: a request carrying a date, a time and search parameters,
' and a response holding status fields and a room list with each room's guests. The serializer
' fills these objects by matching public field names, so renaming a field changes the JSON it
' reads or writes.
#Region "Request"
Class APIToCMC_Guest_Request_Data
    Public transactionDate As String
    Public transactionTime As String
    Public params As List(Of APIToCMC_Guest_SearchParam_Data)
End Class

Class APIToCMC_Guest_SearchParam_Data
    Public field As String
    Public value As String
    Public status As String
End Class

#End Region

#Region "Reponse"

Class APIToCMC_Guest_Reponse_Data
    Public HttpTransactionDate As String
    Public HttpStatusCode As String
    Public HttpStatusMessage As String
    Public HttpStatusDescription As String

    Public Result As List(Of APIToCMC_Guest_RoomResult_Data)
End Class

Class APIToCMC_Guest_RoomResult_Data
    Public RoomNumber As String
    Public RoomType As String
    Public RoomName As String
    Public ReservationNumber As String
    Public Reference As String
    Public GuestStatus As String

    ''' <summary>
    ''' All guests in the room. The room-number lookup takes only the first entry, and a room with
    ''' none yields an empty guest object.
    ''' </summary>
    Public Guest As List(Of APIToCMC_Guest_GuestResult_Data)
End Class

Class APIToCMC_Guest_GuestResult_Data
    Public GuestID As String
    Public GustNo As String
    Public foloNumber As String
    Public Title As String
    Public FirstName As String
    Public LastName As String
    Public Arrival As String
    Public Departure As String
    Public Pax As String
    Public GuestMaster As String
    Public SharedID As String
    Public GuestVIP As String
    Public SpecialService As String
    Public Remark As String
End Class

#End Region
