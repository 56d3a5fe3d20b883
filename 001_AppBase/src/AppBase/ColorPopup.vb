' A popup colour picker control with three pages, chosen through a self-drawn tab strip. The
' Custom page is an 8 by 8 grid of cells drawn straight onto the control. The Web and System pages
' share one owner-drawn ListBox that is refilled on each page switch. Mouse, keyboard and list
' input all end the same way: they store the chosen colour in Color and call OnEnterValue, which
' raises EnterColor. The grid's cell rectangles come from RecalcColorCells, driven by CellSize and
' OnResize. The focused cell lives in FocusedCell, whose setter repaints its own focus frame; the
' first 48 cells hold preset colours and the last 16 can be changed with a colour dialog.
Namespace AppBase
    Partial Public Class ColorPopup
        Inherits System.Windows.Forms.Control

#Region " Variables "

        ''' <summary>
        ''' The single list shared by the Web and System pages; ResetListBox refills it on each page
        ''' switch and hides it on the custom page, and FitListBox places it under the tab headers.
        ''' </summary>
        Protected lbColors As System.Windows.Forms.ListBox
        ''' <summary>
        ''' Self-drawn tab strip created with this control as owner; it draws and hit-tests the
        ''' headers and reports page switches through TabChanged, and its MinSize gives the header
        ''' size used by every layout step below.
        ''' </summary>
        Protected tabControl As TabControl

        ''' <summary>
        ''' Backing field of FocusedCell; it is one of the entries of customColors or Nothing, and
        ''' is changed through the property so the focus frame on screen stays in step with it.
        ''' </summary>
        Protected _focusedCell As CustomColorItem
        ''' <summary>
        ''' Last chosen colour; each selection path writes it before OnEnterValue raises EnterColor
        ''' with it.
        ''' </summary>
        Protected _color As Color
        ''' <summary>
        ''' Cell size for the custom grid after the clamping done in the CellSize setter;
        ''' RecalcColorCells does nothing while it is empty.
        ''' </summary>
        Protected _cellSize As Size

#End Region

#Region "Custom color"

        ''' <summary>
        ''' The 64 cells of the custom page kept row by row, so the cell in row r and column c is at
        ''' index 8 * r + c; indices 0 to 47 get preset colours and 48 to 63 are the editable ones.
        ''' </summary>
        Protected customColors(64 - 1) As CustomColorItem

#End Region

#Region " Events "

        ''' <summary>
        ''' Raised by OnEnterValue with the value of Color whenever a colour is picked from the
        ''' grid, a list or the colour dialog.
        ''' </summary>
        Friend Event EnterColor As EnterColorHandler

#End Region

#Region " Constructor "

        ''' <summary>
        ''' Builds the pages, the list and the grid through InitializeComponent once the base
        ''' control exists.
        ''' </summary>
        Public Sub New()
            MyBase.New()

            InitializeComponent()
        End Sub ' New 

#End Region

#Region " Code "

        ''' <summary>
        ''' Detaches the four handlers attached in InitializeComponent when disposing is True.
        ''' </summary>
        Protected Overloads Sub Dispose(ByVal disposing As Boolean)
            MyBase.Dispose(disposing)
            If disposing Then
                RemoveHandler lbColors.DrawItem, AddressOf OnDrawListBoxItem
                RemoveHandler lbColors.KeyPress, AddressOf OnKeyPressListBox
                RemoveHandler lbColors.Click, AddressOf OnClickListBox
                RemoveHandler tabControl.TabChanged, AddressOf OnTabChanged
            End If
        End Sub

#Region "Custom color"

        ''' <summary>
        ''' Creates all 64 cells, gives the first 48 a preset colour from the table below and puts
        ''' the focus on the first cell.
        ''' </summary>
        Private Sub InitCustomColors()
            Dim ci As Color() = New Color(48 - 1) {Color.FromArgb(255, 255, 255), Color.FromArgb(255, 192, 192), Color.FromArgb(255, 224, 192), Color.FromArgb(255, 255, 192), Color.FromArgb(192, 255, 192), Color.FromArgb(192, 255, 255), Color.FromArgb(192, 192, 255), Color.FromArgb(255, 192, 255), Color.FromArgb(224, 224, 224), Color.FromArgb(255, 128, 128), Color.FromArgb(255, 192, 128), Color.FromArgb(255, 255, 128), Color.FromArgb(128, 255, 128), Color.FromArgb(128, 255, 255), Color.FromArgb(128, 128, 255), Color.FromArgb(255, 128, 255), Color.FromArgb(192, 192, 192), Color.FromArgb(255, 0, 0), Color.FromArgb(255, 128, 0), Color.FromArgb(255, 255, 0), Color.FromArgb(0, 255, 0), Color.FromArgb(0, 255, 255), Color.FromArgb(0, 0, 255), Color.FromArgb(255, 0, 255), _
                Color.FromArgb(128, 128, 128), Color.FromArgb(192, 0, 0), Color.FromArgb(192, 64, 0), Color.FromArgb(192, 192, 0), Color.FromArgb(0, 192, 0), Color.FromArgb(0, 192, 192), Color.FromArgb(0, 0, 192), Color.FromArgb(192, 0, 192), Color.FromArgb(64, 64, 64), Color.FromArgb(128, 0, 0), Color.FromArgb(128, 64, 0), Color.FromArgb(128, 128, 0), Color.FromArgb(0, 128, 0), Color.FromArgb(0, 128, 128), Color.FromArgb(0, 0, 128), Color.FromArgb(128, 0, 128), Color.FromArgb(0, 0, 0), Color.FromArgb(64, 0, 0), Color.FromArgb(128, 64, 64), Color.FromArgb(64, 64, 0), Color.FromArgb(0, 64, 0), Color.FromArgb(0, 64, 64), _
                Color.FromArgb(0, 0, 64), Color.FromArgb(64, 0, 64)}
            Dim y As Integer
            ' x walks columns and y rows, so each cell lands at 8 * y + x; for example x = 2, y =
            ' 1 fills index 10 from table entry 10.
            For x As Integer = 0 To 7
                For y = 0 To 7
                    Me.customColors((8 * y) + x) = New CustomColorItem()

                    ' The table covers six rows (48 entries), so rows 6 and 7, indices 48 to 63,
                    ' get no colour here; these are the cells CalcCustomTabHitTest reports as
                    ' editable.
                    If y < 6 Then
                        Me.customColors((8 * y) + x).Color = ci(8 * y + x)
                    End If
                Next
            Next

            ' Goes through the property so the focus frame is drawn and the arrow keys have a
            ' starting cell.
            FocusedCell = Me.customColors(0)
        End Sub 'InitCustomColors 

