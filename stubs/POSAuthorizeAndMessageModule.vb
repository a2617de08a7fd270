' Stand-in for the point-of-sale program's library POSAuthorizeAndMessageModule: its message
' dialog, a small modal form with the icon, the message and an OK button, disposed when it closes.
Namespace POSAuthorizeAndMessageModule
    Public Class POSFrontAuthorizeAndMessage
        Public Shared Sub MessageDialog(ByVal message As String, ByVal title As String, ByVal icon As MessageBoxIcon)
            Using dialog As New Form()
                dialog.Text = title
                dialog.FormBorderStyle = FormBorderStyle.FixedDialog
                dialog.StartPosition = FormStartPosition.CenterScreen
                dialog.MinimizeBox = False
                dialog.MaximizeBox = False
                dialog.ShowInTaskbar = False
                dialog.ClientSize = New Size(420, 150)
                Dim picture As New PictureBox With {.Location = New Point(16, 20), .Size = New Size(32, 32)}
                Select Case icon
                    Case MessageBoxIcon.Exclamation
                        picture.Image = SystemIcons.Exclamation.ToBitmap()
                    Case MessageBoxIcon.Information
                        picture.Image = SystemIcons.Information.ToBitmap()
                    Case MessageBoxIcon.Error
                        picture.Image = SystemIcons.Error.ToBitmap()
                    Case MessageBoxIcon.Question
                        picture.Image = SystemIcons.Question.ToBitmap()
                End Select
                Dim text As New Label With {.Name = "lblMessage", .Text = message, .Location = New Point(60, 20), .Size = New Size(344, 80)}
                Dim ok As New Button With {.Name = "btnOK", .Text = "OK", .DialogResult = DialogResult.OK,
                                           .Location = New Point(170, 110), .Size = New Size(80, 28)}
                dialog.Controls.AddRange({picture, text, ok})
                dialog.AcceptButton = ok
                dialog.ShowDialog()
            End Using
        End Sub
    End Class
End Namespace
