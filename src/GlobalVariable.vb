Imports MySql.Data.MySqlClient
Module GlobalVariable
    Friend Const SYNCTYPE_VENDOR As Integer = 1
    ''' <summary>
    ''' These are the values for ClassGlobalVariable.useTimeForMappingShiftType: 0 uses paid time, 1
    ''' uses open time.
    ''' </summary>
    Friend Const USETIMEMAPPINGSHIFT_PAIDTIME As Integer = 0
    Friend Const USETIMEMAPPINGSHIFT_OPENTIME As Integer = 1
    Friend Enum searchGuestType
        RoomNumber = 0
        GuestName = 1
        ArrivalDate = 2
        DepartureDate = 3
    End Enum
    Friend Enum searchARAccountType
        ARNo = 0
        Name = 1
        Telephone = 2
    End Enum
    ''' <summary>
    ''' Order lines with these statuses count as sold.
    ''' </summary>
    Friend Enum orderStatusID
        OrderDone = 1
        KitchenAlreadyReceiveOrder = 2
        KitchenAlreadyServeOrder = 3
    End Enum
    ''' <summary>
    ''' Bill statuses listed for sending. ClosePayed and LineManPaidAsCashier are paid sales;
    ''' RefundSaleVoidPayment (5) is a sale voided later, sent as the sale and then its void. The
    ''' open and advance orders (11, 12, 13) are other receipts, sent only when charged to a room or
    ''' mapped to a dummy room; 12 and 13 are also sent again as voids.
    ''' </summary>
    Friend Enum transactionStatusID
        ClosePayed = 2
        LineManPaidAsCashier = 3
        RefundSaleVoidPayment = 5
        OpenOrder = 11
        OpenAdvanceOrder = 12
        OpenOrderCanServeAdvanceOrder = 13
    End Enum
    Friend Enum transactionType
        GlobalPOSVoidBill = 9
    End Enum
    Friend Enum paymentType
        NonCashLimitAccount = 1130
    End Enum

End Module