#End Region

#End Region

#Region " Drawing "

        ''' <summary>
        ''' The tab strip is drawn first and the grid over it only on the custom page; the Web and
        ''' System pages show the child list box, which paints itself.
        ''' </summary>
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics

            tabControl.Draw(g)

            If Me.IsCustomTab Then
                DrawCustomTab(g)
            End If
        End Sub 'OnPaint 

        ''' <summary>
        ''' Fills the whole client area with the system control colour, the same colour the
        ''' FocusedCell setter paints over an old focus frame with.
        ''' </summary>
        Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics

            g.FillRectangle(SystemBrushes.Control, Me.ClientRectangle)
        End Sub ' OnPaintBackground 

#End Region

#Region " MouseMessages "

        ''' <summary>
        ''' A left press on a tab header switches the page; anywhere else on the custom page it goes
        ''' to InCustomPageDown, which starts the drag that OnMouseMove and OnMouseUp continue.
        ''' </summary>
        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)

            If (e.Button And MouseButtons.Left) = 0 Then
                ' only left button matter
                Return
            End If
            Dim mouse As Object = New Point(e.X, e.Y)
            ' CalcHitTest gives the header under the point, or Nothing when the point is not on a
            ' header.
            Dim tpi As TabPageInfo = tabControl.CalcHitTest(CType(mouse, Point))
            If tpi IsNot Nothing Then
                tabControl.ActiveTab = tpi
            Else
                If IsCustomTab Then
                    ' The second argument is always True here, since presses without the left
                    ' button returned above.
                    InCustomPageDown(CType(mouse, Point), (e.Button And MouseButtons.Left) <> 0)
                End If
            End If
        End Sub


        ''' <summary>
        ''' Focuses the cell under a left press and captures the mouse so OnMouseMove keeps tracking
        ''' it; a press between cells sets FocusedCell to Nothing and skips the capture.
        ''' </summary>
        Protected Overridable Sub InCustomPageDown(ByVal mouse As Point, ByVal leftClick As Boolean)
            Dim editable As Boolean = False

            ' In custom tab
            Dim ci As CustomColorItem = CalcCustomTabHitTest(mouse, editable)
            If leftClick Then
                FocusedCell = ci
            End If
            If ci Is Nothing Then
                Return
            End If

            ' OnMouseMove does nothing without capture, so this is what turns the press into a
            ' drag.
            Capture = leftClick
        End Sub

        ''' <summary>
        ''' While the left button is held after a press on a cell, the focus follows the pointer
        ''' from cell to cell.
        ''' </summary>
        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)

            If Not Capture Then
                Return
            End If

            If (e.Button And MouseButtons.Left) = 0 Then
                Return
            End If

            If Not IsCustomTab Then
                Return
            End If

            ' Points inside the header block (the top-left rectangle of the tab strip's MinSize)
            ' are ignored, so dragging over the tabs leaves the focus where it is.
            If New Rectangle(tabControl.ClientRect.Left, tabControl.ClientRect.Top, tabControl.MinSize.Width, tabControl.MinSize.Height).Contains(New Point(e.X, e.Y)) Then
                Return
            End If

            Dim editable As Boolean = False

            ' In custom tab
            Dim ci As CustomColorItem = CalcCustomTabHitTest(New Point(e.X, e.Y), editable)

            ' ci is Nothing between cells, so dragging over a gap removes the focus until the
            ' pointer reaches another cell.
            If (e.Button And MouseButtons.Left) <> 0 Then
                ' user drag the focus
                FocusedCell = ci
            End If
        End Sub ' OnMouseMove 

        ''' <summary>
        ''' Ends the drag and acts on the cell under the release point: a left release on a preset
        ''' cell picks its colour, a right release on an editable cell opens a colour dialog to
        ''' change that cell.
        ''' </summary>
        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)

            If Not IsCustomTab Then
                Return
            End If

            ' Capture is released on every button release on the custom page, before any dialog
            ' below opens.
            Capture = False

            Dim editable As Boolean = False

            ' In custom tab
            Dim ci As CustomColorItem = Me.CalcCustomTabHitTest(New Point(e.X, e.Y), editable)

            If ci Is Nothing Then
                Return
            End If

            ' editable is True only for indices 48 to 63; a left release on those cells changes
            ' nothing here, and a right release on a preset cell is ignored.
            If Not editable Then
                If (e.Button And MouseButtons.Left) <> 0 Then
                    ' The picked colour is the one of the cell under the release point, which
                    ' then takes the focus.
                    Me.Color = ci.Color
                    FocusedCell = ci
                    OnEnterValue()
                End If
            Else
                If (e.Button And MouseButtons.Right) <> 0 Then
                    ' FullOpen shows the custom colour part of the dialog at once; the dialog
                    ' starts from the cell's current colour, and only OK writes the new colour
                    ' into both the cell and Color before raising EnterColor.
                    Dim dlg = New ColorDialog()
                    dlg.FullOpen = True
                    FocusedCell = ci
                    dlg.Color = Me.FocusedCell.Color
                    If dlg.ShowDialog() = DialogResult.OK Then
                        FocusedCell.Color = dlg.Color
                        Me.Color = dlg.Color
                        OnEnterValue()
                    End If
                End If
            End If
        End Sub ' OnMouseUp 


        ''' <summary>
        ''' Keeps the tab strip covering the client area and redoes the grid and list layout; the
        ''' guard skips this while tabControl is still Nothing, before InitializeComponent has
        ''' created it.
        ''' </summary>
        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)

            If tabControl IsNot Nothing Then
                tabControl.ClientRect = Me.ClientRectangle
                ' RecalcColorCells may set Size, which brings this handler back; on that second
                ' pass the size already matches, so no further resize happens.
                Me.RecalcColorCells()
                FitListBox()
            End If
        End Sub ' OnResize 

        ''' <summary>
        ''' Places the list below the header band, 2 pixels in from each side and 1 pixel above the
        ''' bottom edge.
        ''' </summary>
        Protected Sub FitListBox()
            Const gap As Integer = 2
            ' Height kept free above the list: header height plus 7 gaps of 2 plus 2, so with a
            ' header height of 20 this is 36 pixels.
            Dim tcHeight As Integer = tabControl.MinSize.Height + gap * 7 + 2
            lbColors.Size = New Size(Me.ClientRectangle.Width - (2 * 2), Me.ClientRectangle.Height - tcHeight)
            ' The list height was just set to client height minus tcHeight, so this test reduces
            ' to ItemHeight < 10; with the ItemHeight of 16 set in InitializeComponent the list
            ' keeps its height.
            If Me.ClientRectangle.Height - lbColors.Size.Height - lbColors.ItemHeight > tcHeight - 10 Then
                lbColors.Size = New Size(lbColors.Size.Width, lbColors.Size.Height + lbColors.ItemHeight)
            End If
            ' Anchored to the bottom, so any height change moves the list's top edge rather than
            ' its bottom.
            lbColors.Location = New Point(2, Me.ClientRectangle.Bottom - 1 - lbColors.Size.Height)
        End Sub

