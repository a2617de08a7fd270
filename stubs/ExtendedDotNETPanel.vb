' Stand-in for the panel control library ExtendedDotNET.Controls: a Panel that takes the
' properties that the forms' designers set and paints its gradient and border.
Imports System.Drawing.Drawing2D

Namespace ExtendedDotNET.Controls
    Public Enum BorderStyle
        System
        Shadow
    End Enum

    Namespace Panels
        Public Class Panel
            Inherits Global.System.Windows.Forms.Panel

            Public Property Border As Boolean
            Public Property BorderColor As Color
            Public Property BorderWidth As Integer
            Public Property Caption As Boolean
            Public Property CaptionBeginColor As Color
            Public Property CaptionEndColor As Color
            Public Property CaptionGradientDirection As LinearGradientMode
            Public Property CaptionHeight As Integer
            Public Property CaptionText As String
            Public Property CaptionTextAlignment As StringAlignment
            Public Property CaptionTextColor As Color
            Public Property GradientDirection As LinearGradientMode
            Public Property GradientEnd As Color
            Public Property GradientStart As Color
            Public Property IconVisible As Boolean
            Public Property PanelIcon As Image
            Public Property Style As BorderStyle
            Public Property TextAntialias As Boolean

            ''' <summary>
            ''' Paints just the gradient and plain border; Caption, Style and PanelIcon are stored
            ''' but not drawn, unlike the library's panel, which draws its caption bar, icon and
            ''' shadow.
            ''' </summary>
            Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
                If Width <= 0 OrElse Height <= 0 Then Exit Sub
                Using brush As New LinearGradientBrush(ClientRectangle, GradientStart, GradientEnd, GradientDirection)
                    e.Graphics.FillRectangle(brush, ClientRectangle)
                End Using
                If Border AndAlso BorderWidth > 0 Then
                    Using pen As New Pen(BorderColor, BorderWidth)
                        e.Graphics.DrawRectangle(pen, 0, 0, Width - BorderWidth, Height - BorderWidth)
                    End Using
                End If
            End Sub
        End Class
    End Namespace
End Namespace
