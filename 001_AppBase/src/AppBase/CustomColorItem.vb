' Holds a color and a rectangle, starting as white and an empty rectangle.
Namespace AppBase
Public Class CustomColorItem
    Public Color As Color
    Public Rect As Rectangle

    Friend Sub New()
        Me.Color = Color.White
        Me.Rect = New Rectangle()
    End Sub

End Class
End Namespace