#End Region

#Region " Keyboard messages "

        ''' <summary>
        ''' Tab and Shift+Tab cycle the pages, Escape calls OnExit, and on the custom page Enter
        ''' picks the focused cell and the arrows move the focus.
        ''' </summary>
        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            ' force handled
            e.Handled = True

            If e.KeyCode = Keys.Tab Then
                ' Shift chooses _Prev over _Next.
                If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                    tabControl._Prev()
                Else
                    tabControl._Next()
                End If
            ElseIf e.KeyCode = Keys.Escape Then
                ' OnExit is an overridable hook that does nothing in this class.
                OnExit()
            ElseIf e.KeyCode = Keys.Enter And IsCustomTab Then
                ' Enter select and exit
                If Not FocusedCell Is Nothing Then
                    Me.Color = FocusedCell.Color
                    OnEnterValue()
                End If
            Else
                ' Enter on the Web or System page also ends up here and returns, still marked
                ' handled.
                If Not Me.IsCustomTab Then
                    Return
                End If

                Dim iStepX As Integer = 0, iStepY As Integer = 0

                Select Case e.KeyCode
                    Case Keys.Left
                        iStepX = -1
                    Case Keys.Right
                        iStepX = 1
                    Case Keys.Up
                        iStepY = -1
                    Case Keys.Down
                        iStepY = 1
                    Case Else
                        ' Only keys other than the arrows on the custom page are left unhandled.
                        e.Handled = False
                End Select
                If iStepX <> 0 Or iStepY <> 0 Then
                    ' A single arrow key makes only one of the two steps non-zero.
                    MoveFocusedCell(iStepX, iStepY)
                End If
            End If
        End Sub ' OnKeyDown 

