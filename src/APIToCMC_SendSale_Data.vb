''' <summary>
''' Defines the shapes of a send-sale request and its response. A request carries a transaction
''' date, time, user and source, plus a list of sale entries. Each sale entry holds outlet, shift,
''' check and folio identifiers, and two independent lists: folio postings and detail lines. Those
''' lines are built by shared factory methods that turn decimal amounts into text using the price
''' format string from ClassGlobalVariable. The response holds HTTP status text and an untyped
''' result list.
''' </summary>
Class APIToCMC_SendSale_Request_Data
    Public transactionDate As String
    Public transactionTime As String
    Public transactionUser As String
    Public transactionSource As String
    ''' <summary>
    ''' No constructor creates this list, so it stays Nothing until the caller assigns one, unlike
    ''' the lists inside each sale entry.
    ''' </summary>
    Public params As List(Of APIToCMC_SendSale_SaleInfo_Data)
End Class

''' <summary>
''' One entry per sale. The constructor creates both lists, so a request with no lines serializes
''' empty arrays rather than null.
''' </summary>
Class APIToCMC_SendSale_SaleInfo_Data
    Public outletcode As String
    Public shiftcode As String
    Public checkNo As String
    Public reference As String
    Public folioNumber As String
    Public remark As String

    ''' <summary>
    ''' Nothing here links a posting in postFolio to a line in postInfdetail by position or key;
    ''' each list is filled on its own.
    ''' </summary>
    Public postFolio As List(Of APIToCMC_SendSale_PostFolio_Data)
    Public postInfdetail As List(Of APIToCMC_SendSale_PostInfDetail_Data)

    Sub New()
        postFolio = New List(Of APIToCMC_SendSale_PostFolio_Data)
        postInfdetail = New List(Of APIToCMC_SendSale_PostInfDetail_Data)
    End Sub

End Class

