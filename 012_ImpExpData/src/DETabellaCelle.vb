' Keeps the cells of a grid, stored across TabelleCelle and its content tables, as one joined
' DataTable for a single translation code, and writes edits back table by table. The constructor
' builds the join and one helper per stored table. GetTable loads the rows, and dt_RowChanged
' keeps the computed label columns in step. Update walks modified, deleted and added rows and
' picks insert, update or delete for each content table from the PrevTipoCont and ThereIs* columns
' that the join supplies. InsertRows, InsertColumns, DeleteRows and DeleteColumns shift or remove
' whole grid rows and columns directly in the database, and the transaction methods issue their
' statements on the same connection.
Imports AppDb
Imports AppDBBaseClass

Public Class DETabellaCelle
    Inherits AppDb.AppDbTable

    ''' <summary>
    ''' Translation code fixed at construction; the text join in FromString is already filtered on
    ''' it, so each instance sees and writes a single language.
    ''' </summary>
    Dim prvCodiceTraduzione As Integer
    ''' <summary>
    ''' One helper per physical table; Update drives them through Param slots and ExecDirectCommand
    ''' because the joined view spans several tables.
    ''' </summary>
    Dim prvTabelleCelle As TabelleCelle, prvTabelleCelleContNum As TabelleCelleContNum, prvTabelleCelleContTesto As TabelleCelleContTesto, prvTabelleCelleForm As TabelleCelleForm
    ''' <summary>
    ''' Re-entrancy guard for dt_RowChanged, set while the handler writes DescCol and Cella so that
    ''' its own writes do not start another pass.
    ''' </summary>
    Dim IsChanging As Boolean
    ''' <summary>
    ''' The internal table captured in the constructor; WithEvents lets dt_RowChanged follow its row
    ''' changes.
    ''' </summary>
    Dim WithEvents dt As DataTable
    ''' <summary>
    ''' All three commands sit on the same connection: InsertCmd for the shifts that open space,
    ''' DeleteCmd for removals and the shifts back, tranCmd for transaction statements.
    ''' </summary>
    Dim InsertCmd As AppDbCommand, DeleteCmd As AppDbCommand, tranCmd As AppDbCommand

    ''' <summary>
    ''' Values of TipoContenuto: 1 text (kept in TabelleCelleContTesto), 2 and 3 numbers (kept in
    ''' TabelleCelleContNum), 3 being what a value formula gives.
    ''' </summary>
    Public Enum TipiContenuto As Integer
        Testo = 1
        Numero = 2
        Formula = 3
    End Enum


    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal CodiceTraduzione As Integer)
        MyBase.New(DataAdapterConn, Name, True)
        '
        IsChanging = False

        ' Starts from TabelleCelle and left-joins every content table on Codice, PosRiga and
        ' PosCol, so a cell appears even with no number, text, formula or merge row. The text join
        ' also filters on the translation code, and TabelleCelleForm is joined three times, once
        ' for each TipoFormula 1, 2 and 3, so each formula kind becomes its own column.
        Me.FromString = "((((((TabelleCelle TC LEFT OUTER JOIN TabelleCelleContNum TCN ON TC.Codice=TCN.Codice And TC.PosRiga=TCN.PosRiga And TC.PosCol=TCN.PosCol) LEFT OUTER JOIN TabelleCelleContTesto TCT ON TC.Codice=TCT.Codice And TC.PosRiga=TCT.PosRiga And TC.PosCol=TCT.PosCol And TCT.CodTraduzione=" & CodiceTraduzione.ToString & ") LEFT OUTER JOIN TabelleCelleForm TCF ON TC.Codice=TCF.Codice And TC.PosRiga=TCF.PosRiga And TC.PosCol=TCF.PosCol And TCF.TipoFormula=1) LEFT OUTER JOIN TabelleCelleForm TCFC ON TC.Codice=TCFC.Codice And TC.PosRiga=TCFC.PosRiga And TC.PosCol=TCFC.PosCol And TCFC.TipoFormula=2) LEFT OUTER JOIN TabelleCelleForm TCFCM ON TC.Codice=TCFCM.Codice And TC.PosRiga=TCFCM.PosRiga And TC.PosCol=TCFCM.PosCol And TCFCM.TipoFormula=3) LEFT OUTER JOIN TabelleCelleUnione TCU ON TC.Codice=TCU.Codice AND TC.PosRiga=TCU.PosRiga AND TC.PosCol=TCU.PosCol)"

        Me.KeyFieldsList = "Codice,PosRiga,PosCol"
        Me.OrderFieldsList = "TC.Codice,TC.PosRiga,TC.PosCol"
        ' PrevTipoCont repeats TipoContenuto so that Update can compare the stored kind with the
        ' edited one. Each ThereIs* column is the joined table's Codice, which is null exactly
        ' when no matching row exists, so it works as an existence flag that Update reads and
        ' keeps current.
        Me.FieldsNameList = "TC.Codice,TC.PosRiga,TC.PosCol,TC.TipoContenuto,TC.AppCambioRidDec,TCN.Valore1,TCN.Valore2," & _
                            "TCN.Valore1 AS PValore1,TCN.Valore2 AS PValore2,TCT.CodTraduzione,TCT.Contenuto," & _
                            "TCF.Formula AS Formula,TCFC.Formula AS FormulaControllo,TCFCM.Formula AS FormulaCambio," & _
                            "TC.TipoContenuto AS PrevTipoCont,TCT.Codice AS ThereIsTrad,TCN.Codice AS ThereIsNum," & _
                            "TCF.Codice AS ThereIsForm,TCFC.Codice AS ThereIsFormC,TCFCM.Codice AS ThereIsFormCa," & _
                            "TCU.Codice AS ThereIsUnion,TCU.Lunghezza,TCU.Larghezza,TC.NumeroDecimali,TC.Bordo,TC.Allineamento,TC.CodStile"
        prvCodiceTraduzione = CodiceTraduzione

        ' Each helper's field list follows the order of the Param slots that Update fills: the key
        ' columns first, then the data columns.
        prvTabelleCelle = New TabelleCelle(DataAdapterConn, "TabelleCelle_DE")
        prvTabelleCelle.FieldsNameList = "Codice,PosRiga,PosCol,TipoContenuto,NumeroDecimali,AppCambioRidDec,Bordo,Allineamento,CodStile"

        prvTabelleCelleContTesto = New TabelleCelleContTesto(DataAdapterConn, "TabelleCelleTesto_DE")
        prvTabelleCelleContTesto.FieldsNameList = "Codice,PosRiga,PosCol,CodTraduzione,Contenuto"

        prvTabelleCelleContNum = New TabelleCelleContNum(DataAdapterConn, "TabelleCelleNum_DE")
        prvTabelleCelleContNum.FieldsNameList = "Codice,PosRiga,PosCol,Valore1,Valore2"

        prvTabelleCelleForm = New TabelleCelleForm(DataAdapterConn, "TabelleCelleNum_DE")
        prvTabelleCelleForm.FieldsNameList = "Codice,PosRiga,PosCol,TipoFormula,Formula"

        'Set Default Value
        Me.LoadDefaultValue = True
        ' These apply to new rows because LoadDefaultValue is on, so an added cell starts with
        ' zero numeric values even before a numeric row is written.
        Me.DefaultValues("AppCambioRidDec") = "T"
        Me.DefaultValues("NumeroDecimali") = -1
        Me.DefaultValues("Bordo") = 0
        Me.DefaultValues("Valore1") = 0
        Me.DefaultValues("Valore2") = 0

        ' Commands and helpers are all created on DataAdapterConn, the connection that every write
        ' in this class goes through.
        dt = GetIntDataTable()
        InsertCmd = New AppDbCommand(DataAdapterConn.ProviderType)
        InsertCmd.Connection = DataAdapterConn
        DeleteCmd = New AppDbCommand(DataAdapterConn.ProviderType)
        DeleteCmd.Connection = DataAdapterConn
        tranCmd = New AppDbCommand(DataAdapterConn.ProviderType)
        tranCmd.Connection = DataAdapterConn

    End Sub

    ''' <summary>
    ''' Exposes the internal joined table, including any computed columns that GetTable added.
    ''' </summary>
    Public Function GetDataTable() As DataTable
        GetDataTable = GetIntDataTable()
    End Function
    Public Overrides Function GetTable() As Object
        ' These computed columns are not in FieldsNameList. They are added before the base load,
        ' so the RowChanged handler has somewhere to write DescCol and Cella. They go on dt, and
        ' DataTable rejects a second column with the same name on the same table.
        dt.Columns.Add("DescCol", GetType(String))
        dt.Columns.Add("Cella", GetType(String))
        dt.Columns.Add("Formato", GetType(String))

        MyBase.GetTable()

    End Function

    ''' <summary>
    ''' Writes pending edits in a fixed order: TabelleCelle updates; then content and formula rows
    ''' for modified cells; then child rows of deleted cells before their TabelleCelle rows; then
    ''' TabelleCelle inserts, followed by the content and formula rows of added cells. Each handled
    ''' row is accepted, so its Original values then match the database and a second call finds
    ''' nothing more to write for it.
    ''' </summary>
    Public Overrides Function Update() As Object
        ' Hands the whole internal table to the TabelleCelle helper for the update pass before any
        ' content table is touched.
        prvTabelleCelle.UpdateDesc(GetIntDataTable, False, AvaiableOperationType.DB_UPDATE)
        ' The content helpers are driven only through Param slots in this method, so they are
        ' switched to EXTERNAL parameters first.
        prvTabelleCelleContNum.ParameterType = AppDbTable.ParameterTypeAvaiable.EXTERNAL

        prvTabelleCelleContTesto.ParameterType = AppDbTable.ParameterTypeAvaiable.EXTERNAL
        prvTabelleCelleForm.ParameterType = AppDbTable.ParameterTypeAvaiable.EXTERNAL

        ' Selects only modified rows, in their current values, starting from the bottom-right
        ' cell: PosRiga descending, then PosCol descending, so (5,2) comes before (5,1), which
        ' comes before (4,9).
        Dim dv() As DataRow = MyClass.GetIntDataTable.Select("", "PosRiga Desc,PosCol Desc", DataViewRowState.ModifiedCurrent)

        For i As Integer = 0 To dv.GetUpperBound(0)

            ' Slots 0 to 4 carry the new values and slots 5 to 8 the Original key, so an update or
            ' delete can find the stored row even when the cell's key columns were edited.
            prvTabelleCelleContTesto.Param(0) = dv(i).Item("Codice")
            prvTabelleCelleContTesto.Param(1) = dv(i).Item("PosRiga")
            prvTabelleCelleContTesto.Param(2) = dv(i).Item("PosCol")
            prvTabelleCelleContTesto.Param(3) = dv(i).Item("CodTraduzione")
            prvTabelleCelleContTesto.Param(4) = dv(i).Item("Contenuto")
            prvTabelleCelleContTesto.Param(5) = dv(i).Item("Codice", DataRowVersion.Original)
            prvTabelleCelleContTesto.Param(6) = dv(i).Item("PosRiga", DataRowVersion.Original)
            prvTabelleCelleContTesto.Param(7) = dv(i).Item("PosCol", DataRowVersion.Original)
            prvTabelleCelleContTesto.Param(8) = dv(i).Item("CodTraduzione", DataRowVersion.Original)

            ' The numeric helper has no language key, so only slots 5 to 7 hold the Original key.
            prvTabelleCelleContNum.Param(0) = dv(i).Item("Codice")
            prvTabelleCelleContNum.Param(1) = dv(i).Item("PosRiga")
            prvTabelleCelleContNum.Param(2) = dv(i).Item("PosCol")
            prvTabelleCelleContNum.Param(3) = dv(i).Item("Valore1")
            prvTabelleCelleContNum.Param(4) = dv(i).Item("Valore2")
            prvTabelleCelleContNum.Param(5) = dv(i).Item("Codice", DataRowVersion.Original)
            prvTabelleCelleContNum.Param(6) = dv(i).Item("PosRiga", DataRowVersion.Original)
            prvTabelleCelleContNum.Param(7) = dv(i).Item("PosCol", DataRowVersion.Original)

            ' Text and numbers exclude each other: when the kind switches, the new content row is
            ' inserted and the old kind's row is deleted. A TipoContenuto outside 1 to 3 touches
            ' neither table, though PrevTipoCont is still updated below.
            Select Case dv(i).Item("TipoContenuto")
                Case 1
                    ' Same kind as before: a null ThereIsTrad means there is no text row yet for
                    ' this translation code, so insert one and mark it; otherwise update the
                    ' existing row in place.
                    If dv(i).Item("PrevTipoCont") = 1 Then
                        If IsDBNull(dv(i).Item("ThereIsTrad")) Then
                            prvTabelleCelleContTesto.ExecDirectCommand(AvaiableOperationType.DB_INSERT)
                            ' Marking ThereIsTrad with the key makes a later Update on this
                            ' instance choose the update branch instead of inserting a second
                            ' time.
                            dv(i).Item("ThereIsTrad") = dv(i).Item("Codice")
                        Else
                            prvTabelleCelleContTesto.ExecDirectCommand(AvaiableOperationType.DB_UPDATE)
                        End If
                    Else
                        'inserisco il testo
                        prvTabelleCelleContTesto.ExecDirectCommand(AvaiableOperationType.DB_INSERT)
                        dv(i).Item("ThereIsTrad") = dv(i).Item("Codice")

                        'elimino tutti i valori numerici
                        prvTabelleCelleContNum.ExecDirectCommand(AvaiableOperationType.DB_DELETE)
                        dv(i).Item("ThereIsNum") = DBNull.Value
                        ' Clearing these two columns makes the control and change formula steps
                        ' below see blank text and delete any TipoFormula 2 and 3 rows for this
                        ' cell in the same pass.
                        dv(i).Item("FormulaControllo") = ""
                        dv(i).Item("FormulaCambio") = ""
                    End If

                Case 2, 3
                    ' Kinds 2 and 3 share the numeric row, so switching between them only inserts
                    ' or updates Valore1 and Valore2 and never deletes anything.
                    If dv(i).Item("PrevTipoCont") = 2 Or dv(i).Item("PrevTipoCont") = 3 Then
                        If IsDBNull(dv(i).Item("ThereIsNum")) Then
                            prvTabelleCelleContNum.ExecDirectCommand(AvaiableOperationType.DB_INSERT)
                            dv(i).Item("ThereIsNum") = dv(i).Item("Codice")
                        Else
                            prvTabelleCelleContNum.ExecDirectCommand(AvaiableOperationType.DB_UPDATE)
                        End If
                    Else
                        prvTabelleCelleContNum.ExecDirectCommand(AvaiableOperationType.DB_INSERT)
                        dv(i).Item("ThereIsNum") = dv(i).Item("Codice")

                        'elimino tutti i valori testuali a tutte le lingue
                        prvTabelleCelleContTesto.ExecDirectCommand(AvaiableOperationType.DB_DELETE)
                        dv(i).Item("ThereIsTrad") = DBNull.Value
                    End If
            End Select
            ' Recording the new kind here makes the next Update compare against what is now
            ' stored.
            dv(i).Item("PrevTipoCont") = dv(i).Item("TipoContenuto")

            'poichè il contenuto può essere formula :
            '1) gestisco TabelleCelleForm solo per la Formula
            prvTabelleCelleForm.Param(0) = dv(i).Item("Codice")
            prvTabelleCelleForm.Param(1) = dv(i).Item("PosRiga")
            prvTabelleCelleForm.Param(2) = dv(i).Item("PosCol")
            ' Slot 3 is the new TipoFormula and slot 8 the original one. They are equal because a
            ' formula row never changes kind. Slots 0-2 and 5-7 stay set for the two formula steps
            ' that follow.
            prvTabelleCelleForm.Param(3) = 1
            prvTabelleCelleForm.Param(4) = dv(i).Item("Formula")
            prvTabelleCelleForm.Param(5) = dv(i).Item("Codice", DataRowVersion.Original)
            prvTabelleCelleForm.Param(6) = dv(i).Item("PosRiga", DataRowVersion.Original)
            prvTabelleCelleForm.Param(7) = dv(i).Item("PosCol", DataRowVersion.Original)
            prvTabelleCelleForm.Param(8) = 1
            ' Each formula kind follows the same table. No row and non-blank text: insert. A row
            ' and blank text: delete. A row and non-blank text: update. No row and blank text:
            ' nothing. Only spaces are trimmed, and a null Formula converts to an empty string, so
            ' both count as blank.
            If IsDBNull(dv(i).Item("ThereIsForm")) Then
                If dv(i).Item("Formula").ToString.Trim(" "c) <> "" Then
                    prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.DB_INSERT)
                    dv(i).Item("ThereIsForm") = dv(i).Item("Codice")
                End If
                'se il contenuto non è più formula vanno cancellate le righe in TabelleCelleForm
            Else
                If dv(i).Item("Formula").ToString.Trim(" "c) = "" Then
                    prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.DB_DELETE)
                    dv(i).Item("ThereIsForm") = DBNull.Value
                Else
                    prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.DB_UPDATE)
                End If
            End If

            '2) gestisco TabelleCelleForm per la Formula di Controllo, se presente
            prvTabelleCelleForm.Param(3) = 2
            prvTabelleCelleForm.Param(4) = dv(i).Item("FormulaControllo")
            prvTabelleCelleForm.Param(8) = 2
            If IsDBNull(dv(i).Item("ThereIsFormC")) Then
                If dv(i).Item("FormulaControllo").ToString.Trim(" "c) <> "" Then
                    prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.DB_INSERT)
                    dv(i).Item("ThereIsFormC") = dv(i).Item("Codice")
                End If
                'se il contenuto non è più formula vanno cancellate le righe in TabelleCelleForm
            Else
                If dv(i).Item("FormulaControllo").ToString.Trim(" "c) = "" Then
                    prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.DB_DELETE)
                    dv(i).Item("ThereIsFormC") = DBNull.Value
                Else
                    prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.DB_UPDATE)
                End If
            End If

            '3) gestisco TabelleCelleForm per la Formula di Aggiornamento, se presente
            prvTabelleCelleForm.Param(3) = 3
            prvTabelleCelleForm.Param(4) = dv(i).Item("FormulaCambio")
            prvTabelleCelleForm.Param(8) = 3
            If IsDBNull(dv(i).Item("ThereIsFormCa")) Then
                If dv(i).Item("FormulaCambio").ToString.Trim(" "c) <> "" Then
                    prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.DB_INSERT)
                    dv(i).Item("ThereIsFormCa") = dv(i).Item("Codice")
                End If
                'se il contenuto non è più formula vanno cancellate le righe in TabelleCelleForm
            Else
                If dv(i).Item("FormulaCambio").ToString.Trim(" "c) = "" Then
                    prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.DB_DELETE)
                    dv(i).Item("ThereIsFormCa") = DBNull.Value
                Else
                    prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.DB_UPDATE)
                End If
            End If

            ' Accepting the row makes its current values the Original version, so it is no longer
            ' selected as modified and its Original key now matches the stored rows.
            dv(i).AcceptChanges()
        Next i

        'TabelleCelleUnione non viene gestita perchè non risulta modificabile 

        'elimino dalle tabelle TabelleCelleTesto,TabelleCelleNum e TabelleCelleForm
        'le righe eliminate di TabelleCelle
        Dim drcanc() As DataRow = SelectRowChanged(DataRowState.Deleted)
        For i As Integer = 0 To drcanc.GetUpperBound(0)

            ' A temporary WHERE on the key alone deletes every formula row of the cell, whatever
            ' its TipoFormula. The string and the flag are cleared right after, so later calls on
            ' this helper do not keep the key-only filter.
            prvTabelleCelleForm.UseWhereForUpdate = True
            prvTabelleCelleForm.WhereString = "Codice=? AND PosRiga=? AND PosCol=?"
            prvTabelleCelleForm.Param(0) = drcanc(i).Item("Codice", DataRowVersion.Original)
            prvTabelleCelleForm.Param(1) = drcanc(i).Item("PosRiga", DataRowVersion.Original)
            prvTabelleCelleForm.Param(2) = drcanc(i).Item("PosCol", DataRowVersion.Original)
            prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.DB_DELETE)
            prvTabelleCelleForm.WhereString = ""
            prvTabelleCelleForm.UseWhereForUpdate = False

            ' The same key-only delete removes the cell's text in every translation, not only in
            ' the current one.
            prvTabelleCelleContTesto.UseWhereForUpdate = True
            prvTabelleCelleContTesto.WhereString = "Codice=? AND PosRiga=? AND PosCol=?"
            prvTabelleCelleContTesto.Param(0) = drcanc(i).Item("Codice", DataRowVersion.Original)
            prvTabelleCelleContTesto.Param(1) = drcanc(i).Item("PosRiga", DataRowVersion.Original)
            prvTabelleCelleContTesto.Param(2) = drcanc(i).Item("PosCol", DataRowVersion.Original)
            prvTabelleCelleContTesto.ExecDirectCommand(AvaiableOperationType.DB_DELETE)
            prvTabelleCelleContTesto.WhereString = ""
            prvTabelleCelleContTesto.UseWhereForUpdate = False

            prvTabelleCelleContNum.UseWhereForUpdate = True
            prvTabelleCelleContNum.WhereString = "Codice=? AND PosRiga=? AND PosCol=?"
            prvTabelleCelleContNum.Param(0) = drcanc(i).Item("Codice", DataRowVersion.Original)
            prvTabelleCelleContNum.Param(1) = drcanc(i).Item("PosRiga", DataRowVersion.Original)
            prvTabelleCelleContNum.Param(2) = drcanc(i).Item("PosCol", DataRowVersion.Original)
            prvTabelleCelleContNum.ExecDirectCommand(AvaiableOperationType.DB_DELETE)

            prvTabelleCelleContNum.WhereString = ""
            prvTabelleCelleContNum.UseWhereForUpdate = False
        Next

        ' Child rows are gone by now, and the helper then deletes the TabelleCelle rows still
        ' marked Deleted in the internal table.
        prvTabelleCelle.Update(GetIntDataTable, False, AvaiableOperationType.DB_DELETE)

        'accetto le cancellazioni su TabelleCelle
        For i As Integer = 0 To drcanc.GetUpperBound(0)
            drcanc(i).AcceptChanges()
        Next

        ' TabelleCelle rows for new cells are written before their content and formula rows, which
        ' use the same Codice, PosRiga and PosCol.
        prvTabelleCelle.Update(GetIntDataTable, False, AvaiableOperationType.DB_INSERT)

        ' Rows still in the Added state after the TabelleCelle insert get their formula and
        ' content rows here.
        Dim dra() As DataRow = SelectRowChanged(DataRowState.Added)
        For i As Integer = 0 To dra.GetUpperBound(0)

            'se il contenuto è formula inserisco TabelleCelleForm
            If dra(i).Item("Formula").ToString.Trim(" "c) <> "" Then
                With prvTabelleCelleForm
                    .Param(0) = dra(i).Item("Codice")
                    .Param(1) = dra(i).Item("PosRiga")
                    .Param(2) = dra(i).Item("PosCol")
                    .Param(3) = 1
                    .Param(4) = dra(i).Item("Formula")
                    .ExecDirectCommand(AvaiableOperationType.DB_INSERT)
                    dra(i).Item("ThereIsForm") = dra(i).Item("Codice")
                End With
            End If
            If dra(i).Item("FormulaControllo").ToString.Trim(" "c) <> "" Then
                With prvTabelleCelleForm
                    .Param(0) = dra(i).Item("Codice")
                    .Param(1) = dra(i).Item("PosRiga")
                    .Param(2) = dra(i).Item("PosCol")
                    .Param(3) = 2
                    .Param(4) = dra(i).Item("FormulaControllo")
                    .ExecDirectCommand(AvaiableOperationType.DB_INSERT)
                    dra(i).Item("ThereIsFormC") = dra(i).Item("Codice")
                End With
            End If
            If dra(i).Item("FormulaCambio").ToString.Trim(" "c) <> "" Then
                With prvTabelleCelleForm
                    .Param(0) = dra(i).Item("Codice")
                    .Param(1) = dra(i).Item("PosRiga")
                    .Param(2) = dra(i).Item("PosCol")
                    .Param(3) = 3
                    .Param(4) = dra(i).Item("FormulaCambio")
                    .ExecDirectCommand(AvaiableOperationType.DB_INSERT)
                    dra(i).Item("ThereIsFormCa") = dra(i).Item("Codice")
                End With
            End If

            ' Kind 1 gets a text row in the current translation. Every other kind gets a numeric
            ' row, which holds the default zero values unless the row was edited.
            If dra(i).Item("TipoContenuto") = 1 Then
                With prvTabelleCelleContTesto
                    .Param(0) = dra(i).Item("Codice")
                    .Param(1) = dra(i).Item("PosRiga")
                    .Param(2) = dra(i).Item("PosCol")
                    .Param(3) = dra(i).Item("CodTraduzione")
                    .Param(4) = dra(i).Item("Contenuto")
                    .ExecDirectCommand(AvaiableOperationType.DB_INSERT)
                    dra(i).Item("ThereIsTrad") = dra(i).Item("Codice")
                End With
            Else
                With prvTabelleCelleContNum
                    .Param(0) = dra(i).Item("Codice")
                    .Param(1) = dra(i).Item("PosRiga")
                    .Param(2) = dra(i).Item("PosCol")
                    .Param(3) = dra(i).Item("Valore1")
                    .Param(4) = dra(i).Item("Valore2")
                    .ExecDirectCommand(AvaiableOperationType.DB_INSERT)
                    dra(i).Item("ThereIsNum") = dra(i).Item("Codice")
                End With
            End If

            ' PrevTipoCont and the ThereIs* markers set above make a later Update treat this cell
            ' like a loaded one.
            dra(i).Item("PrevTipoCont") = dra(i).Item("TipoContenuto")

            dra(i).AcceptChanges()

        Next


    End Function

    ''' <summary>
    ''' Fills DescCol and Cella (for example "B3") whenever a row is added, rolled back, or changed
    ''' in PosCol or PosRiga.
    ''' </summary>
    Private Sub dt_RowChanged(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs) Handles dt.RowChanged
        ' Writes made further down raise RowChanged again; this flag turns those nested calls into
        ' no-ops.
        If IsChanging = True Then Exit Sub

        If e.Action = DataRowAction.Add Or e.Action = DataRowAction.Change Or e.Action = DataRowAction.Rollback Then
            ' A row without an Original version is new. An existing row is relabelled only when
            ' PosCol or PosRiga differs from its Original value.
            If e.Row.HasVersion(DataRowVersion.Original) = False OrElse (e.Row.HasVersion(DataRowVersion.Original) = True AndAlso (e.Row.Item("PosCol") <> e.Row.Item("PosCol", DataRowVersion.Original) OrElse e.Row.Item("PosRiga") <> e.Row.Item("PosRiga", DataRowVersion.Original))) Then
                IsChanging = True
                Try
                    ' The column letters come first and the row number is appended: PosCol 2 and
                    ' PosRiga 3 give DescCol "B" and Cella "B3". Any failure is shown in a message
                    ' box rather than raised, and the flag is cleared after the Try either way.
                    e.Row.Item("DescCol") = CalcColLabelFromNumber(e.Row.Item("PosCol"))
                    e.Row.Item("Cella") = e.Row.Item("DescCol") & e.Row.Item("PosRiga").ToString
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
                IsChanging = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Converts a 1-based column number to spreadsheet letters in bijective base 26, building the
    ''' label from right to left. For 28: Number becomes 27, and 27 Mod 26 = 1 gives "B". Then
    ''' Fix(27/26) - 1 = 0 loops once more, 0 gives "A", and Fix(0/26) - 1 = -1 stops the loop, so
    ''' the result is "AB". 26 gives "Z" and 27 gives "AA".
    ''' </summary>
    Public Shared Function CalcColLabelFromNumber(ByVal Number As Integer) As String
        Dim ColLabel As String, Mod26 As Integer
        Number = Number - 1
        Do
            Mod26 = Number Mod 26
            ' 65 is the character code of "A", so remainders 0 to 25 map to A to Z.
            ColLabel = Chr(Mod26 + 65) & ColLabel
            ' Subtracting 1 after the division removes the zero digit, and it is also what brings
            ' Number below zero to end the loop; with a plain division, 0 would stay 0 forever.
            Number = Fix(Number / 26) - 1
        Loop While Number >= 0

        CalcColLabelFromNumber = ColLabel
    End Function

    ''' <summary>
    ''' Returns a detached row with the internal table's schema and a copy of Row's values. NewRow
    ''' does not add it, so the caller must add it before it can be saved.
    ''' </summary>
    Public Overloads Function CloneRow(ByRef Row As DataRow) As DataRow
        CloneRow = GetIntDataTable.NewRow
        CloneRow.ItemArray = Row.ItemArray

    End Function

    ''' <summary>
    ''' Declared Shadows, so this version runs only when called through a DETabellaCelle reference,
    ''' not through a base-typed one.
    ''' </summary>
    Public Shadows Sub SetCurrentRow(ByRef CurrentRow As DataRow)
        MyBase.uncheckedMoveTo(CurrentRow)
    End Sub
    ''' <summary>
    ''' Opens NumeroDiRighe empty rows at Posizione by shifting every row at or after it in table
    ''' CodiceTabella: Posizione 3 and NumeroDiRighe 2 move rows 3, 4 and 5 to 5, 6 and 7. It works
    ''' directly in the database on all six cell tables, including TabelleCelleEtichette, which the
    ''' join never reads, so the loaded DataTable is left as it was.
    ''' </summary>
    Public Function InsertRows(ByVal CodiceTabella As Integer, ByVal Posizione As Integer, ByVal NumeroDiRighe As Integer) As Integer
        Dim sInsert As String
        sInsert = "UPDATE @4 SET PosRiga=PosRiga+@1 WHERE Codice=@2 And PosRiga>=@3"

        ' The placeholders are replaced as text, so the integers land in the SQL as literals, and
        ' @4 is filled last, once per table.
        sInsert = sInsert.Replace("@1", NumeroDiRighe.ToString)
        sInsert = sInsert.Replace("@2", CodiceTabella.ToString)
        sInsert = sInsert.Replace("@3", Posizione.ToString)

        InsertCmd.CommandText = sInsert.Replace("@4", "TabelleCelle")
        InsertCmd.ExecuteNonQuery()
        InsertCmd.CommandText = sInsert.Replace("@4", "TabelleCelleContNum")
        InsertCmd.ExecuteNonQuery()
        InsertCmd.CommandText = sInsert.Replace("@4", "TabelleCelleContTesto")
        InsertCmd.ExecuteNonQuery()
        InsertCmd.CommandText = sInsert.Replace("@4", "TabelleCelleForm")
        InsertCmd.ExecuteNonQuery()
        InsertCmd.CommandText = sInsert.Replace("@4", "TabelleCelleUnione")
        InsertCmd.ExecuteNonQuery()
        InsertCmd.CommandText = sInsert.Replace("@4", "TabelleCelleEtichette")
        InsertCmd.ExecuteNonQuery()

    End Function
    ''' <summary>
    ''' The same shift on PosCol: Posizione 2 and NumeroDiColonne 1 move column 2 and every later
    ''' column one place right, leaving column 2 (B) empty.
    ''' </summary>
    Public Function InsertColumns(ByVal CodiceTabella As Integer, ByVal Posizione As Integer, ByVal NumeroDiColonne As Integer) As Integer
        Dim sInsert As String
        sInsert = "UPDATE @4 SET PosCol=PosCol+@1 WHERE Codice=@2 And PosCol>=@3"

        sInsert = sInsert.Replace("@1", NumeroDiColonne.ToString)
        sInsert = sInsert.Replace("@2", CodiceTabella.ToString)
        sInsert = sInsert.Replace("@3", Posizione.ToString)

        InsertCmd.CommandText = sInsert.Replace("@4", "TabelleCelle")
        InsertCmd.ExecuteNonQuery()
        InsertCmd.CommandText = sInsert.Replace("@4", "TabelleCelleContNum")
        InsertCmd.ExecuteNonQuery()
        InsertCmd.CommandText = sInsert.Replace("@4", "TabelleCelleContTesto")
        InsertCmd.ExecuteNonQuery()
        InsertCmd.CommandText = sInsert.Replace("@4", "TabelleCelleForm")
        InsertCmd.ExecuteNonQuery()
        InsertCmd.CommandText = sInsert.Replace("@4", "TabelleCelleUnione")
        InsertCmd.ExecuteNonQuery()
        InsertCmd.CommandText = sInsert.Replace("@4", "TabelleCelleEtichette")
        InsertCmd.ExecuteNonQuery()

    End Function
    ''' <summary>
    ''' Removes rows from Posizione up to but not including Posizione + NumeroDiRighe, then moves
    ''' the rest up: Posizione 3 with 2 rows deletes rows 3 and 4 and moves 5 and 6 to 3 and 4. The
    ''' delete must run first, because the shift condition PosRiga &gt;= Posizione would otherwise
    ''' also move rows 3 and 4 onto 1 and 2.
    ''' </summary>
    Public Function DeleteRows(ByVal CodiceTabella As Integer, ByVal Posizione As Integer, ByVal NumeroDiRighe As Integer) As Integer
        Dim sInsert As String
        sInsert = "DELETE FROM @4 WHERE Codice=@2 AND PosRiga>=@5 AND PosRiga<@6"

        sInsert = sInsert.Replace("@2", CodiceTabella.ToString)
        sInsert = sInsert.Replace("@5", Posizione.ToString)
        sInsert = sInsert.Replace("@6", (Posizione + NumeroDiRighe).ToString)

        DeleteCmd.CommandText = sInsert.Replace("@4", "TabelleCelle")
        DeleteCmd.ExecuteNonQuery()
        DeleteCmd.CommandText = sInsert.Replace("@4", "TabelleCelleContNum")
        DeleteCmd.ExecuteNonQuery()
        DeleteCmd.CommandText = sInsert.Replace("@4", "TabelleCelleContTesto")
        DeleteCmd.ExecuteNonQuery()
        DeleteCmd.CommandText = sInsert.Replace("@4", "TabelleCelleForm")
        DeleteCmd.ExecuteNonQuery()
        DeleteCmd.CommandText = sInsert.Replace("@4", "TabelleCelleUnione")
        DeleteCmd.ExecuteNonQuery()
        DeleteCmd.CommandText = sInsert.Replace("@4", "TabelleCelleEtichette")
        DeleteCmd.ExecuteNonQuery()

        'aggiornamento
        sInsert = "UPDATE @4 SET PosRiga=PosRiga-@1 WHERE Codice=@2 And PosRiga>=@3"

        sInsert = sInsert.Replace("@1", NumeroDiRighe.ToString)
        sInsert = sInsert.Replace("@2", CodiceTabella.ToString)
        sInsert = sInsert.Replace("@3", Posizione.ToString)

        DeleteCmd.CommandText = sInsert.Replace("@4", "TabelleCelle")
        DeleteCmd.ExecuteNonQuery()
        DeleteCmd.CommandText = sInsert.Replace("@4", "TabelleCelleContNum")
        DeleteCmd.ExecuteNonQuery()
        DeleteCmd.CommandText = sInsert.Replace("@4", "TabelleCelleContTesto")
        DeleteCmd.ExecuteNonQuery()
        DeleteCmd.CommandText = sInsert.Replace("@4", "TabelleCelleForm")
        DeleteCmd.ExecuteNonQuery()
        DeleteCmd.CommandText = sInsert.Replace("@4", "TabelleCelleUnione")
        DeleteCmd.ExecuteNonQuery()
        DeleteCmd.CommandText = sInsert.Replace("@4", "TabelleCelleEtichette")
        DeleteCmd.ExecuteNonQuery()

    End Function
    ''' <summary>
    ''' Column counterpart of DeleteRows, with the same delete-then-shift order, on PosCol.
    ''' </summary>
    Public Function DeleteColumns(ByVal CodiceTabella As Integer, ByVal Posizione As Integer, ByVal NumeroDiColonne As Integer) As Integer
        Dim sInsert As String
        sInsert = "DELETE FROM @4 WHERE Codice=@2 AND PosCol>=@5 AND PosCol<@6"

        sInsert = sInsert.Replace("@2", CodiceTabella.ToString)
        sInsert = sInsert.Replace("@5", Posizione.ToString)
        sInsert = sInsert.Replace("@6", (Posizione + NumeroDiColonne).ToString)

        DeleteCmd.CommandText = sInsert.Replace("@4", "TabelleCelle")
        DeleteCmd.ExecuteNonQuery()
        DeleteCmd.CommandText = sInsert.Replace("@4", "TabelleCelleContNum")
        DeleteCmd.ExecuteNonQuery()
        DeleteCmd.CommandText = sInsert.Replace("@4", "TabelleCelleContTesto")
        DeleteCmd.ExecuteNonQuery()
        DeleteCmd.CommandText = sInsert.Replace("@4", "TabelleCelleForm")
        DeleteCmd.ExecuteNonQuery()
        DeleteCmd.CommandText = sInsert.Replace("@4", "TabelleCelleUnione")
        DeleteCmd.ExecuteNonQuery()
        DeleteCmd.CommandText = sInsert.Replace("@4", "TabelleCelleEtichette")
        DeleteCmd.ExecuteNonQuery()

        'aggiornamento
        sInsert = "UPDATE @4 SET PosCol=PosCol-@1 WHERE Codice=@2 And PosCol>=@3"

        sInsert = sInsert.Replace("@1", NumeroDiColonne.ToString)
        sInsert = sInsert.Replace("@2", CodiceTabella.ToString)
        sInsert = sInsert.Replace("@3", Posizione.ToString)

        DeleteCmd.CommandText = sInsert.Replace("@4", "TabelleCelle")
        DeleteCmd.ExecuteNonQuery()
        DeleteCmd.CommandText = sInsert.Replace("@4", "TabelleCelleContNum")
        DeleteCmd.ExecuteNonQuery()
        DeleteCmd.CommandText = sInsert.Replace("@4", "TabelleCelleContTesto")
        DeleteCmd.ExecuteNonQuery()
        DeleteCmd.CommandText = sInsert.Replace("@4", "TabelleCelleForm")
        DeleteCmd.ExecuteNonQuery()
        DeleteCmd.CommandText = sInsert.Replace("@4", "TabelleCelleUnione")
        DeleteCmd.ExecuteNonQuery()
        DeleteCmd.CommandText = sInsert.Replace("@4", "TabelleCelleEtichette")
        DeleteCmd.ExecuteNonQuery()

    End Function
    ''' <summary>
    ''' Rewrites formula text only for modified rows that already have at least one formula row, in
    ''' ascending row and column order. It only updates and never inserts or deletes, so a blank
    ''' formula is stored as blank text. Each row is accepted afterwards, so a later Update no
    ''' longer selects it as modified.
    ''' </summary>
    Public Sub UpdateFormula()
        prvTabelleCelleForm.ParameterType = ParameterTypeAvaiable.EXTERNAL
        Dim d() As DataRow = GetIntDataTable.Select("(NOT ThereIsForm IS NULL) OR (NOT ThereIsFormC IS NULL) OR (NOT ThereIsFormCa IS NULL)", "PosRiga,PosCol", DataViewRowState.ModifiedCurrent)
        For i As Integer = 0 To d.GetUpperBound(0)
            'posizionatura dati per delete 
            prvTabelleCelleForm.Param(0) = d(i)("Codice")
            prvTabelleCelleForm.Param(1) = d(i)("PosRiga")
            prvTabelleCelleForm.Param(2) = d(i)("PosCol")
            prvTabelleCelleForm.Param(3) = 1
            ' Slot 4 starts empty and slots 5 to 7 hold the Original key; each kind below sets
            ' slots 3, 4 and 8 before its update.
            prvTabelleCelleForm.Param(4) = ""
            prvTabelleCelleForm.Param(5) = d(i)("Codice", DataRowVersion.Original)
            prvTabelleCelleForm.Param(6) = d(i)("PosRiga", DataRowVersion.Original)
            prvTabelleCelleForm.Param(7) = d(i)("PosCol", DataRowVersion.Original)
            'formula
            If Not IsDBNull(d(i)("ThereIsForm")) Then
                prvTabelleCelleForm.Param(3) = 1
                prvTabelleCelleForm.Param(4) = d(i)("Formula")
                prvTabelleCelleForm.Param(8) = 1
                prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.DB_UPDATE)
            End If
            'controllo
            If Not IsDBNull(d(i)("ThereIsFormC")) Then
                prvTabelleCelleForm.Param(3) = 2
                prvTabelleCelleForm.Param(4) = d(i)("FormulaControllo")
                prvTabelleCelleForm.Param(8) = 2
                prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.DB_UPDATE)
            End If
            'cambio
            If Not IsDBNull(d(i)("ThereIsFormCa")) Then
                prvTabelleCelleForm.Param(3) = 3
                prvTabelleCelleForm.Param(4) = d(i)("FormulaCambio")
                prvTabelleCelleForm.Param(8) = 3
                prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.DB_UPDATE)
            End If
            d(i).AcceptChanges()
        Next
    End Sub

    ''' <summary>
    ''' Sends the statement as plain SQL through tranCmd; every command and helper in this class
    ''' works on the same connection.
    ''' </summary>
    Public Sub BeginTrans()
        tranCmd.CommandText = "BEGIN TRANSACTION"
        tranCmd.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Pairs with a BeginTrans issued earlier on the same connection.
    ''' </summary>
    Public Sub CommitTrans()
        tranCmd.CommandText = "COMMIT TRANSACTION"
        tranCmd.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Also pairs with BeginTrans and undoes the database writes made since then. The in-memory
    ''' rows keep the changes they already accepted.
    ''' </summary>
    Public Sub RollbackTrans()
        tranCmd.CommandText = "ROLLBACK TRANSACTION"
        tranCmd.ExecuteNonQuery()
    End Sub

End Class