#End Region

        ''' <summary>
        ''' Draws one grid cell: a sunken 3D border on its rectangle and its colour filled 1 pixel
        ''' inside it.
        ''' </summary>
        Friend Sub DrawCustomCell(ByVal g As Graphics, ByVal ci As CustomColorItem)
            ControlPaint.DrawBorder3D(g, ci.Rect, Border3DStyle.Sunken)
            g.FillRectangle(New SolidBrush(ci.Color), Rectangle.Inflate(ci.Rect, -1, -1))
        End Sub 'DrawCustomCell 

        ''' <summary>
        ''' Draws all 64 cells and then the focus frame 2 pixels outside the focused cell, the same
        ''' rectangle the FocusedCell setter draws and erases.
        ''' </summary>
        Protected Sub DrawCustomTab(ByVal g As Graphics)
            Dim ci As CustomColorItem
            For Each ci In customColors
                DrawCustomCell(g, ci)
            Next

            If FocusedCell IsNot Nothing Then
                ' No frame is drawn for a cell whose rectangle is empty.
                If Not FocusedCell.Rect.IsEmpty Then
                    ControlPaint.DrawFocusRectangle(g, Rectangle.Inflate(FocusedCell.Rect, 2, 2))
                End If
            End If
        End Sub ' DrawCustomTab

        ''' <summary>
        ''' Scans the cells in index order and returns the first whose rectangle holds the point, or
        ''' Nothing when the point falls in a gap or outside the grid.
        ''' </summary>
        Friend Function CalcCustomTabHitTest(ByVal pt As Point, ByRef editable As Boolean) As CustomColorItem
            Dim i As Integer
            Dim ci As CustomColorItem
            For i = 0 To Me.customColors.Length - 1
                ci = Me.customColors(i)
                If ci.Rect.Contains(pt) Then
                    ' editable is written only on a hit; on a miss it keeps the caller's value,
                    ' which every caller here sets to False.
                    editable = (i >= 48)
                    Return ci
                End If
            Next
            Return Nothing
        End Function 'CalcCustomTabHitTest 

        ''' <summary>
        ''' Clears the list, then fills it for the Web or System page and shows it; any other tab
        ''' name, such as Custom, leaves it empty and hidden so the grid shows. The names must match
        ''' those given to AddTab.
        ''' </summary>
        Protected Overridable Sub ResetListBox(ByVal tabName As String)
            lbColors.Items.Clear()

            If tabName = "Web" Then
                ' Each item pairs a colour with the text OnDrawListBoxItem prints beside its
                ' swatch; the order of these calls is the display order.
                lbColors.Items.Add(New ColorListBoxItem(Color.Transparent, "Transparent"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Black, "Black"))
                lbColors.Items.Add(New ColorListBoxItem(Color.DimGray, "DimGray"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Gray, "Gray"))
                lbColors.Items.Add(New ColorListBoxItem(Color.DarkGray, "DarkGray"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Silver, "Silver"))
                lbColors.Items.Add(New ColorListBoxItem(Color.LightGray, "LightGray"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Gainsboro, "Gainsboro"))
                lbColors.Items.Add(New ColorListBoxItem(Color.WhiteSmoke, "WhiteSmoke"))
                lbColors.Items.Add(New ColorListBoxItem(Color.White, "White"))
                lbColors.Items.Add(New ColorListBoxItem(Color.RosyBrown, "RosyBrown"))
                lbColors.Items.Add(New ColorListBoxItem(Color.IndianRed, "IndianRed"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Brown, "Brown"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Firebrick, "Firebrick"))
                lbColors.Items.Add(New ColorListBoxItem(Color.LightCoral, "LightCoral"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Maroon, "Maroon"))
                lbColors.Items.Add(New ColorListBoxItem(Color.DarkRed, "DarkRed"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Red, "Red"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Snow, "Snow"))
                lbColors.Items.Add(New ColorListBoxItem(Color.MistyRose, "MistyRose"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Salmon, "Salmon"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Tomato, "Tomato"))
                lbColors.Items.Add(New ColorListBoxItem(Color.DarkSalmon, "DarkSalmon"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Coral, "Coral"))
                lbColors.Items.Add(New ColorListBoxItem(Color.OrangeRed, "OrangeRed"))
                lbColors.Items.Add(New ColorListBoxItem(Color.LightSalmon, "LightSalmon"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Sienna, "Sienna"))
                lbColors.Items.Add(New ColorListBoxItem(Color.SeaShell, "SeaShell"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Chocolate, "Chocolate"))
                lbColors.Items.Add(New ColorListBoxItem(Color.SaddleBrown, "SaddleBrown"))
                lbColors.Items.Add(New ColorListBoxItem(Color.SandyBrown, "SandyBrown"))
                lbColors.Items.Add(New ColorListBoxItem(Color.PeachPuff, "PeachPuff"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Peru, "Peru"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Linen, "Linen"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Bisque, "Bisque"))
                lbColors.Items.Add(New ColorListBoxItem(Color.DarkOrange, "DarkOrange"))
                lbColors.Items.Add(New ColorListBoxItem(Color.BurlyWood, "BurlyWood"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Tan, "Tan"))
                lbColors.Items.Add(New ColorListBoxItem(Color.AntiqueWhite, "AntiqueWhite"))
                lbColors.Items.Add(New ColorListBoxItem(Color.NavajoWhite, "NavajoWhite"))
                lbColors.Items.Add(New ColorListBoxItem(Color.BlanchedAlmond, "BlanchedAlmond"))
                lbColors.Items.Add(New ColorListBoxItem(Color.PapayaWhip, "PapayaWhip"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Moccasin, "Moccasin"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Orange, "Orange"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Wheat, "Wheat"))
                lbColors.Items.Add(New ColorListBoxItem(Color.OldLace, "OldLace"))
                lbColors.Items.Add(New ColorListBoxItem(Color.FloralWhite, "FloralWhite"))
                lbColors.Items.Add(New ColorListBoxItem(Color.DarkGoldenrod, "DarkGoldenrod"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Goldenrod, "Goldenrod"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Cornsilk, "Cornsilk"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Gold, "Gold"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Khaki, "Khaki"))
                lbColors.Items.Add(New ColorListBoxItem(Color.LemonChiffon, "LemonChiffon"))
                lbColors.Items.Add(New ColorListBoxItem(Color.PaleGoldenrod, "PaleGoldenrod"))
                lbColors.Items.Add(New ColorListBoxItem(Color.DarkKhaki, "DarkKhaki"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Beige, "Beige"))
                lbColors.Items.Add(New ColorListBoxItem(Color.LightGoldenrodYellow, "LightGoldenrodYellow"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Olive, "Olive"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Yellow, "Yellow"))
                lbColors.Items.Add(New ColorListBoxItem(Color.LightYellow, "LightYellow"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Ivory, "Ivory"))
                lbColors.Items.Add(New ColorListBoxItem(Color.OliveDrab, "OliveDrab"))
                lbColors.Items.Add(New ColorListBoxItem(Color.YellowGreen, "YellowGreen"))
                lbColors.Items.Add(New ColorListBoxItem(Color.DarkOliveGreen, "DarkOliveGreen"))
                lbColors.Items.Add(New ColorListBoxItem(Color.GreenYellow, "GreenYellow"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Chartreuse, "Chartreuse"))
                lbColors.Items.Add(New ColorListBoxItem(Color.LawnGreen, "LawnGreen"))
                lbColors.Items.Add(New ColorListBoxItem(Color.DarkSeaGreen, "DarkSeaGreen"))
                lbColors.Items.Add(New ColorListBoxItem(Color.ForestGreen, "ForestGreen"))
                lbColors.Items.Add(New ColorListBoxItem(Color.LimeGreen, "LimeGreen"))
                lbColors.Items.Add(New ColorListBoxItem(Color.LightGreen, "LightGreen"))
                lbColors.Items.Add(New ColorListBoxItem(Color.PaleGreen, "PaleGreen"))
                lbColors.Items.Add(New ColorListBoxItem(Color.DarkGreen, "DarkGreen"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Green, "Green"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Lime, "Lime"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Honeydew, "Honeydew"))
                lbColors.Items.Add(New ColorListBoxItem(Color.SeaGreen, "SeaGreen"))
                lbColors.Items.Add(New ColorListBoxItem(Color.MediumSeaGreen, "MediumSeaGreen"))
                lbColors.Items.Add(New ColorListBoxItem(Color.SpringGreen, "SpringGreen"))
                lbColors.Items.Add(New ColorListBoxItem(Color.MintCream, "MintCream"))
                lbColors.Items.Add(New ColorListBoxItem(Color.MediumSpringGreen, "MediumSpringGreen"))
                lbColors.Items.Add(New ColorListBoxItem(Color.MediumAquamarine, "MediumAquamarine"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Aquamarine, "Aquamarine"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Turquoise, "Turquoise"))
                lbColors.Items.Add(New ColorListBoxItem(Color.LightSeaGreen, "LightSeaGreen"))
                lbColors.Items.Add(New ColorListBoxItem(Color.MediumTurquoise, "MediumTurquoise"))
                lbColors.Items.Add(New ColorListBoxItem(Color.DarkSlateGray, "DarkSlateGray"))
                lbColors.Items.Add(New ColorListBoxItem(Color.PaleTurquoise, "PaleTurquoise"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Teal, "Teal"))
                lbColors.Items.Add(New ColorListBoxItem(Color.DarkCyan, "DarkCyan"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Aqua, "Aqua"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Cyan, "Cyan"))
                lbColors.Items.Add(New ColorListBoxItem(Color.LightCyan, "LightCyan"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Azure, "Azure"))
                lbColors.Items.Add(New ColorListBoxItem(Color.DarkTurquoise, "DarkTurquoise"))
                lbColors.Items.Add(New ColorListBoxItem(Color.CadetBlue, "CadetBlue"))
                lbColors.Items.Add(New ColorListBoxItem(Color.PowderBlue, "PowderBlue"))
                lbColors.Items.Add(New ColorListBoxItem(Color.LightBlue, "LightBlue"))
                lbColors.Items.Add(New ColorListBoxItem(Color.DeepSkyBlue, "DeepSkyBlue"))
                lbColors.Items.Add(New ColorListBoxItem(Color.SkyBlue, "SkyBlue"))
                lbColors.Items.Add(New ColorListBoxItem(Color.LightSkyBlue, "LightSkyBlue"))
                lbColors.Items.Add(New ColorListBoxItem(Color.SteelBlue, "SteelBlue"))
                lbColors.Items.Add(New ColorListBoxItem(Color.AliceBlue, "AliceBlue"))
                lbColors.Items.Add(New ColorListBoxItem(Color.DodgerBlue, "DodgerBlue"))
                lbColors.Items.Add(New ColorListBoxItem(Color.SlateGray, "SlateGray"))
                lbColors.Items.Add(New ColorListBoxItem(Color.LightSlateGray, "LightSlateGray"))
                lbColors.Items.Add(New ColorListBoxItem(Color.LightSteelBlue, "LightSteelBlue"))
                lbColors.Items.Add(New ColorListBoxItem(Color.CornflowerBlue, "CornflowerBlue"))
                lbColors.Items.Add(New ColorListBoxItem(Color.RoyalBlue, "RoyalBlue"))
                lbColors.Items.Add(New ColorListBoxItem(Color.MidnightBlue, "MidnightBlue"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Lavender, "Lavender"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Navy, "Navy"))
                lbColors.Items.Add(New ColorListBoxItem(Color.DarkBlue, "DarkBlue"))
                lbColors.Items.Add(New ColorListBoxItem(Color.MediumBlue, "MediumBlue"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Blue, "Blue"))
                lbColors.Items.Add(New ColorListBoxItem(Color.GhostWhite, "GhostWhite"))
                lbColors.Items.Add(New ColorListBoxItem(Color.SlateBlue, "SlateBlue"))
                lbColors.Items.Add(New ColorListBoxItem(Color.DarkSlateBlue, "DarkSlateBlue"))
                lbColors.Items.Add(New ColorListBoxItem(Color.MediumSlateBlue, "MediumSlateBlue"))
                lbColors.Items.Add(New ColorListBoxItem(Color.MediumPurple, "MediumPurple"))
                lbColors.Items.Add(New ColorListBoxItem(Color.BlueViolet, "BlueViolet"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Indigo, "Indigo"))
                lbColors.Items.Add(New ColorListBoxItem(Color.DarkOrchid, "DarkOrchid"))
                lbColors.Items.Add(New ColorListBoxItem(Color.DarkViolet, "DarkViolet"))
                lbColors.Items.Add(New ColorListBoxItem(Color.MediumOrchid, "MediumOrchid"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Thistle, "Thistle"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Plum, "Plum"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Violet, "Violet"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Purple, "Purple"))
                lbColors.Items.Add(New ColorListBoxItem(Color.DarkMagenta, "DarkMagenta"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Magenta, "Magenta"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Fuchsia, "Fuchsia"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Orchid, "Orchid"))
                lbColors.Items.Add(New ColorListBoxItem(Color.MediumVioletRed, "MediumVioletRed"))
                lbColors.Items.Add(New ColorListBoxItem(Color.DeepPink, "DeepPink"))
                lbColors.Items.Add(New ColorListBoxItem(Color.HotPink, "HotPink"))
                lbColors.Items.Add(New ColorListBoxItem(Color.LavenderBlush, "LavenderBlush"))
                lbColors.Items.Add(New ColorListBoxItem(Color.PaleVioletRed, "PaleVioletRed"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Crimson, "Crimson"))
                lbColors.Items.Add(New ColorListBoxItem(Color.Pink, "Pink"))
                lbColors.Items.Add(New ColorListBoxItem(Color.LightPink, "LightPink"))
                lbColors.Visible = True

            ElseIf tabName = "System" Then
                ' Each entry holds the SystemColors value itself, so picking one passes that
                ' system colour on through EnterColor.
                lbColors.Items.Add(New ColorListBoxItem(SystemColors.ActiveBorder, "ActiveBorder"))
                lbColors.Items.Add(New ColorListBoxItem(SystemColors.ActiveCaption, "ActiveCaption"))
                lbColors.Items.Add(New ColorListBoxItem(SystemColors.ActiveCaptionText, "ActiveCaptionText"))
                lbColors.Items.Add(New ColorListBoxItem(SystemColors.AppWorkspace, "AppWorkspace"))
                lbColors.Items.Add(New ColorListBoxItem(SystemColors.Control, "Control"))
                lbColors.Items.Add(New ColorListBoxItem(SystemColors.ControlDark, "ControlDark"))
                lbColors.Items.Add(New ColorListBoxItem(SystemColors.ControlDarkDark, "ControlDarkDark"))
                lbColors.Items.Add(New ColorListBoxItem(SystemColors.ControlLight, "ControlLight"))
                lbColors.Items.Add(New ColorListBoxItem(SystemColors.ControlLightLight, "ControlLightLight"))
                lbColors.Items.Add(New ColorListBoxItem(SystemColors.ControlText, "ControlText"))
                lbColors.Items.Add(New ColorListBoxItem(SystemColors.Desktop, "Desktop"))
                lbColors.Items.Add(New ColorListBoxItem(SystemColors.GrayText, "GrayText"))
                lbColors.Items.Add(New ColorListBoxItem(SystemColors.Highlight, "Highlight"))
                lbColors.Items.Add(New ColorListBoxItem(SystemColors.HighlightText, "HighlightText"))
                lbColors.Items.Add(New ColorListBoxItem(SystemColors.HotTrack, "HotTrack"))
                lbColors.Items.Add(New ColorListBoxItem(SystemColors.InactiveBorder, "InactiveBorder"))
                lbColors.Items.Add(New ColorListBoxItem(SystemColors.InactiveCaption, "InactiveCaption"))
                lbColors.Items.Add(New ColorListBoxItem(SystemColors.InactiveCaptionText, "InactiveCaptionText"))
                lbColors.Items.Add(New ColorListBoxItem(SystemColors.Info, "Info"))
                lbColors.Items.Add(New ColorListBoxItem(SystemColors.InfoText, "InfoText"))
                lbColors.Items.Add(New ColorListBoxItem(SystemColors.Menu, "Menu"))
                lbColors.Items.Add(New ColorListBoxItem(SystemColors.MenuText, "MenuText"))
                lbColors.Items.Add(New ColorListBoxItem(SystemColors.ScrollBar, "ScrollBar"))
                lbColors.Items.Add(New ColorListBoxItem(SystemColors.Window, "Window"))
                lbColors.Items.Add(New ColorListBoxItem(SystemColors.WindowFrame, "WindowFrame"))
                lbColors.Items.Add(New ColorListBoxItem(SystemColors.WindowText, "WindowText"))
                lbColors.Visible = True
            Else
                ' Hiding the list uncovers the grid that OnPaint draws on the custom page.
                lbColors.Visible = False
            End If
        End Sub

        ''' <summary>
        ''' The one place EnterColor is raised; every caller sets Color first, so the event carries
        ''' the new value.
        ''' </summary>
        Protected Overridable Sub OnEnterValue()
            RaiseEvent EnterColor(Color)
        End Sub ' OnEnterValue 

        ''' <summary>
        ''' Overridable hook called on Escape; it does nothing in this class.
        ''' </summary>
        Protected Overridable Sub OnExit()
        End Sub 'OnExit 

