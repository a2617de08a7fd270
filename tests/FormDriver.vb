' Drives the library's modal dialogs as a cashier would: while the call that opens a dialog runs,
' a timer on the same thread does the queued steps on the topmost open form, one per tick. A step
' runs through BeginInvoke, so that a message dialog it opens does not stop the timer; each message
' dialog is read into Messages and closed with its OK button.
Public Class FormDriver
    Private ReadOnly steps As New Queue(Of Action(Of Form))
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly failures As New List(Of Exception)
    Private idleTicks As Integer

    Private Function Add(ByVal stepAction As Action(Of Form)) As FormDriver
        steps.Enqueue(stepAction)
        Return Me
    End Function

    Private Shared Function Find(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        Return CType(form.Controls.Find(name, True).Single(), T)
    End Function

    Public Function Type(ByVal name As String, ByVal text As String) As FormDriver
        Return Add(Sub(f) Find(Of TextBox)(f, name).Text = text)
    End Function

    Public Function Click(ByVal name As String) As FormDriver
        Return Add(Sub(f)
                       Dim button As Button = Find(Of Button)(f, name)
                       If Not (button.Visible AndAlso button.Enabled) Then Throw New InvalidOperationException(name & " cannot be clicked")
                       button.PerformClick()
                   End Sub)
    End Function

    Public Function Check(ByVal name As String) As FormDriver
        Return Add(Sub(f) Find(Of RadioButton)(f, name).Checked = True)
    End Function

    Public Function SetDate(ByVal name As String, ByVal value As Date) As FormDriver
        Return Add(Sub(f) Find(Of DateTimePicker)(f, name).Value = value)
    End Function

    Public Function Pick(ByVal row As Integer) As FormDriver
        Return Add(Sub(f) Find(Of ListView)(f, "lvwSearchResult").Items(row).Selected = True)
    End Function

    ''' <summary>Reads a control's text, a picture's size, or with a column the texts of that column of the result list.</summary>
    Public Function Read(ByVal name As String, ByVal into As List(Of String), Optional ByVal column As Integer = -1) As FormDriver
        Return Add(Sub(f)
                       Dim control As Control = Find(Of Control)(f, name)
                       If TypeOf control Is DateTimePicker Then
                           into.Add(CType(control, DateTimePicker).Value.ToString("yyyy-MM-dd"))
                       ElseIf TypeOf control Is PictureBox Then
                           Dim image As Drawing.Image = CType(control, PictureBox).Image
                           into.Add(If(image Is Nothing, "", image.Width & "x" & image.Height))
                       ElseIf column < 0 Then
                           into.Add(control.Text)
                       Else
                           into.AddRange(CType(control, ListView).Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(column).Text))
                       End If
                   End Sub)
    End Function

    Public Function Run(Of T)(ByVal opensDialog As Func(Of T)) As T
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick, AddressOf Tick
            timer.Start()
            Dim result As T = opensDialog()
            If failures.Count > 0 Then Throw New InvalidOperationException("A dialog step failed", failures(0))
            Return result
        End Using
    End Function

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        Dim top As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible)
        If top Is Nothing Then Exit Sub
        Dim message() As Control = top.Controls.Find("lblMessage", False)
        If message.Length > 0 Then
            Messages.Add(message(0).Text)
            top.BeginInvoke(New Action(Sub() Find(Of Button)(top, "btnOK").PerformClick()))
        ElseIf steps.Count > 0 Then
            Dim stepAction As Action(Of Form) = steps.Dequeue()
            top.BeginInvoke(New Action(Sub()
                                           Try
                                               stepAction(top)
                                           Catch ex As Exception
                                               failures.Add(ex)
                                               top.Close()
                                           End Try
                                       End Sub))
        Else
            ' Steps done and the dialog still open: close it rather than hang the test run.
            idleTicks += 1
            If idleTicks > 100 Then
                failures.Add(New TimeoutException(top.Name & " stayed open after the last step"))
                top.Close()
            End If
        End If
    End Sub
End Class
