' Stand-in for the point-of-sale program's library POSAuthorizeAndMessageModule: its message
' dialog, shown as a plain message box.
Namespace POSAuthorizeAndMessageModule
    Public Class POSFrontAuthorizeAndMessage
        Public Shared Sub MessageDialog(ByVal message As String, ByVal title As String, ByVal icon As MessageBoxIcon)
            MessageBox.Show(message, title, MessageBoxButtons.OK, icon)
        End Sub
    End Class
End Namespace