#Region " Event handlers "

        ''' <summary>
        ''' Owner-draw handler for the list: a background chosen by selection state, an optional
        ''' focus frame, a 22-pixel-wide colour swatch and the colour's name to its right.
        ''' </summary>
        Protected Overridable Sub OnDrawListBoxItem(ByVal sender As Object, ByVal e As DrawItemEventArgs)
            ' Index is -1 when there is no item to draw, and there is nothing to look up then.
            If e.Index < 0 Then
                Return
            End If
            Dim g As Graphics = e.Graphics
            Dim item As ColorListBoxItem = DirectCast(lbColors.Items(e.Index), ColorListBoxItem)
            Dim bg As Brush
            Dim fg As Brush
            If (e.State And DrawItemState.Selected) <> 0 Then
                bg = SystemBrushes.ActiveCaption
                fg = SystemBrushes.ActiveCaptionText
            Else
                bg = SystemBrushes.Window
                fg = SystemBrushes.WindowText
            End If
            g.FillRectangle(bg, e.Bounds)

            If (e.State And DrawItemState.Focus) <> 0 Then
                ControlPaint.DrawFocusRectangle(g, e.Bounds)
            End If

            ' The swatch is inset 2 pixels from the item bounds and cut to 22 pixels wide; with
            ' the 16-pixel item height it is 12 pixels tall.
            Dim rectColor As Rectangle = Rectangle.Inflate(e.Bounds, -2, -2)
            rectColor.Width = 22

            g.FillRectangle(New SolidBrush(item.Color), rectColor)
            g.DrawRectangle(SystemPens.WindowFrame, rectColor)

            ' Text starts 26 pixels from the left edge, the 22-pixel swatch width plus 4 pixels of
            ' space.
            Dim rectName As RectangleF = New RectangleF(e.Bounds.Left + 22 + 4, e.Bounds.Top, e.Bounds.Width - 22 - 4, e.Bounds.Bottom)
            g.DrawString(item.Name, e.Font, fg, rectName)
        End Sub

        Protected Overridable Sub OnKeyPressListBox(ByVal sender As Object, ByVal e As KeyPressEventArgs)
            ' Only Enter picks a colour from the keyboard; other keys leave the choice to the
            ' list's own handling.
            If e.KeyChar = ControlChars.Cr Then
                OnListBoxEnterValue(DirectCast(sender, ListBox))

            End If
        End Sub ' OnKeyPressListBox 

        ''' <summary>
        ''' A click picks whatever item is selected once the click is handled.
        ''' </summary>
        Protected Overridable Sub OnClickListBox(ByVal sender As Object, ByVal e As EventArgs)
            OnListBoxEnterValue(DirectCast(sender, ListBox))
        End Sub ' OnClickListBox 

        ''' <summary>
        ''' Shared by the click and Enter handlers; it does nothing without a list or a selection,
        ''' otherwise it copies the selected item's colour into Color and raises EnterColor.
        ''' </summary>
        Protected Overridable Sub OnListBoxEnterValue(ByVal listBox As ListBox)
            If listBox Is Nothing Then
                Return
            End If

            If listBox.SelectedItem Is Nothing Then
                Return
            End If
            ' Every item is added by ResetListBox as a ColorListBoxItem, so the cast holds.
            Dim cli As ColorListBoxItem = DirectCast(listBox.SelectedItem, ColorListBoxItem)

            Me.Color = cli.Color
            OnEnterValue()
        End Sub ' OnListBoxEnterValue 

        ''' <summary>
        ''' Refills or hides the list for the new page and repaints the whole control, since the
        ''' headers, the grid and the list's visibility can all change.
        ''' </summary>
        Protected Overridable Sub OnTabChanged(ByVal tpiOld As TabPageInfo, ByVal tpiNew As TabPageInfo)
            ResetListBox(tpiNew.tabName)
            Me.Invalidate(Me.ClientRectangle)
        End Sub ' OnTabChanged 

#End Region

#Region " Helpers "


        ''' <summary>
        ''' Moves the focus across the 8 by 8 grid with wrap-around; a horizontal step moves along
        ''' the flat index, so Right on index 7 goes to 8 in the next row and Right on 63 goes to 0.
        ''' </summary>
        Protected Sub MoveFocusedCell(ByVal stepX As Integer, ByVal stepY As Integer)
            ' With no focused cell the move starts from index 0.
            Dim n As Integer = CInt(IIf(FocusedCell Is Nothing, 0, Array.IndexOf(Me.customColors, FocusedCell)))
            If stepX <> 0 Then
                n += stepX
            End If
            If stepY <> 0 Then
                Dim r As Integer = n \ 8
                Dim c As Integer = n - (8 * r)
                ' Down from the bottom row goes to the top of the next column: index 58 (row 7,
                ' column 2) goes to 3 (row 0, column 3).
                If r + stepY > 7 Then
                    r = 0
                    c = (c + 1) Mod 8
                ElseIf r + stepY < 0 Then
                    r = 7
                    c = (8 + c - 1) Mod 8
                Else
                    r = r + stepY
                End If
                n = (8 * r) + c
            End If
            ' Adding the length before Mod keeps the index in 0 to 63 when it went negative: Left
            ' on 0 gives (64 - 1) Mod 64 = 63.
            n = (Me.customColors.Length + n) Mod Me.customColors.Length
            FocusedCell = Me.customColors(n)
        End Sub 'MoveFocusedCell 

        ''' <summary>
        ''' True only when a tab is active and its name is Custom, the name given to the first tab
        ''' in InitializeComponent.
        ''' </summary>
        Protected ReadOnly Property IsCustomTab() As Boolean
            Get
                If Me.tabControl.ActiveTab Is Nothing Then
                    Return False
                End If
                Return (Me.tabControl.ActiveTab.tabName = "Custom")
            End Get
        End Property 'IsCustomTab 

#End Region

#Region " Properties "

        ''' <summary>
        ''' Plain storage; setting it neither repaints nor raises EnterColor, which only
        ''' OnEnterValue does.
        ''' </summary>
        Friend Property Color() As Color
            Get
                Return Me._color
            End Get
            Set(ByVal value As Color)
                Me._color = value
            End Set
        End Property 'Color 


        ''' <summary>
        ''' Setting a new size clamps it and recomputes the grid, which may also resize the control.
        ''' </summary>
        Public Property CellSize() As Size
            Get
                Return Me._cellSize
            End Get
            Set(ByVal value As Size)
                ' The comparison uses the value as passed, before any clamping, so setting the
                ' stored size again does nothing.
                If _cellSize.Equals(value) Then
                    Return
                End If

                ' The grid is 8 cells plus 7 gaps of 3 and 2 margins of 5, hence 21 + 10; if that
                ' is narrower than the tab headers, the cell width is raised. With a header width
                ' of 200 and cells of 18, 175 < 200, so the width becomes CInt(169 / 8 + 1) = 22
                ' and the grid 207 wide.
                If 8 * value.Width + 21 + 10 < tabControl.MinSize.Width Then
                    value.Width = CInt((tabControl.MinSize.Width - 31) / 8 + 1)
                End If

                ' Both sides are capped at 25 pixels after the widening above, so the cap wins
                ' when the headers are very wide.
                If value.Width > 25 Then
                    value.Width = 25
                End If

                If value.Height > 25 Then
                    value.Height = 25
                End If

                Me._cellSize = value

                Me.RecalcColorCells()
            End Set
        End Property 'CellSize 

        ''' <summary>
        ''' Changing the focus draws straight onto the control instead of invalidating it: the old
        ''' frame is painted over in the background colour, then the new one is drawn.
        ''' </summary>
        Protected Property FocusedCell() As CustomColorItem
            Get
                Return Me._focusedCell
            End Get

            Set(ByVal value As CustomColorItem)
                ' With On Error Resume Next, a runtime error on a line of this setter does not
                ' leave it; execution goes on with the next statement.
                On Error Resume Next
                ' Setting the same cell again skips the drawing.
                If Me._focusedCell.Equals(value) Then
                    Return
                End If

                Dim g As Graphics = CreateGraphics()

                If Me._focusedCell IsNot Nothing Then
                    If Not Me._focusedCell.Rect.IsEmpty Then

                        Dim rect As Rectangle = Rectangle.Inflate(Me._focusedCell.Rect, 2, 2)
                        ' DrawRectangle covers one pixel more in width and height than its
                        ' rectangle, so shrinking by one lays this outline over the pixels of the
                        ' frame drawn for the same inflated rectangle.
                        rect.Width -= 1
                        rect.Height -= 1

                        g.DrawRectangle(SystemPens.Control, rect)
                    End If
                End If

                ' The field changes between the two drawings, so the erase uses the old cell and
                ' the new frame the new cell.
                Me._focusedCell = value

                If Me._focusedCell IsNot Nothing Then
                    If Not Me._focusedCell.Rect.IsEmpty Then
                        ControlPaint.DrawFocusRectangle(g, Rectangle.Inflate(Me._focusedCell.Rect, 2, 2))
                    End If
                End If
                g.Dispose()
            End Set
        End Property

