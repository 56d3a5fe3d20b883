''' <summary>
''' Holds the parsing settings for one external data layout, built from a header record and its row
''' records. The constructor reads the target table, the layout type, the skip-row flag and the
''' string delimiter from the header. Null decimal or group separators fall back to the current
''' culture's currency separators. It copies the row records into a table viewed in Codice,
''' Sequenza, NomeCampoExt order. Separator layouts take the positions of the row-origin, table-code
''' and row-position fields from the rows, while other layouts store a from/to pair per field and
''' fix those three positions at 1, 2 and 3.
''' </summary>
Friend Class DettaglioTracciatoDatiEsterni
    Public TipoTracciato As ExtSrcTxt.TypeIE
    Public TipoTabella As String
    Public FieldSeparator As String
    Public FieldFromTo(,) As Integer
    Public FieldExtName() As Integer
    Public NumFieldExpected As Integer
    Public CodLocDBPos As Integer
    Public CodTabellaPos As Integer
    Public PosRigaPos As Integer
    Public StructureRowDT As DataTable
    Public StructureRowOrd As DataView
    Public SaltaRigaSeErrore As Boolean
    Public DecimalSeparator As String
    Public GroupSeparator As String
    Public DelimitatoreStringa As String

    Public Sub New(ByVal StructureHead As AppDBBaseClass.TracciatoTeste, ByVal StructureRow As AppDBBaseClass.TracciatoRighe)
        Dim iRow As Integer
        NumFieldExpected = StructureRow.RecordCount
        TipoTracciato = StructureHead("TipoFlusso")
        TipoTabella = StructureHead("NomeTabella")
        ' True only when the flag is present and not "F"; a null flag gives False.
        SaltaRigaSeErrore = IIf(IsDBNull(StructureHead.Item("NonImportareRigaSeErrore")) = False AndAlso StructureHead.Item("NonImportareRigaSeErrore") <> "F", True, False)
        If IsDBNull(StructureHead.Item("SeparatoreDecimali")) Then
            DecimalSeparator = Windows.Forms.Application.CurrentCulture.NumberFormat.CurrencyDecimalSeparator
        Else
            DecimalSeparator = StructureHead.Item("SeparatoreDecimali")
        End If
        If IsDBNull(StructureHead.Item("SeparatoreMigliaia")) Then
            GroupSeparator = Windows.Forms.Application.CurrentCulture.NumberFormat.CurrencyGroupSeparator
        Else
            GroupSeparator = StructureHead.Item("SeparatoreMigliaia")
        End If
        If IsDBNull(StructureHead.Item("DelimitStringa")) = False Then
            DelimitatoreStringa = StructureHead.Item("DelimitStringa")
        End If
        ' The copy lets the sorted view stand apart from the table that StructureRow's cursor
        ' walks.
        StructureRowDT = StructureRow.GetDataTable.Copy
        StructureRowOrd = New DataView(StructureRowDT)
        StructureRowOrd.Sort = "Codice,Sequenza,NomeCampoExt"
        If TipoTracciato = ExtSrcTxt.TypeIE.Separator Then
            FieldSeparator = StructureHead.Item("SeparatoreCampo")
            ' Each pass reads StructureRow's current record and then advances it, so
            ' NumFieldExpected records are read from the cursor's starting point; a position whose
            ' field name never appears stays 0.
            For iRow = 0 To NumFieldExpected - 1
                Select Case UCase(StructureRow.Item("NomeCampoInt"))
                    Case "CODLOCDB"
                        CodLocDBPos = StructureRow.Item("CampoExtDa")
                    Case "CODTABELLA"
                        CodTabellaPos = StructureRow.Item("CampoExtDa")
                    Case "POSRIGA"
                        PosRigaPos = StructureRow.Item("CampoExtDa")
                End Select
                StructureRow.GetNextRow()
            Next iRow
        Else
            ' Row i is the i-th field in sorted order, with column 0 holding CampoExtDa and column
            ' 1 holding CampoExtA; three fields give a 3×2 array.
            ReDim FieldFromTo(NumFieldExpected - 1, 1)
            For iRow = 0 To NumFieldExpected - 1
                FieldFromTo(iRow, 0) = StructureRowOrd.Item(iRow).Item("CampoExtDa")
                FieldFromTo(iRow, 1) = StructureRowOrd.Item(iRow).Item("CampoExtA")
            Next
            CodLocDBPos = 1
            CodTabellaPos = 2
            PosRigaPos = 3
        End If
    End Sub
End Class
