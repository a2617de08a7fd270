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

End Module