#End Region

#Region " Layout "

        ''' <summary>
        ''' Builds the three pages (the grid of custom colours, the web colours and the system
        ''' colours) and the list; the custom page is shown first.
        ''' </summary>
        Private Sub InitializeComponent()
            tabControl = New TabControl(Me)
            tabControl.AddTab("Custom")
            tabControl.AddTab("Web")
            tabControl.AddTab("System")
            AddHandler tabControl.TabChanged, AddressOf OnTabChanged

            lbColors = New System.Windows.Forms.ListBox
            lbColors.DrawMode = DrawMode.OwnerDrawFixed
            lbColors.ItemHeight = 16
            lbColors.IntegralHeight = False
            lbColors.Visible = False
            AddHandler lbColors.DrawItem, AddressOf OnDrawListBoxItem
            AddHandler lbColors.KeyPress, AddressOf OnKeyPressListBox
            AddHandler lbColors.Click, AddressOf OnClickListBox
            Me.Controls.Add(lbColors)

            InitCustomColors()
            SetStyle(ControlStyles.DoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
            tabControl.ClientRect = Me.ClientRectangle
            CellSize = New Size(18, 18)
        End Sub

        ''' <summary>
        ''' Places the 64 cells of the custom page in eight rows under the tab headers (3 pixels
        ''' apart, 5 pixels from the sides) and sizes the control to hold them.
        ''' </summary>
        Protected Sub RecalcColorCells()
            ' gap and margin must agree with the 21 and 10 used in the CellSize setter (7 gaps of
            ' 3, 2 margins of 5).
            Const gap As Integer = 3
            Const margin As Integer = 5
            ' Does nothing before the tab strip exists or before a cell size is set.
            If tabControl Is Nothing OrElse _cellSize.IsEmpty Then Return

            ' The grid starts 5 pixels below the header band.
            Dim top As Integer = tabControl.MinSize.Height + margin
            Dim r, c As Integer
            For r = 0 To 7
                For c = 0 To 7
                    ' Cell (r, c) goes at x = 5 + c * (width + 3), y = top + r * (height + 3);
                    ' with 18-pixel cells, column 2 starts at 5 + 2 * 21 = 47.
                    customColors((8 * r) + c).Rect = New Rectangle(margin + c * (_cellSize.Width + gap), top + r * (_cellSize.Height + gap), _cellSize.Width, _cellSize.Height)
                Next
            Next

            ' With 18-pixel cells this is 144 + 21 + 10 = 175 wide and the header height plus 175
            ' tall.
            Dim needed As New Size(8 * _cellSize.Width + 7 * gap + 2 * margin, top + 8 * _cellSize.Height + 7 * gap + margin)
            ' Only a real change sets Size, because setting Size calls OnResize, which calls this
            ' method again.
            If Not Me.Size.Equals(needed) Then
                Me.Size = needed
            End If
            ' Repaints so the grid shows at its new positions.
            Me.Invalidate()
        End Sub

#End Region
    End Class ' ColorPopup 
End Namespace
