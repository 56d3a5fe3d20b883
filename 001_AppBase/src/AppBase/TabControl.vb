' Keeps an ordered list of tab headers, lays them out across the top of a client rectangle and
' paints them above a frame. Setting ClientRect or ActiveTab runs RecalcPageInfo, which recomputes
' each tab's rectangle and edge flags and then invalidates the owner control. CalcHitTest and the
' drawing methods read those precomputed rectangles. _Next and _Prev cycle the active tab with
' wraparound, and each change of active tab raises TabChanged with the old and new tab.
Namespace AppBase
Partial Public Class TabControl
    ''' <summary>
    ''' Holds TabPageInfo objects in display order; the index sets both layout position and
    ''' next/previous order.
    ''' </summary>
    Protected tabs As ArrayList
    Protected rect As Rectangle
    Protected _activeTab As TabPageInfo
    ''' <summary>
    ''' Control repainted after every relayout; when it is Nothing, no invalidation happens.
    ''' </summary>
    Protected ownerContainer As Control
    Public Event TabChanged(ByVal tpiOld As TabPageInfo, ByVal tpiNew As TabPageInfo)

    Friend Sub New(ByVal container As Control)
        Me.ownerContainer = container
        Me.tabs = New ArrayList()
        Me.rect = New Rectangle()
        Me.ActiveTab = Nothing
    End Sub

    Friend Sub AddTab(ByVal tabName As String)
        ' The page starts with only its name; RecalcPageInfo sets its rectangle later.
        Dim tp As Object = New TabPageInfo()
        tp.tabName = tabName
        Me.tabs.Add(tp)
        ' ActiveTab is pointed at the first tab on every add, so the first tab added becomes
        ' active; the setter acts only when the value differs from the current one.
        Me.ActiveTab = DirectCast(Me.tabs(0), TabPageInfo)
    End Sub

    ''' <summary>
    ''' Returns the first tab whose rectangle contains pt, or Nothing. Hidden edges are trimmed by 3
    ''' pixels so the overlap belongs to the active tab: with tab 0 at 2..52 and active tab 1
    ''' starting at 50, tab 0 keeps only 2..49, so x = 50 hits tab 1.
    ''' </summary>
    Friend Function CalcHitTest(ByVal pt As Point) As TabPageInfo
        Dim tp As TabPageInfo
        Dim rectTab As Rectangle
        For Each tp In Me.tabs
            rectTab = tp.tabRect
            If Not (tp.canDrawLeftEdge) Then
                rectTab.X += 3
                rectTab.Width -= 3
            End If

            If Not (tp.canDrawRightEdge) Then
                rectTab.Width -= 3
            End If

            If (rectTab.Contains(pt)) Then
                Return tp
            End If
        Next tp
        Return Nothing

    End Function

    ''' <summary>
    ''' Draws one header from its precomputed tabRect: a left line with a rounded corner, a two-tone
    ''' right edge, a top line, and the name centred 3 pixels inside. Edges cleared by
    ''' RecalcPageInfo are skipped so neighbours do not draw over the active tab.
    ''' </summary>
    Friend Sub DrawTab(ByVal g As Graphics, ByVal tp As TabPageInfo, ByVal forePen As Pen, ByVal backPen As Pen)


        If (tp.canDrawLeftEdge) Then
            g.DrawLine(forePen, New Point(tp.tabRect.Left, tp.tabRect.Bottom), New Point(tp.tabRect.Left, tp.tabRect.Top + 4))
            ' A quarter arc of a 6x6 box, from 180 to 270 degrees, forms the upper-left corner.
            g.DrawArc(forePen, tp.tabRect.Left, tp.tabRect.Top, 6, 6, 180, 90)
        End If

        If tp.canDrawRightEdge Then
            g.DrawLine(SystemPens.ControlDark, New Point(tp.tabRect.Right - 2, tp.tabRect.Bottom), New Point(tp.tabRect.Right - 2, tp.tabRect.Top + 2))
            g.DrawLine(SystemPens.WindowFrame, New Point(tp.tabRect.Right - 1, tp.tabRect.Bottom), New Point(tp.tabRect.Right - 1, tp.tabRect.Top + 3))
            g.DrawLine(SystemPens.WindowFrame, New Point(tp.tabRect.Right - 2, tp.tabRect.Top + 1), New Point(tp.tabRect.Right - 1, tp.tabRect.Top + 2))
        End If

        g.DrawLine(forePen, New Point(tp.tabRect.Left + 2, tp.tabRect.Top), New Point(tp.tabRect.Right - 3, tp.tabRect.Top))

        Dim sf As Object = New StringFormat()
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center

        Dim rect As New RectangleF(tp.tabRect.X, tp.tabRect.Y, tp.tabRect.Width, tp.tabRect.Height)
        Dim fnt As New Font("Arial", 8)
        g.DrawString(tp.tabName, fnt, Brushes.Black, RectangleF.Inflate(rect, -3, -3), sf)
        fnt.Dispose()
        sf.Dispose()


    End Sub

    Friend Sub DrawTabs(ByVal g As Graphics, ByVal forePen As Pen, ByVal backPen As Pen)
        Dim tp As TabPageInfo
        For Each tp In Me.tabs
            Me.DrawTab(g, tp, forePen, backPen)
        Next tp

        Dim rect As Rectangle = Rectangle.Inflate(Me.rect, -1, -1)

        ' These lines read ActiveTab's rectangle, so ActiveTab must be set whenever tabs exist.
        If (Me.tabs.Count > 0) Then
            ' The baseline runs on each side of the active tab but not under it, so the active
            ' header looks joined to the page below.
            g.DrawLine(forePen, New Point(rect.Left, Me.ActiveTab.tabRect.Bottom), New Point(Me.ActiveTab.tabRect.Left, Me.ActiveTab.tabRect.Bottom))
            g.DrawLine(forePen, New Point(Me.ActiveTab.tabRect.Right, Me.ActiveTab.tabRect.Bottom), New Point(rect.Right - 1, Me.ActiveTab.tabRect.Bottom))

            g.DrawLine(forePen, New Point(rect.Left, Me.ActiveTab.tabRect.Bottom), New Point(rect.Left, rect.Bottom - 1))
            ' The bottom and right sides use backPen, shading the lower-right of the frame.
            g.DrawLine(backPen, New Point(rect.Left + 1, rect.Bottom - 1), New Point(rect.Right - 1, rect.Bottom - 1))
            g.DrawLine(backPen, New Point(rect.Right - 1, Me.ActiveTab.tabRect.Bottom + 1), New Point(rect.Right - 1, rect.Bottom - 1))
        End If

    End Sub

    Friend Sub Draw(ByVal g As Graphics)
        Me.DrawTabs(g, SystemPens.ControlDarkDark, SystemPens.WindowFrame)
    End Sub

    Friend Sub _Next()
        If ((Me.tabs.Count < 2) Or Me.ActiveTab Is Nothing) Then
            Return
        End If

        Dim idx As Integer = Me.tabs.IndexOf(Me.ActiveTab)
        ' Wraps to the start: with 3 tabs, index 2 becomes 0.
        idx = (idx + 1) Mod Me.tabs.Count
        Me.ActiveTab = DirectCast(Me.tabs(idx), TabPageInfo)
    End Sub

    Friend Sub _Prev()
        If ((Me.tabs.Count < 2) Or Me.ActiveTab Is Nothing) Then
            Return
        End If

        Dim idx As Integer = Me.tabs.IndexOf(Me.ActiveTab)
        ' Adding Count keeps the value non-negative before Mod: with 3 tabs, index 0 gives (3 + 0
        ' - 1) Mod 3 = 2.
        idx = (Me.tabs.Count + idx - 1) Mod Me.tabs.Count
        Me.ActiveTab = DirectCast(Me.tabs(idx), TabPageInfo)
    End Sub

    Protected Sub DoTabChanged(ByVal tpiOld As TabPageInfo, ByVal tpiNew As TabPageInfo)
        RaiseEvent TabChanged(tpiOld, tpiNew)
    End Sub

    Friend Property ClientRect() As Rectangle
        Get
            Return Me.rect
        End Get
        Set(ByVal Value As Rectangle)
            ' Relayout and repaint happen only when the rectangle actually changes.
            If Not (Me.rect.Equals(Value)) Then
                Me.rect = Value
                Me.RecalcPageInfo()
            End If
        End Set
    End Property


    Friend Property ActiveTab() As TabPageInfo
        Get
            Return Me._activeTab
        End Get
        Set(ByVal Value As TabPageInfo)

            On Error Resume Next
            ' The old tab is deactivated and the new one activated, then the layout is recomputed
            ' before TabChanged fires, so handlers see updated rectangles.
            If Not (Me._activeTab.Equals(Value)) Then

                If Not (Me._activeTab Is Nothing) Then _
                    Me._activeTab.active = False

                Dim tpiOld As TabPageInfo = Me._activeTab
                _activeTab = Value

                If Not (Me._activeTab Is Nothing) Then _
                    Me._activeTab.active = True


                Me.RecalcPageInfo()

                Me.DoTabChanged(tpiOld, Me._activeTab)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Lays the tab headers side by side at the top of the client rectangle; the active one stands
    ''' two pixels higher and wider, and its neighbours hide the edge next to it.
    ''' </summary>
    Protected Sub RecalcPageInfo()
        Dim tp As TabPageInfo
        Dim x As Integer = Me.rect.Left + 2
        Dim fnt As New Font("Arial", 8)
        Dim height As Integer = fnt.Height + 6
        ' Index of the active tab, or -1 when none; it picks which neighbours hide an edge.
        Dim index As Integer = Me.tabs.IndexOf(Me._activeTab)
        Dim width As Integer
        Dim i As Integer

        For i = 0 To Me.tabs.Count - 1
            tp = DirectCast(Me.tabs(i), TabPageInfo)
            width = TextRenderer.MeasureText(tp.tabName, fnt).Width + 12
            tp.active = tp Is Me._activeTab
            If tp.active Then
                ' The active tab starts 2 pixels further left, is 4 wider and 2 taller, and sits 2
                ' higher, so it overlaps its neighbours.
                tp.tabRect = New Rectangle(x - 2, Me.rect.Top, width + 4, height + 2)
            Else
                tp.tabRect = New Rectangle(x, Me.rect.Top + 2, width, height)
            End If
            ' With the active tab at index 1, tab 2 hides its left edge and tab 0 its right edge,
            ' since those sides lie under the active tab's overlap.
            tp.canDrawLeftEdge = tp.active OrElse i <> index + 1
            tp.canDrawRightEdge = tp.active OrElse i <> index - 1
            ' x advances by the unenlarged width, so the active tab's extra pixels do not shift
            ' later tabs.
            x += width
        Next
        fnt.Dispose()
        If Not Me.ownerContainer Is Nothing Then Me.ownerContainer.Invalidate()
    End Sub

    Friend ReadOnly Property MinSize() As Size
        Get
            If Me.tabs.Count = 0 Then
                Return New Size(0, 0)
            End If

            Dim tpFirst As TabPageInfo = DirectCast(Me.tabs(0), TabPageInfo)
            Dim tpLast As TabPageInfo = DirectCast(Me.tabs(Me.tabs.Count - 1), TabPageInfo)

            ' Width spans from the first header's left edge to the last header's right edge;
            ' height is the first header's, 2 pixels more when it is active.
            Return New Size(tpLast.tabRect.Right - tpFirst.tabRect.Left, tpFirst.tabRect.Height)
        End Get
    End Property

End Class
End Namespace
