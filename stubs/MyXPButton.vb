' Stand-in for the button control library MyXPButton: a plain Button that takes the properties
' that the forms' designers set.
Namespace MyXPButton
    Public Class emunType
        Public Enum BtnShape
            Rectangle
        End Enum

        Public Enum XPStyle
            [Default]
            Flat
        End Enum
    End Class

    Public Class MyXPButton
        Inherits Button

        Public Property AdjustImageLocation As Point
        Public Property BtnShape As emunType.BtnShape
        Public Property ButtonColorA As Color
        Public Property ButtonColorB As Color

        Private _btnStyle As emunType.XPStyle
        Public Property BtnStyle As emunType.XPStyle
            Get
                Return _btnStyle
            End Get
            Set(ByVal value As emunType.XPStyle)
                _btnStyle = value
                FlatStyle = If(value = emunType.XPStyle.Flat, FlatStyle.Flat, FlatStyle.Standard)
            End Set
        End Property
    End Class
End Namespace