Class APIToCMC_SendSale_PostFolio_Data
    Public roomNumber As String
    Public guestNo As String
    Public tranCode As String
    Public description As String
    Public billRemark As String
    Public paymentRemark As String
    Public paymentFlag As String
    ''' <summary>
    ''' These four amounts are strings. When filled through NewPostFolioTran they are already
    ''' formatted, but assigning them directly skips that formatting.
    ''' </summary>
    Public amount As String
    Public tax As String
    Public additionalTax As String
    Public service As String
    ''' <summary>
    ''' Amounts are sent as text in the stringFormat_PMS_Price format. For example, with "0.00",
    ''' 12.5 becomes "12.50". Format follows the current culture, so the decimal separator depends
    ''' on machine settings.
    ''' </summary>
    Public Shared Function NewPostFolioTran(ByVal clsVariable As ClassGlobalVariable, ByVal roomNo As String, ByVal guestNo As String, ByVal tranCode As String, ByVal description As String, _
                                            ByVal billRemark As String, ByVal paymentRemark As String, ByVal paymentFlag As String, _
                                            ByVal amount As Decimal, ByVal vat As Decimal, ByVal addtionalVAT As Decimal, ByVal service As Decimal) _
                                            As APIToCMC_SendSale_PostFolio_Data

        ' Text arguments are copied as given, with no trimming or checks, so a Nothing argument
        ' stays Nothing in the result.
        Dim newPostFolioData As New APIToCMC_SendSale_PostFolio_Data
        newPostFolioData.roomNumber = roomNo
        newPostFolioData.guestNo = guestNo
        newPostFolioData.tranCode = tranCode
        newPostFolioData.description = description
        newPostFolioData.billRemark = billRemark
        newPostFolioData.paymentRemark = paymentRemark
        newPostFolioData.paymentFlag = paymentFlag
        ' clsVariable must not be Nothing, because reading stringFormat_PMS_Price from it would
        ' throw. Negative values keep their sign, so -3 with "0.00" becomes "-3.00".
        newPostFolioData.amount = Format(amount, clsVariable.stringFormat_PMS_Price)
        newPostFolioData.tax = Format(vat, clsVariable.stringFormat_PMS_Price)
        newPostFolioData.additionalTax = Format(addtionalVAT, clsVariable.stringFormat_PMS_Price)
        newPostFolioData.service = Format(service, clsVariable.stringFormat_PMS_Price)

        Return newPostFolioData
    End Function
End Class

Class APIToCMC_SendSale_PostInfDetail_Data
    ''' <summary>
    ''' The factory copies the major and minor arguments straight into these fields.
    ''' </summary>
    Public majorgroup As String 'tbLinkToComancheDetail.LinkMajor
    Public minorgroup As String 'tbLinkToComancheDetail.LinkMinor
    Public tranCode As String
    Public description As String
    Public totalAmount As String
    Public serviceAmount As String
    Public vatAmount As String
    Public discountAmount As String
    Public exciseAmount As String
    ''' <summary>
    ''' The acc fields are strings chosen by the caller, so their format can differ from the
    ''' formatted amount fields above. The field name keeps its spelling as accToalAmount.
    ''' </summary>
    Public accToalAmount As String
    Public accDiscountAmount As String
    Public accServAmount As String
    Public accVatAmount As String
    Public accExciseAmount As String
    Public status As String
    Public offline As String

    ''' <summary>
    ''' The first five amounts are formatted like the folio amounts. The acc fields are passed
    ''' through unchanged as given.
    ''' </summary>
    Public Shared Function NewPostInfDetail(ByVal clsVariable As ClassGlobalVariable, ByVal major As String, ByVal minor As String, ByVal tranCode As String, ByVal description As String, _
                                            ByVal totalAmount As Decimal, ByVal serviceAmount As Decimal, ByVal vatAmount As Decimal, ByVal discountAmount As Decimal, ByVal exciseAmount As Decimal, _
                                            ByVal accountTotalAmount As String, ByVal accountDiscountAmount As String, ByVal accountServAmount As String, ByVal accountVATAmount As String, ByVal accountExiseAmount As String, _
                                            ByVal status As String, ByVal offLine As String) As APIToCMC_SendSale_PostInfDetail_Data
        ' The five decimal amounts come before the five acc strings, in the same order. Swapping
        ' two parameters of the same type, such as discount and excise, still compiles and
        ' silently posts the wrong values.
        Dim newPostInfDetailData As New APIToCMC_SendSale_PostInfDetail_Data
        newPostInfDetailData.majorgroup = major
        newPostInfDetailData.minorgroup = minor
        newPostInfDetailData.tranCode = tranCode
        newPostInfDetailData.description = description
        ' Formatting rounds to the pattern. With "0.00", a total of 100.456 becomes "100.46".
        newPostInfDetailData.totalAmount = Format(totalAmount, clsVariable.stringFormat_PMS_Price)
        newPostInfDetailData.serviceAmount = Format(serviceAmount, clsVariable.stringFormat_PMS_Price)
        newPostInfDetailData.vatAmount = Format(vatAmount, clsVariable.stringFormat_PMS_Price)
        newPostInfDetailData.discountAmount = Format(discountAmount, clsVariable.stringFormat_PMS_Price)
        newPostInfDetailData.exciseAmount = Format(exciseAmount, clsVariable.stringFormat_PMS_Price)
        newPostInfDetailData.accToalAmount = accountTotalAmount
        newPostInfDetailData.accDiscountAmount = accountDiscountAmount
        newPostInfDetailData.accServAmount = accountServAmount
        newPostInfDetailData.accVatAmount = accountVATAmount
        newPostInfDetailData.accExciseAmount = accountExiseAmount
        ' Status and offline are copied unchanged, and no value for them is enforced here.
        newPostInfDetailData.status = status
        newPostInfDetailData.offline = offLine

        Return newPostInfDetailData
    End Function
End Class

''' <summary>
''' Only the status fields are checked after posting; Result is never read.
''' </summary>
Class APIToCMC_SendSale_Reponse_Data
    Public HttpTransactionDate As String
    ''' <summary>
    ''' The status code is held as text, so checking it against a numeric code needs a conversion or
    ''' a string comparison.
    ''' </summary>
    Public HttpStatusCode As String
    Public HttpStatusMessage As String
    Public HttpStatusDescription As String

    ''' <summary>
    ''' Result is typed as a list of Object, so its entries have no fixed shape in this code.
    ''' </summary>
    Public Result As List(Of Object)
End Class
