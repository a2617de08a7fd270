' Stand-in for the point-of-sale program's library FrontUtil: the POS's current settings, which the
' POS program sets before it calls the library, and its language texts.
Namespace FrontUtil
    Public Class clsUtilData
        Public Shared POSCurrentDate As Date
        Public Shared POSDBName As String = ""
        Public Shared POSShopID As Integer
        Public Shared StringFormat_Amount As String = "#,##0"
        Public Shared StringFormat_Price As String = "#,##0.00"
        Public Shared StringFormat_Date As String = "dd/MM/yyyy"
        Public Shared StringFormat_Time As String = "HH:mm"
    End Class

    Public Module POSLanguageFunction
        ''' <summary>No language texts are loaded here, so every text is its default.</summary>
        Public Function GetLanguageText(ByVal pageID As Integer, ByVal textID As Integer, ByVal defaultText As String) As String
            Return defaultText
        End Function
    End Module
End Namespace
