' Pairs a color with the name shown for it as a single list item.
Namespace AppBase
 Public Class ColorListBoxItem 
    Public Color As Color
    Public Name As String

    Friend Sub New(ByVal itemColor As Color, ByVal colorName As String)
        Me.Color = itemColor
        Me.Name = colorName
    End Sub

End Class
End Namespace
