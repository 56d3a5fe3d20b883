''' <summary>
''' Shows a text file as a grid of fixed-width character columns, with a red cursor column, black
''' division lines and highlighted column bands. Setting FileName reads every line into prvRowString
''' and tracks the longest one; Resize uses that length and the row count to decide which scroll
''' bars are shown; InnerPanel_Paint then draws the text offset by the scroll values. Every
''' conversion between columns and pixels multiplies or divides by CurrHFontSize, which is measured
''' once in Load. ShowSingleTabChar must be set before FileName, because it only takes effect while
''' lines are being read.
''' </summary>
<CLSCompliant(True)> _
<AttributeUsage(AttributeTargets.All)> _
Public Class TextFileViewer
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private prvFileName As String
    Private prvFile As IO.StreamReader
    Private prvIntRowString As New ArrayList
    ''' <summary>
    ''' One string per file line; painting reads it starting at the index given by
    ''' VScrollBar1.Value.
    ''' </summary>
    Private prvRowString As New ArrayList
    ''' <summary>
    ''' Length in characters of the longest row; it sets the horizontal scroll range and is the end
    ''' of the last section.
    ''' </summary>
    Private MaxStringLength As Integer
    ''' <summary>
    ''' Pixel width of one character column; before Load has run it is 0.
    ''' </summary>
    Private CurrHFontSize As Single
    ''' <summary>
    ''' Scroll bar layout last applied; Resize redoes the layout only when the newly computed status
    ''' differs from this one.
    ''' </summary>
    Private prvScrollBarStatus As ScrollBarStatus = ScrollBarStatus.NO_SCROLL_BAR
    ''' <summary>
    ''' Cursor position as an absolute column index, counted in characters and independent of
    ''' horizontal scrolling.
    ''' </summary>
    Private prvCurPos As Integer
    Private prvShowCursor As Boolean = False
    ''' <summary>
    ''' Click and DoubleClick carry no coordinates, so MouseDown stores the point and button here
    ''' for them.
    ''' </summary>
    Private CurrPos As Point
    Private CurrButton As MouseButtons
    ''' <summary>
    ''' Division columns, kept in ascending order by SetDivision; GetCurrentSection depends on that
    ''' order, and duplicates are allowed.
    ''' </summary>
    Private DivisionPos As New ArrayList
    Private SelectedArea As New ArrayList
    Private prvCurrSection As Section
    Private prvBorderStyle As BorderStyle
    Private prvBorderColor As Color = Color.Red
    Private prvIsUsable As Boolean = False
    Private prvShowSingleTabChar As Boolean = False

    Private Enum ScrollBarStatus As Integer
        NO_SCROLL_BAR = 0
        H_SCROLL_BAR = 1
        V_SCROLL_BAR = 2
        ''' <summary>
        ''' BOTH is H Or V (1 Or 2 = 3), so Resize can build the status with Or and And Not.
        ''' </summary>
        BOTH_SCROLL_BAR = &H3
    End Enum

    Public Enum TipoSelezione
        FIXED_POSITION = 1
        CHAR_SEPARATOR = 2
    End Enum

    Public Structure Section
        Public ID As Integer
        Public StartPosition As Integer
        Public EndPosition As Integer
    End Structure

    <System.ComponentModel.Browsable(False)> _
    Public Property FileName() As String
        Get
            Return prvFileName
        End Get
        Set(ByVal Value As String)
            Dim line As String

            If Not Value Is Nothing AndAlso Value <> "" Then
                ' If the file cannot be opened, the method returns before touching the earlier
                ' rows or name; IsUsable turns false, so painting stops and Resize is skipped.
                Try
                    prvFile = New IO.StreamReader(Value, System.Text.Encoding.Default)
                Catch ex1 As IO.FileNotFoundException
                    prvIsUsable = False
                    Return
                Catch ex2 As IO.IOException
                    prvIsUsable = False
                    Return
                End Try
                prvFileName = Value
                ' A new file replaces the rows and the width of the one shown before.
                prvRowString.Clear()
                MaxStringLength = 0

                ' Peek returns -1 at the end of the stream.
                While (prvFile.Peek() > -1)
                    line = prvFile.ReadLine()
                    ' Tabs become ChrW(1) only for lines read after this flag was set; rows
                    ' already loaded keep their tabs.
                    If prvShowSingleTabChar Then line = line.Replace(ControlChars.Tab, ChrW(1))
                    prvRowString.Add(line)
                    If line.Length > MaxStringLength Then MaxStringLength = line.Length
                End While

                prvFile.Close()
                prvIsUsable = True
            Else
                prvIsUsable = False
            End If

            ' Recomputes scroll bars and the panel layout for the new row count and width.
            TextFileViewer_Resize(Nothing, Nothing)
        End Set
    End Property

    Public Property ShowSingleTabChar() As Boolean
        Get
            Return prvShowSingleTabChar
        End Get
        Set(ByVal Value As Boolean)
            prvShowSingleTabChar = Value
        End Set
    End Property

    Public ReadOnly Property IsUsable() As Boolean
        Get
            Return prvIsUsable
        End Get
    End Property

    Public Property ShowCursor() As Boolean
        Get
            Return prvShowCursor
        End Get
        Set(ByVal Value As Boolean)
            prvShowCursor = Value
        End Set
    End Property

    Public Property CursorPosition() As Integer
        Get
            Return prvCurPos
        End Get
        Set(ByVal Value As Integer)
            ' The value is stored unchecked and then repainted.
            prvCurPos = Value
            InnerPanel.Invalidate()
        End Set
    End Property

    Public Sub SetDivision(ByVal Position As Integer)
        DivisionPos.Add(Position)
        ' Sorting keeps GetCurrentSection's first-match scan correct whatever order positions are
        ' added in.
        DivisionPos.Sort()
        InnerPanel.Invalidate()
    End Sub

    Public Sub RemoveDivision(ByVal Position As Integer)
        If DivisionPos.Contains(Position) Then
            ' RemoveAt with IndexOf removes only the first of any duplicate positions.
            DivisionPos.RemoveAt(DivisionPos.IndexOf(Position))
            InnerPanel.Invalidate()
        End If
    End Sub

    <System.ComponentModel.Category("Appearance")> _
    Public Property BorderStyle() As BorderStyle
        Get
            Return prvBorderStyle
        End Get
        Set(ByVal Value As BorderStyle)
            prvBorderStyle = Value
            ' The 2-pixel padding leaves room for the border drawn by OnPaintBackground.
            If prvBorderStyle = Windows.Forms.BorderStyle.None Then
                DockPadding.All = 0
            Else
                DockPadding.All = 2
            End If
        End Set
    End Property

    Public Property BorderColor() As Color
        Get
            Return prvBorderColor
        End Get
        Set(ByVal Value As Color)
            prvBorderColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Finds the pair of divisions around the cursor and stores it as the painted green section.
    ''' With divisions 10, 20, 30 and cursor 15, the start becomes 10 and then 20 is the first value
    ''' &gt;= 15, giving 10..20. A cursor of 20 also gives 10..20, and a cursor of 35 gives
    ''' 30..MaxStringLength.
    ''' </summary>
    Public Function GetCurrentSection() As Section
        prvCurrSection.StartPosition = 0
        prvCurrSection.EndPosition = MaxStringLength

        Dim i As Integer

        For i = 0 To DivisionPos.Count - 1
            If DivisionPos(i) >= prvCurPos Then
                prvCurrSection.EndPosition = DivisionPos(i)
                Exit For
            End If
            prvCurrSection.StartPosition = DivisionPos(i)
        Next

        Return prvCurrSection
    End Function

    Public Sub SelectSection(ByVal Section As Section)
        ' Only one section is kept, so a new selection replaces the previous light-blue band.
        SelectedArea.Clear()
        SelectedArea.Add(Section)
        InnerPanel.Invalidate()
    End Sub

    Private Sub InnerPanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles InnerPanel.Paint
        If prvIsUsable Then
            InnerPanel.SuspendLayout()
            ' Backgrounds are drawn first so that text, division lines and the cursor appear on
            ' top of them.
            DrawBckGrd(0, e.Graphics)
            DRawDivision(e.Graphics)
            If prvShowCursor Then
                DrawCursor(e.Graphics)
            End If
            InnerPanel.ResumeLayout()
        End If
    End Sub

    Private Sub DrawBckGrd(ByVal StartPos As Integer, ByRef gr As Graphics)
        Dim recSel As New Rectangle
        Dim i As Integer

        For i = 0 To SelectedArea.Count - 1
            ' Column to pixel: a start of 10, a scroll of 4 and a width of 7 give X = 42.
            recSel.X = (SelectedArea(i).startposition - HScrollBar1.Value) * CurrHFontSize
            recSel.Width = (SelectedArea(i).endposition - HScrollBar1.Value) * CurrHFontSize - recSel.X
            recSel.Y = 0
            recSel.Height = InnerPanel.Height
            gr.FillRectangle(New SolidBrush(Color.LightBlue), recSel)
        Next
        recSel.X = (prvCurrSection.StartPosition - HScrollBar1.Value) * CurrHFontSize
        recSel.Width = (prvCurrSection.EndPosition - HScrollBar1.Value) * CurrHFontSize - recSel.X
        recSel.Y = 0
        recSel.Height = InnerPanel.Height
        gr.FillRectangle(New SolidBrush(Color.LightGreen), recSel)

        ' Index of the last row to draw, relative to the top row: the smaller of the rows
        ' remaining and the rows that fit plus one. With 100 rows, a scroll of 90, height 200 and
        ' size 10, min(9, 21) = 9, so rows 90 to 99 are drawn.
        Dim j As Integer = Math.Min(prvRowString.Count - 1 - VScrollBar1.Value, CInt(InnerPanel.Height / Font.Size) + 1)

        For i = 0 To j
            ' Each row is placed one font size lower than the previous one, matching the row
            ' height that Resize assumes.
            gr.DrawString(prvRowString.Item(i + VScrollBar1.Value), _
            InnerPanel.Font, _
            New SolidBrush(Color.Black), _
    (-HScrollBar1.Value) * CurrHFontSize - 2, _
            InnerPanel.Font.Size * i)
        Next
    End Sub

    Private Sub DrawCursor(ByRef gr As Graphics)
        Dim xPos As Single = (prvCurPos - HScrollBar1.Value) * CurrHFontSize

        gr.DrawLine(New Pen(Color.Red), xPos, 0, xPos, InnerPanel.Height)
    End Sub

Private Sub DRawDivision(ByRef gr As Graphics)
        Dim i As Integer

        For i = 0 To DivisionPos.Count - 1
            Dim xPos As Single = (DivisionPos(i) - HScrollBar1.Value) * CurrHFontSize
            gr.DrawLine(New Pen(Color.Black, 2), xPos, 0, xPos, InnerPanel.Height)
        Next
    End Sub

    ''' <summary>
    ''' Measures 10,000 "X" characters and divides by 10,000 to get one average character width, so
    ''' columns line up only with a fixed-pitch font.
    ''' </summary>
    Private Function DetFontHSize() As Single
        ' Create string to measure.
        Dim stringToMeasure As String = _
                New String("X"c, 10000)
        
        ' Measure string.
        Dim stringRanges(0) As CharacterRange
        stringRanges(0) = New CharacterRange(0, stringToMeasure.Length)
        Dim stringRegions(1) As Region
        Dim stringFormat As New StringFormat()
        stringFormat.SetMeasurableCharacterRanges(stringRanges)

        Dim layoutRect As New RectangleF(0, 0, 100000, 1000)
        stringRegions = CreateGraphics().MeasureCharacterRanges( _
                                            stringToMeasure, InnerPanel.Font, _
                                            layoutRect, stringFormat)

        DetFontHSize = stringRegions(0). _
        GetBounds(CreateGraphics()).Width / 10000
    End Function

    Private Sub VScrollBar1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VScrollBar1.ValueChanged
        InnerPanel.Invalidate()
    End Sub

    Private Sub TextFileViewer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Measured here because every column/pixel conversion depends on it.
        CurrHFontSize = DetFontHSize()
    End Sub

    Private Sub HScrollBar1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HScrollBar1.ValueChanged
        InnerPanel.Invalidate()
    End Sub

    Private Sub TextFileViewer_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Dim Status As ScrollBarStatus = ScrollBarStatus.NO_SCROLL_BAR
        Dim TotWidth As Integer

        ' A vertical bar is needed when rows × font size exceed the panel height. With 50 rows,
        ' size 10 and height 200, 500 > 200 and Maximum = 50 - 20 = 30.
        If prvRowString.Count * InnerPanel.Font.Size > InnerPanel.Height Then
            Status = Status Or ScrollBarStatus.V_SCROLL_BAR
            VScrollBar1.Maximum = prvRowString.Count - CInt(InnerPanel.Height / Font.Size)
        Else
            Status = Status And Not ScrollBarStatus.V_SCROLL_BAR
            VScrollBar1.Value = 0
        End If

        TotWidth = InnerPanel.Width
        ' With a 120-character longest line, width 7 and 600 pixels, 840 > 600 and Maximum = 120 -
        ' CInt(85.7) = 34.
        If MaxStringLength * CurrHFontSize > TotWidth Then
            Status = Status Or ScrollBarStatus.H_SCROLL_BAR
            HScrollBar1.Maximum = MaxStringLength - CInt(TotWidth / CurrHFontSize)
        Else
            Status = Status And Not ScrollBarStatus.H_SCROLL_BAR
            HScrollBar1.Value = 0
        End If

        ' InnerPanel is resized to make room for the visible bars, and the bars are then sized to
        ' match it.
        If Status <> prvScrollBarStatus Then
            Select Case Status

                Case ScrollBarStatus.BOTH_SCROLL_BAR
                    HScrollBar1.Visible = True
                    VScrollBar1.Visible = True

                    InnerPanel.Width = MainPanel.Width - VScrollBar1.Width
                    InnerPanel.Height = MainPanel.Height - HScrollBar1.Height

                Case ScrollBarStatus.H_SCROLL_BAR
                    HScrollBar1.Visible = True
                    VScrollBar1.Visible = False

                    InnerPanel.Width = MainPanel.Width
                    InnerPanel.Height = MainPanel.Height - HScrollBar1.Height

                Case ScrollBarStatus.V_SCROLL_BAR
                    HScrollBar1.Visible = False
                    VScrollBar1.Visible = True

                    InnerPanel.Width = MainPanel.Width - VScrollBar1.Width
                    InnerPanel.Height = MainPanel.Height

                Case ScrollBarStatus.NO_SCROLL_BAR
                    HScrollBar1.Visible = False
                    VScrollBar1.Visible = False

                    InnerPanel.Width = MainPanel.Width
                    InnerPanel.Height = MainPanel.Height
            End Select
            HScrollBar1.Width = InnerPanel.Width
            VScrollBar1.Height = InnerPanel.Height

            prvScrollBarStatus = Status
        End If
        Invalidate()
    End Sub

    Private Sub InnerPanel_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles InnerPanel.KeyDown
        ' Only the Left arrow moves the cursor, and it stops at column 0.
        If e.KeyCode = Keys.Left And prvCurPos > 0 Then
            prvCurPos -= 1
            InnerPanel.Invalidate()
        End If
    End Sub

    Private Sub InnerPanel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles InnerPanel.MouseDown
        CurrPos.X = e.X
        CurrPos.Y = e.Y
        CurrButton = e.Button
    End Sub

    Private Sub InnerPanel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles InnerPanel.Click

        If CurrButton = MouseButtons.Left Then
            ' Pixel to column, with CInt rounding to the nearest integer: X = 45 at width 7 gives
            ' 6.43, which becomes 6, plus the horizontal scroll value.
            prvCurPos = CInt(CurrPos.X / CurrHFontSize) + HScrollBar1.Value
            InnerPanel.Invalidate()
        End If
    End Sub

''' <summary>
''' Recomputes the section under the click; if it equals the one already shown, it collapses to
''' 0..0, so a double-click on the same section toggles the green band off. OnDoubleClick then
''' raises DoubleClick for users of the control.
''' </summary>
Private Sub InnerPanel_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles InnerPanel.DoubleClick

        If CurrButton = MouseButtons.Left Then
            prvCurPos = CInt(CurrPos.X / CurrHFontSize) + HScrollBar1.Value
            Dim prvSection As Section = prvCurrSection
            GetCurrentSection()
            If prvCurrSection.StartPosition = prvSection.StartPosition And _
            prvCurrSection.EndPosition = prvSection.EndPosition Then
                prvCurrSection.StartPosition = 0
                prvCurrSection.EndPosition = 0
            End If
            InnerPanel.Invalidate()
        End If
        Me.OnDoubleClick(e)
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)
        ' The border rectangle is sized from the clip rectangle, inset by one pixel so its right
        ' and bottom edges stay inside it.
        pevent.Graphics.Clear(MyBase.BackColor)
        pevent.Graphics.DrawRectangle(New Pen(prvBorderColor, 1), _
                                      0, _
                                      0, _
                                      pevent.ClipRectangle.Width - 1, _
                                      pevent.ClipRectangle.Height - 1)
    End Sub

    Public Sub ResetCurrentSection()
        ' A section from 0 to 0 has zero width, so no green band is painted.
        prvCurrSection.StartPosition = 0
        prvCurrSection.EndPosition = 0
        InnerPanel.Invalidate()
    End Sub
End Class
