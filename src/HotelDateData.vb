''' <summary>
''' Reply shape for the hotel-date call; only the HotelDate text of the first Result entry is read.
''' </summary>
Class APIToCMC_HotelDate_Reponse_Data
    Public HttpTransactionDate As String
    Public HttpStatusCode As String
    Public HttpStatusMessage As String
    Public HttpStatusDescription As String

    Public Result As List(Of APIToCMC_Hotel_Data)
End Class

Class APIToCMC_Hotel_Data
    Public HotelDate As String
End Class
