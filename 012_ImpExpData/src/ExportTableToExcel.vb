' Reads the "Stili" style table into memory once, when the object is built, and then uses it to
' format GemBox ExcelLite cells with fonts, colours, borders and horizontal alignment. The
' constructor calls GetTable before anything else, so later style lookups by Codice search rows
' that are already loaded. Border and alignment settings come from integer codes passed in by the
' caller, not from the table.
Imports AppObject
Imports AppDBBaseClass
Imports GemBox.ExcelLite
Imports SH = System.Drawing
Public Class ExportTableToExcel


    Dim intStili As Stili

    Public Sub New(ByRef CurrAppEnv As AppEnv)
        ' The table is filled once here, so rows added to Stili after construction are not seen by
        ' ApplicaStileACella.
        intStili = New Stili(CurrAppEnv.EnvConnGlobal.Conn, "Stili")
        intStili.GetTable()
    End Sub

    Public Sub ApplicaStileACella(ByVal CodiceStile As Integer, ByRef Cella As ExcelCell)

        Dim rigaStile() As DataRow
        Dim coloreact() As String
        Dim expr As String = "Codice=" & CodiceStile.ToString
        rigaStile = intStili.SelectRow(expr)
        ' If no row has the given Codice, the cell is left unchanged; if several match, only the
        ' first is used.
        If rigaStile.Length > 0 Then
            If Not IsDBNull(rigaStile(0)("NomeFont")) Then Cella.Style.Font.Name = rigaStile(0)("NomeFont")
            ' GemBox sizes are in twentieths of a point, so a stored size of 10 becomes 200.
            If Not IsDBNull(rigaStile(0)("SizeFont")) Then Cella.Style.Font.Size = rigaStile(0)("SizeFont") * 20
            ' A flag counts only when it is exactly "T"; any other value, or null, leaves the
            ' cell's current setting.
            If Not IsDBNull(rigaStile(0)("Grassetto")) AndAlso rigaStile(0)("Grassetto") = "T" Then Cella.Style.Font.Weight = 700
            If Not IsDBNull(rigaStile(0)("Corsivo")) AndAlso rigaStile(0)("Corsivo") = "T" Then Cella.Style.Font.Italic = True
            If Not IsDBNull(rigaStile(0)("Sottolineato")) AndAlso rigaStile(0)("Sottolineato") = "T" Then Cella.Style.Font.UnderlineStyle = UnderlineStyle.Single
            If Not IsDBNull(rigaStile(0)("Barrato")) AndAlso rigaStile(0)("Barrato") = "T" Then Cella.Style.Font.Strikeout = True
            If Not IsDBNull(rigaStile(0)("ForeColor")) AndAlso rigaStile(0)("ForeColor") <> "" Then
                ' The colour is stored as text "R,G,B", for example "255,0,0", and is split into
                ' three components for FromArgb.
                coloreact = rigaStile(0)("ForeColor").ToString.Split(",")
                Cella.Style.Font.Color = SH.Color.FromArgb(coloreact(0), coloreact(1), coloreact(2))
            End If
            If Not IsDBNull(rigaStile(0)("BackColor")) AndAlso rigaStile(0)("BackColor") <> "" Then
                coloreact = rigaStile(0)("BackColor").ToString.Split(",")
                Cella.Style.FillPattern.SetSolid(SH.Color.FromArgb(coloreact(0), coloreact(1), coloreact(2)))
            End If
        End If

    End Sub

    Public Sub ApplicaBordiACella(ByVal Bordo As Integer, ByRef Cella As ExcelCell)
        ' A side is drawn only when both its high flag (4096, 8192, 16384, 32768) and its low bit
        ' (1, 2, 4, 8) are set; for example, Bordo = 4097 draws only the top border.
        If (Bordo And 4096L) <> 0 AndAlso (Bordo And 1) Then Cella.Style.Borders.SetBorders(MultipleBorders.Top, SH.Color.Black, LineStyle.Medium)
        If (Bordo And 8192L) <> 0 AndAlso (Bordo And 2) Then Cella.Style.Borders.SetBorders(MultipleBorders.Left, SH.Color.Black, LineStyle.Medium)
        If (Bordo And 16384L) <> 0 AndAlso (Bordo And 4) Then Cella.Style.Borders.SetBorders(MultipleBorders.Bottom, SH.Color.Black, LineStyle.Medium)
        If (Bordo And 32768L) <> 0 AndAlso (Bordo And 8) Then Cella.Style.Borders.SetBorders(MultipleBorders.Right, SH.Color.Black, LineStyle.Medium)
    End Sub

    Public Sub ApplicaAllineamentoACella(ByVal Allineamento As Integer, ByRef Cella As ExcelCell)
        ' Only 1 and 2 are mapped; 0 and every other value center the text.
        If Allineamento = 1 Then
            Cella.Style.HorizontalAlignment = HorizontalAlignmentStyle.Left
        ElseIf Allineamento = 2 Then
            Cella.Style.HorizontalAlignment = HorizontalAlignmentStyle.Right
        Else
            Cella.Style.HorizontalAlignment = HorizontalAlignmentStyle.Center
        End If
    End Sub

End Class
