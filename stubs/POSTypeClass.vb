' Stand-in for the point-of-sale program's library POSTypeClass: the bill that a payment belongs to.
Namespace POSTypeClass
    Public Class Data_TransactionDetail
        Public TransactionID As Integer
        Public ComputerID As Integer
    End Class
End Namespace
