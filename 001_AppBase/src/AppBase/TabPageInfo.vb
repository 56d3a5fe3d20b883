' Holds drawing state for one tab: its name, its rectangle, an active flag and whether each edge
' may be drawn, with both edges allowed by default.
Imports System.Windows.Forms

Namespace AppBase

    Public Class TabPageInfo
        Public tabName As String
        Friend tabRect As Drawing.Rectangle
        Friend active As Boolean
        Friend canDrawLeftEdge As Boolean
        Friend canDrawRightEdge As Boolean
        Friend Sub New()
            tabName = ""
            tabRect = New Rectangle
            active = False
            canDrawLeftEdge = True
            canDrawRightEdge = True
        End Sub
    End Class
End Namespace
