' Maps the cells of a stored table grid onto one editable DataTable and writes edits back to each
' physical table separately. The data is loaded through a single join over a main cell table and
' its text, numeric, formula and merge side tables. The constructor sets the join, key and field
' lists and builds three helper table objects. Update and UpdateDesc walk the changed rows and
' choose insert, update or delete for each side table from the ThereIs* and PrevTipoCont columns
' the join supplies. InsertRows, InsertColumns, DeleteRows and DeleteColumns shift or remove
' positions directly in the database, and a RowChanged handler keeps the spreadsheet-style DescCol
' and Cella labels in step with PosCol and PosRiga.
Imports AppDb
Imports AppDBBaseClass
Namespace AppBase
''' <summary>
''' Cells are keyed by Codice, PosRiga and PosCol. Each loaded row carries both the editable values
''' and marker columns that record which side-table rows existed when the data was read.
''' </summary>
Public Class DETabellaCelle
    Inherits AppDbTable

    ''' <summary>
    ''' Translation code given to the constructor. The same value is concatenated into the join
    ''' text, so only the text rows of that translation are loaded.
    ''' </summary>
    Private prvCodiceTraduzione As Integer
    ''' <summary>
    ''' Writes the main cell table. Its field list names only that table's own columns, not the
    ''' join-only columns of the shared DataTable.
    ''' </summary>
    Private prvTabelleCelle As TabelleCelle
    ''' <summary>
    ''' Writes the numeric values row by row through ExecDirectCommand, using positional Param
    ''' values set in Update and UpdateDesc.
    ''' </summary>
    Private prvTabelleCelleContNum As TabelleCelleContNum
    ''' <summary>
    ''' Writes one text row per cell and translation. Its Param 3 and Param 8 carry the current and
    ''' original CodTraduzione.
    ''' </summary>
    Private prvTabelleCelleContTesto As TabelleCelleContTesto
    ''' <summary>
    ''' One object serves all three formula kinds. Param 3 and Param 8 carry the TipoFormula value
    ''' 1, 2 or 3, which tells the rows of one cell apart.
    ''' </summary>
    Private prvTabelleCelleForm As TabelleCelleForm

    ''' <summary>
    ''' CodiceTraduzione becomes part of the join text at construction time, so loading a different
    ''' translation takes a new instance.
    ''' </summary>
    Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal CodiceTraduzione As Integer)
        MyBase.New(DataAdapterConn, Name, True)

        ' The LEFT OUTER JOINs keep every TC row even when it has no side rows. Joining
        ' TabelleCelleForm three times, with TipoFormula 1, 2 and 3, turns a cell's formula rows
        ' into three columns of one result row. The translation filter sits in the ON clause
        ' rather than in a WHERE, so a cell with no text in this translation still appears, with
        ' null text columns.
        FromString = "((((((TabelleCelle TC LEFT OUTER JOIN TabelleCelleContNum TCN ON TC.Codice=TCN.Codice And TC.PosRiga=TCN.PosRiga And TC.PosCol=TCN.PosCol) LEFT OUTER JOIN TabelleCelleContTesto TCT ON TC.Codice=TCT.Codice And TC.PosRiga=TCT.PosRiga And TC.PosCol=TCT.PosCol And TCT.CodTraduzione=" & CodiceTraduzione.ToString & ") LEFT OUTER JOIN TabelleCelleForm TCF ON TC.Codice=TCF.Codice And TC.PosRiga=TCF.PosRiga And TC.PosCol=TCF.PosCol And TCF.TipoFormula=1) LEFT OUTER JOIN TabelleCelleForm TCFC ON TC.Codice=TCFC.Codice And TC.PosRiga=TCFC.PosRiga And TC.PosCol=TCFC.PosCol And TCFC.TipoFormula=2) LEFT OUTER JOIN TabelleCelleForm TCFCM ON TC.Codice=TCFCM.Codice And TC.PosRiga=TCFCM.PosRiga And TC.PosCol=TCFCM.PosCol And TCFCM.TipoFormula=3) LEFT OUTER JOIN TabelleCelleUnione TCU ON TC.Codice=TCU.Codice AND TC.PosRiga=TCU.PosRiga AND TC.PosCol=TCU.PosCol)"
        ' Key column names are given without alias prefixes, matching the column names of the
        ' result rather than the join aliases.
        KeyFieldsList = "Codice,PosRiga,PosCol"
        OrderFieldsList = "TC.Codice,TC.PosRiga,TC.PosCol"
        ' Each ThereIs* column takes a side table's Codice, so it is null exactly when no matching
        ' side row existed at load; the save methods read these to choose between insert and
        ' update or delete. PrevTipoCont copies TipoContenuto at load so that a later change of
        ' content type can be detected. PValore1 and PValore2 hold a second copy of the two
        ' numeric values.
        FieldsNameList = "TC.Codice,TC.PosRiga,TC.PosCol,TC.TipoContenuto,TC.AppCambioRidDec,TCN.Valore1,TCN.Valore2,TCN.Valore1 AS PValore1,TCN.Valore2 AS PValore2,TCT.CodTraduzione,TCT.Contenuto,TCF.Formula AS Formula,TCFC.Formula AS FormulaControllo,TCFCM.Formula AS FormulaCambio,TC.TipoContenuto AS PrevTipoCont,TCT.Codice AS ThereIsTrad,TCN.Codice AS ThereIsNum,TCF.Codice AS ThereIsForm,TCFC.Codice AS ThereIsFormC,TCFCM.Codice AS ThereIsFormCa,TCU.Codice AS ThereIsUnion,TCU.Lunghezza,TCU.Larghezza,TC.NumeroDecimali,TC.Bordo,TC.Allineamento,TC.CodStile"

        prvCodiceTraduzione = CodiceTraduzione

        ' Each helper gets its own field list. The Param positions 0 to 4 filled in the save
        ' methods follow the same column order as these lists, and positions 5 onward carry the
        ' row's original key values.
        prvTabelleCelle = New TabelleCelle(DataAdapterConn, "TabelleCelle_DE")
        prvTabelleCelle.FieldsNameList = "Codice,PosRiga,PosCol,TipoContenuto,NumeroDecimali,AppCambioRidDec,Bordo,Allineamento,CodStile"
        prvTabelleCelleContTesto = New TabelleCelleContTesto(DataAdapterConn, "TabelleCelleTesto_DE")
        prvTabelleCelleContTesto.FieldsNameList = "Codice,PosRiga,PosCol,CodTraduzione,Contenuto"
        prvTabelleCelleContNum = New TabelleCelleContNum(DataAdapterConn, "TabelleCelleNum_DE")
        prvTabelleCelleContNum.FieldsNameList = "Codice,PosRiga,PosCol,Valore1,Valore2"
        prvTabelleCelleForm = New TabelleCelleForm(DataAdapterConn, "TabelleCelleNum_DE")
        prvTabelleCelleForm.FieldsNameList = "Codice,PosRiga,PosCol,TipoFormula,Formula"

        ' Default values by column name, for the base class to use when LoadDefaultValue is on:
        ' NumeroDecimali -1, Bordo 0, both numeric values 0 and AppCambioRidDec "T".
        LoadDefaultValue = True
        DefaultValues("AppCambioRidDec") = "T"
        DefaultValues("NumeroDecimali") = -1
        DefaultValues("Bordo") = 0
        DefaultValues("Valore1") = 0
        DefaultValues("Valore2") = 0

        ' dt is declared WithEvents, so assigning it here is what attaches dt_RowChanged to this
        ' table's RowChanged event.
        dt = GetIntDataTable()
        ' Three separate commands share the constructor's connection. InsertCmd serves the
        ' position shifts of InsertRows and InsertColumns, DeleteCmd serves DeleteRows and
        ' DeleteColumns, and tranCmd carries the transaction statements.
        InsertCmd = New AppDbCommand(DataAdapterConn.ProviderType)
        InsertCmd.Connection = DataAdapterConn
        DeleteCmd = New AppDbCommand(DataAdapterConn.ProviderType)
        DeleteCmd.Connection = DataAdapterConn
        tranCmd = New AppDbCommand(DataAdapterConn.ProviderType)
        tranCmd.Connection = DataAdapterConn
    End Sub
    ''' <summary>
    ''' Exposes the base class's internal table, the same table that the save methods select their
    ''' changed rows from.
    ''' </summary>
    Public Function GetDataTable() As DataTable
        GetDataTable = GetIntDataTable()
    End Function

    ''' <summary>
    ''' Adds the display columns before the base load, so that if rows arrive during that call,
    ''' dt_RowChanged can already write DescCol and Cella. DataColumnCollection throws when a column
    ''' name is added twice, so a second call on the same instance raises an exception.
    ''' </summary>
    Public Overrides Function GetTable()
        dt.Columns.Add("DescCol", GetType(String))
        dt.Columns.Add("Cella", GetType(String))
        dt.Columns.Add("Formato", GetType(String))
        MyBase.GetTable()
    End Function
    ''' <summary>
    ''' Steps run in this order: main-table inserts and updates, side-table writes for modified
    ''' rows, side-table deletes for deleted rows, side-table inserts for added rows, the main-table
    ''' delete, and only then AcceptChanges on the deleted rows. As a result, a new cell's side rows
    ''' are written after its main row, and a removed cell's side rows are removed before its main
    ''' row.
    ''' </summary>
    Public Overrides Function Update()
        prvTabelleCelle.Update(GetIntDataTable, False, AvaiableOperationType.Inserisci Or AvaiableOperationType.Aggiorna)
        ' Index mode means the Param values below are matched by position rather than by name.
        prvTabelleCelleContNum.ParameterType = ParameterTypeAvaiable.Index
        prvTabelleCelleContTesto.ParameterType = ParameterTypeAvaiable.Index
        prvTabelleCelleForm.ParameterType = ParameterTypeAvaiable.Index
        ' These rows already had their main-table columns handed to the helper by the first call,
        ' so this loop deals only with the side tables.
        Dim d() As DataRow = SelectRowChanged(DataRowState.Modified)
        For i As Integer = 0 To d.GetUpperBound(0)
            prvTabelleCelleContTesto.Param(0) = d(i)("Codice")
            prvTabelleCelleContTesto.Param(1) = d(i)("PosRiga")
            prvTabelleCelleContTesto.Param(2) = d(i)("PosCol")
            prvTabelleCelleContTesto.Param(3) = d(i)("CodTraduzione")
            prvTabelleCelleContTesto.Param(4) = d(i)("Contenuto")
            ' Original key values let a cell whose position was edited be found under its old key.
            ' The original CodTraduzione completes the text table's match.
            prvTabelleCelleContTesto.Param(5) = d(i)("Codice", DataRowVersion.Original)
            prvTabelleCelleContTesto.Param(6) = d(i)("PosRiga", DataRowVersion.Original)
            prvTabelleCelleContTesto.Param(7) = d(i)("PosCol", DataRowVersion.Original)
            prvTabelleCelleContTesto.Param(8) = d(i)("CodTraduzione", DataRowVersion.Original)
            prvTabelleCelleContNum.Param(0) = d(i)("Codice")
            prvTabelleCelleContNum.Param(1) = d(i)("PosRiga")
            prvTabelleCelleContNum.Param(2) = d(i)("PosCol")
            prvTabelleCelleContNum.Param(3) = d(i)("Valore1")
            prvTabelleCelleContNum.Param(4) = d(i)("Valore2")
            prvTabelleCelleContNum.Param(5) = d(i)("Codice", DataRowVersion.Original)
            prvTabelleCelleContNum.Param(6) = d(i)("PosRiga", DataRowVersion.Original)
            prvTabelleCelleContNum.Param(7) = d(i)("PosCol", DataRowVersion.Original)
            ' TipoContenuto 1 pairs with the text table, and 2 or 3 with the numeric table. Any
            ' other value matches no case and leaves both side tables untouched, though the
            ' formula steps still run.
            Select Case d(i)("TipoContenuto")
                Case 1
                    ' The type is unchanged, so the text row is inserted when none was loaded
                    ' (ThereIsTrad null) and updated otherwise. Setting ThereIsTrad to the cell's
                    ' Codice records that the row now exists, so a later save updates it instead
                    ' of inserting it again.
                    If d(i)("PrevTipoCont") = 1 Then
                        If IsDBNull(d(i)("ThereIsTrad")) Then
                            prvTabelleCelleContTesto.ExecDirectCommand(AvaiableOperationType.Inserisci)
                            d(i)("ThereIsTrad") = d(i)("Codice")
                        Else
                            prvTabelleCelleContTesto.ExecDirectCommand(AvaiableOperationType.Aggiorna)
                        End If
                    Else
                        ' The cell switched to text: its text row is inserted, its numeric row is
                        ' deleted, and the check and change formulas are blanked. The formula
                        ' steps below then delete those blanked kinds, because their markers are
                        ' set and the text is empty. Example: a type 2 cell with a check formula,
                        ' saved as type 1, loses both its numeric row and its kind 2 formula row
                        ' in this same pass.
                        prvTabelleCelleContTesto.ExecDirectCommand(AvaiableOperationType.Inserisci)
                        d(i)("ThereIsTrad") = d(i)("Codice")

                        prvTabelleCelleContNum.ExecDirectCommand(AvaiableOperationType.Elimina)
                        d(i)("ThereIsNum") = DBNull.Value

                        d(i)("FormulaControllo") = ""
                        d(i)("FormulaCambio") = ""

                    End If
                Case 2, 3
                    ' A switch between 2 and 3 counts as the same kind here, so only the numeric
                    ' row is inserted or updated.
                    If (d(i)("PrevTipoCont") = 2) Or (d(i)("PrevTipoCont") = 3) Then
                        If IsDBNull(d(i)("ThereIsNum")) Then
                            prvTabelleCelleContNum.ExecDirectCommand(AvaiableOperationType.Inserisci)
                            d(i)("ThereIsNum") = d(i)("Codice")
                        Else
                            prvTabelleCelleContNum.ExecDirectCommand(AvaiableOperationType.Aggiorna)
                        End If
                    Else
                        ' The cell switched to numeric from text or another type: the numeric row
                        ' is inserted and the text row deleted. Formulas are not cleared in this
                        ' direction.
                        prvTabelleCelleContNum.ExecDirectCommand(AvaiableOperationType.Inserisci)
                        d(i)("ThereIsNum") = d(i)("Codice")

                        prvTabelleCelleContTesto.ExecDirectCommand(AvaiableOperationType.Elimina)
                        d(i)("ThereIsTrad") = DBNull.Value
                    End If
            End Select
            ' Updated before AcceptChanges, so the next save compares against the type just
            ' written.
            d(i)("PrevTipoCont") = d(i)("TipoContenuto")
            ' The same three-way rule is applied to formula kinds 1, 2 and 3 in turn. Only Param
            ' 3, 4 and 8 change between kinds, while the current and original key stay in the
            ' other positions.
            prvTabelleCelleForm.Param(0) = d(i)("Codice")
            prvTabelleCelleForm.Param(1) = d(i)("PosRiga")
            prvTabelleCelleForm.Param(2) = d(i)("PosCol")
            prvTabelleCelleForm.Param(3) = 1
            prvTabelleCelleForm.Param(4) = d(i)("Formula")
            prvTabelleCelleForm.Param(5) = d(i)("Codice", DataRowVersion.Original)
            prvTabelleCelleForm.Param(6) = d(i)("PosRiga", DataRowVersion.Original)
            prvTabelleCelleForm.Param(7) = d(i)("PosCol", DataRowVersion.Original)
            prvTabelleCelleForm.Param(8) = 1
            ' With no row loaded, a row is inserted only if the text has characters other than
            ' spaces. With a row present, blank text deletes it and anything else updates it.
            ' DBNull.ToString yields "", so a null formula counts as blank, and Trim(" ") strips
            ' only spaces, so a formula of tabs counts as non-blank.
            If IsDBNull(d(i)("ThereIsForm")) Then
                If d(i)("Formula").ToString.Trim(" ") <> "" Then
                    prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.Inserisci)
                    d(i)("ThereIsForm") = d(i)("Codice")
                End If
            Else
                If d(i)("Formula").ToString.Trim(" ") = "" Then
                    prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.Elimina)
                    d(i)("ThereIsForm") = DBNull.Value
                Else
                    prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.Aggiorna)
                End If
            End If
            'controllo
            prvTabelleCelleForm.Param(3) = 2
            prvTabelleCelleForm.Param(4) = d(i)("FormulaControllo")
            prvTabelleCelleForm.Param(8) = 2
            If IsDBNull(d(i)("ThereIsFormC")) Then
                If d(i)("FormulaControllo").ToString.Trim(" ") <> "" Then
                    prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.Inserisci)
                    d(i)("ThereIsFormC") = d(i)("Codice")
                End If
            Else
                If d(i)("FormulaControllo").ToString.Trim(" ") = "" Then
                    prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.Elimina)
                    d(i)("ThereIsFormC") = DBNull.Value
                Else
                    prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.Aggiorna)
                End If
            End If
            'cambio
            prvTabelleCelleForm.Param(3) = 3
            prvTabelleCelleForm.Param(4) = d(i)("FormulaCambio")
            prvTabelleCelleForm.Param(8) = 3
            If IsDBNull(d(i)("ThereIsFormCa")) Then
                If d(i)("FormulaCambio").ToString.Trim(" ") <> "" Then
                    prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.Inserisci)
                    d(i)("ThereIsFormCa") = d(i)("Codice")
                End If
            Else
                If d(i)("FormulaCambio").ToString.Trim(" ") = "" Then
                    prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.Elimina)
                    d(i)("ThereIsFormCa") = DBNull.Value
                Else
                    prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.Aggiorna)
                End If
            End If
            ' AcceptChanges returns the row to Unchanged, including the marker columns set in this
            ' pass, so the row is not selected again as modified by a later save.
            d(i).AcceptChanges()
        Next
        ' Deleted rows expose their values only through DataRowVersion.Original, which is why
        ' every key below is read that way.
        Dim dDel() As DataRow = SelectRowChanged(DataRowState.Deleted)
        For i As Integer = 0 To dDel.GetUpperBound(0)
            ' For deletes, the helper switches to a WHERE on the three key columns only. One
            ' statement therefore removes all three formula kinds for the cell, and likewise every
            ' translation's text row, not just the current one.
            prvTabelleCelleForm.UseWhereForUpdate = True
            prvTabelleCelleForm.WhereString = "Codice=? AND PosRiga=? AND PosCol=?"
            prvTabelleCelleForm.Param(0) = dDel(i)("Codice", DataRowVersion.Original)
            prvTabelleCelleForm.Param(1) = dDel(i)("PosRiga", DataRowVersion.Original)
            prvTabelleCelleForm.Param(2) = dDel(i)("PosCol", DataRowVersion.Original)
            prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.Elimina)
            prvTabelleCelleForm.WhereString = ""
            prvTabelleCelleForm.UseIndexForUpdate = True

            prvTabelleCelleContTesto.UseWhereForUpdate = True
            prvTabelleCelleContTesto.WhereString = "Codice=? AND PosRiga=? AND PosCol=?"
            prvTabelleCelleContTesto.Param(0) = dDel(i)("Codice", DataRowVersion.Original)
            prvTabelleCelleContTesto.Param(1) = dDel(i)("PosRiga", DataRowVersion.Original)
            prvTabelleCelleContTesto.Param(2) = dDel(i)("PosCol", DataRowVersion.Original)
            prvTabelleCelleContTesto.ExecDirectCommand(AvaiableOperationType.Elimina)
            prvTabelleCelleContTesto.WhereString = ""
            prvTabelleCelleContTesto.UseWhereForUpdate = False

            prvTabelleCelleContNum.UseWhereForUpdate = True
            prvTabelleCelleContNum.WhereString = "Codice=? AND PosRiga=? AND PosCol=?"
            prvTabelleCelleContNum.Param(0) = dDel(i)("Codice", DataRowVersion.Original)
            prvTabelleCelleContNum.Param(1) = dDel(i)("PosRiga", DataRowVersion.Original)
            prvTabelleCelleContNum.Param(2) = dDel(i)("PosCol", DataRowVersion.Original)
            prvTabelleCelleContNum.ExecDirectCommand(AvaiableOperationType.Elimina)
            prvTabelleCelleContNum.WhereString = ""
            prvTabelleCelleContNum.UseWhereForUpdate = False
        Next
        ' The added rows' main rows went in with the first call, so only their side rows follow
        ' here.
        d = SelectRowChanged(DataRowState.Added)
        For i As Integer = 0 To d.GetUpperBound(0)
            ' A formula kind is inserted only when its text is non-blank. The text table is used
            ' when TipoContenuto is 1, and the numeric table for any other value.
            If d(i)("Formula").ToString.Trim(" ") <> "" Then
                prvTabelleCelleForm.Param(0) = d(i)("Codice")
                prvTabelleCelleForm.Param(1) = d(i)("PosRiga")
                prvTabelleCelleForm.Param(2) = d(i)("PosCol")
                prvTabelleCelleForm.Param(3) = 1
                prvTabelleCelleForm.Param(4) = d(i)("Formula")
                prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.Inserisci)
                d(i)("ThereIsForm") = d(i)("Codice")
            End If
            'controllo
            If d(i)("FormulaControllo").ToString.Trim(" ") <> "" Then
                prvTabelleCelleForm.Param(0) = d(i)("Codice")
                prvTabelleCelleForm.Param(1) = d(i)("PosRiga")
                prvTabelleCelleForm.Param(2) = d(i)("PosCol")
                prvTabelleCelleForm.Param(3) = 2
                prvTabelleCelleForm.Param(4) = d(i)("FormulaControllo")
                prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.Inserisci)
                d(i)("ThereIsFormC") = d(i)("Codice")
            End If
            'cambio
            If d(i)("FormulaCambio").ToString.Trim(" ") <> "" Then
                prvTabelleCelleForm.Param(0) = d(i)("Codice")
                prvTabelleCelleForm.Param(1) = d(i)("PosRiga")
                prvTabelleCelleForm.Param(2) = d(i)("PosCol")
                prvTabelleCelleForm.Param(3) = 3
                prvTabelleCelleForm.Param(4) = d(i)("FormulaCambio")
                prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.Inserisci)
                d(i)("ThereIsFormCa") = d(i)("Codice")
            End If

            If d(i)("TipoContenuto") = 1 Then
                prvTabelleCelleContTesto.Param(0) = d(i)("Codice")
                prvTabelleCelleContTesto.Param(1) = d(i)("PosRiga")
                prvTabelleCelleContTesto.Param(2) = d(i)("PosCol")
                prvTabelleCelleContTesto.Param(3) = d(i)("CodTraduzione")
                prvTabelleCelleContTesto.Param(4) = d(i)("Contenuto")
                prvTabelleCelleContTesto.ExecDirectCommand(AvaiableOperationType.Inserisci)
                d(i)("ThereIsTrad") = d(i)("Codice")
            Else
                prvTabelleCelleContNum.Param(0) = d(i)("Codice")
                prvTabelleCelleContNum.Param(1) = d(i)("PosRiga")
                prvTabelleCelleContNum.Param(2) = d(i)("PosCol")
                prvTabelleCelleContNum.Param(3) = d(i)("Valore1")
                prvTabelleCelleContNum.Param(4) = d(i)("Valore2")
                prvTabelleCelleContNum.ExecDirectCommand(AvaiableOperationType.Inserisci)
                d(i)("ThereIsNum") = d(i)("Codice")
            End If
            d(i)("PrevTipoCont") = d(i)("TipoContenuto")
            d(i).AcceptChanges()
        Next

        ' The main-table delete pass runs only after the side rows of the deleted cells are gone.
        prvTabelleCelle.Update(GetIntDataTable, False, AvaiableOperationType.Elimina)

        ' AcceptChanges on a Deleted row removes it from the DataTable. It must therefore come
        ' after the main-table delete pass, which is handed the table while those rows are still
        ' in Deleted state.
        For i As Integer = 0 To dDel.GetUpperBound(0)
            dDel(i).AcceptChanges()
        Next

    End Function
    ''' <summary>
    ''' Applies the same per-row rules as Update, in a different order: main-table updates through
    ''' UpdateDesc, then side-table writes for modified rows from the highest position down, then
    ''' deletes, the main-table delete, the main-table inserts, and finally the side rows of added
    ''' cells. Working from the highest position down means that when positions have been moved up,
    ''' each cell is rewritten before the cell below it takes over its old key.
    ''' </summary>
    Public Function UpdateDesc()
        prvTabelleCelle.UpdateDesc(GetIntDataTable, False, AvaiableOperationType.Aggiorna)
        prvTabelleCelleContNum.ParameterType = ParameterTypeAvaiable.Index
        prvTabelleCelleContTesto.ParameterType = ParameterTypeAvaiable.Index
        prvTabelleCelleForm.ParameterType = ParameterTypeAvaiable.Index
        ' DataViewRowState.ModifiedCurrent gives the modified rows sorted by PosRiga and then
        ' PosCol, both descending. Example: cells at (5,2), (5,1) and (3,4) are processed in that
        ' order.
        Dim d() As DataRow = GetIntDataTable.Select("", "PosRiga Desc,PosCol Desc", DataViewRowState.ModifiedCurrent)
        For i As Integer = 0 To d.GetUpperBound(0)
            prvTabelleCelleContTesto.Param(0) = d(i)("Codice")
            prvTabelleCelleContTesto.Param(1) = d(i)("PosRiga")
            prvTabelleCelleContTesto.Param(2) = d(i)("PosCol")
            prvTabelleCelleContTesto.Param(3) = d(i)("CodTraduzione")
            prvTabelleCelleContTesto.Param(4) = d(i)("Contenuto")
            prvTabelleCelleContTesto.Param(5) = d(i)("Codice", DataRowVersion.Original)
            prvTabelleCelleContTesto.Param(6) = d(i)("PosRiga", DataRowVersion.Original)
            prvTabelleCelleContTesto.Param(7) = d(i)("PosCol", DataRowVersion.Original)
            prvTabelleCelleContTesto.Param(8) = d(i)("CodTraduzione", DataRowVersion.Original)

            prvTabelleCelleContNum.Param(0) = d(i)("Codice")
            prvTabelleCelleContNum.Param(1) = d(i)("PosRiga")
            prvTabelleCelleContNum.Param(2) = d(i)("PosCol")
            prvTabelleCelleContNum.Param(3) = d(i)("Valore1")
            prvTabelleCelleContNum.Param(4) = d(i)("Valore2")
            prvTabelleCelleContNum.Param(5) = d(i)("Codice", DataRowVersion.Original)
            prvTabelleCelleContNum.Param(6) = d(i)("PosRiga", DataRowVersion.Original)
            prvTabelleCelleContNum.Param(7) = d(i)("PosCol", DataRowVersion.Original)
            Select Case d(i)("TipoContenuto")
                Case 1
                    If d(i)("PrevTipoCont") = 1 Then
                        If IsDBNull(d(i)("ThereIsTrad")) Then
                            prvTabelleCelleContTesto.ExecDirectCommand(AvaiableOperationType.Inserisci)
                            d(i)("ThereIsTrad") = d(i)("Codice")
                        Else
                            prvTabelleCelleContTesto.ExecDirectCommand(AvaiableOperationType.Aggiorna)
                        End If
                    Else
                        prvTabelleCelleContTesto.ExecDirectCommand(AvaiableOperationType.Inserisci)
                        d(i)("ThereIsTrad") = d(i)("Codice")

                        prvTabelleCelleContNum.ExecDirectCommand(AvaiableOperationType.Elimina)
                        d(i)("ThereIsNum") = DBNull.Value

                        d(i)("FormulaControllo") = ""
                        d(i)("FormulaCambio") = ""

                    End If
                Case 2, 3
                    If (d(i)("PrevTipoCont") = 2) Or (d(i)("PrevTipoCont") = 3) Then
                        If IsDBNull(d(i)("ThereIsNum")) Then
                            prvTabelleCelleContNum.ExecDirectCommand(AvaiableOperationType.Inserisci)
                            d(i)("ThereIsNum") = d(i)("Codice")
                        Else
                            prvTabelleCelleContNum.ExecDirectCommand(AvaiableOperationType.Aggiorna)
                        End If
                    Else
                        prvTabelleCelleContNum.ExecDirectCommand(AvaiableOperationType.Inserisci)
                        d(i)("ThereIsNum") = d(i)("Codice")

                        prvTabelleCelleContTesto.ExecDirectCommand(AvaiableOperationType.Elimina)
                        d(i)("ThereIsTrad") = DBNull.Value
                    End If
            End Select
            d(i)("PrevTipoCont") = d(i)("TipoContenuto")
            prvTabelleCelleForm.Param(0) = d(i)("Codice")
            prvTabelleCelleForm.Param(1) = d(i)("PosRiga")
            prvTabelleCelleForm.Param(2) = d(i)("PosCol")
            prvTabelleCelleForm.Param(3) = 1
            prvTabelleCelleForm.Param(4) = d(i)("Formula")
            prvTabelleCelleForm.Param(5) = d(i)("Codice", DataRowVersion.Original)
            prvTabelleCelleForm.Param(6) = d(i)("PosRiga", DataRowVersion.Original)
            prvTabelleCelleForm.Param(7) = d(i)("PosCol", DataRowVersion.Original)
            prvTabelleCelleForm.Param(8) = 1
            If IsDBNull(d(i)("ThereIsForm")) Then
                If d(i)("Formula").ToString.Trim(" ") <> "" Then
                    prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.Inserisci)
                    d(i)("ThereIsForm") = d(i)("Codice")
                End If
            Else
                If d(i)("Formula").ToString.Trim(" ") = "" Then
                    prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.Elimina)
                    d(i)("ThereIsForm") = DBNull.Value
                Else
                    prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.Aggiorna)
                End If
            End If
            'controllo
            prvTabelleCelleForm.Param(3) = 2
            prvTabelleCelleForm.Param(4) = d(i)("FormulaControllo")
            prvTabelleCelleForm.Param(8) = 2
            If IsDBNull(d(i)("ThereIsFormC")) Then
                If d(i)("FormulaControllo").ToString.Trim(" ") <> "" Then
                    prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.Inserisci)
                    d(i)("ThereIsFormC") = d(i)("Codice")
                End If
            Else
                If d(i)("FormulaControllo").ToString.Trim(" ") = "" Then
                    prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.Elimina)
                    d(i)("ThereIsFormC") = DBNull.Value
                Else
                    prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.Aggiorna)
                End If
            End If
            'cambio
            prvTabelleCelleForm.Param(3) = 3
            prvTabelleCelleForm.Param(4) = d(i)("FormulaCambio")
            prvTabelleCelleForm.Param(8) = 3
            If IsDBNull(d(i)("ThereIsFormCa")) Then
                If d(i)("FormulaCambio").ToString.Trim(" ") <> "" Then
                    prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.Inserisci)
                    d(i)("ThereIsFormCa") = d(i)("Codice")
                End If
            Else
                If d(i)("FormulaCambio").ToString.Trim(" ") = "" Then
                    prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.Elimina)
                    d(i)("ThereIsFormCa") = DBNull.Value
                Else
                    prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.Aggiorna)
                End If
            End If
            d(i).AcceptChanges()
        Next
        ' Deleted cells are handled before any main-table insert in this method, so a new cell can
        ' take a key that a deleted cell has just freed.
        d = SelectRowChanged(DataRowState.Deleted)
        For i As Integer = 0 To d.GetUpperBound(0)
            prvTabelleCelleForm.UseWhereForUpdate = True
            prvTabelleCelleForm.WhereString = "Codice=? AND PosRiga=? AND PosCol=?"
            prvTabelleCelleForm.Param(0) = d(i)("Codice", DataRowVersion.Original)
            prvTabelleCelleForm.Param(1) = d(i)("PosRiga", DataRowVersion.Original)
            prvTabelleCelleForm.Param(2) = d(i)("PosCol", DataRowVersion.Original)
            prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.Elimina)
            prvTabelleCelleForm.WhereString = ""
            prvTabelleCelleForm.UseWhereForUpdate = False

            prvTabelleCelleContTesto.UseWhereForUpdate = True
            prvTabelleCelleContTesto.WhereString = "Codice=? AND PosRiga=? AND PosCol=?"
            prvTabelleCelleContTesto.Param(0) = d(i)("Codice", DataRowVersion.Original)
            prvTabelleCelleContTesto.Param(1) = d(i)("PosRiga", DataRowVersion.Original)
            prvTabelleCelleContTesto.Param(2) = d(i)("PosCol", DataRowVersion.Original)
            prvTabelleCelleContTesto.ExecDirectCommand(AvaiableOperationType.Elimina)
            prvTabelleCelleContTesto.WhereString = ""
            prvTabelleCelleContTesto.UseWhereForUpdate = False

            prvTabelleCelleContNum.UseWhereForUpdate = True
            prvTabelleCelleContNum.WhereString = "Codice=? AND PosRiga=? AND PosCol=?"
            prvTabelleCelleContNum.Param(0) = d(i)("Codice", DataRowVersion.Original)
            prvTabelleCelleContNum.Param(1) = d(i)("PosRiga", DataRowVersion.Original)
            prvTabelleCelleContNum.Param(2) = d(i)("PosCol", DataRowVersion.Original)
            prvTabelleCelleContNum.ExecDirectCommand(AvaiableOperationType.Elimina)
            prvTabelleCelleContNum.WhereString = ""
            prvTabelleCelleContNum.UseWhereForUpdate = False
        Next
        prvTabelleCelle.Update(GetIntDataTable, False, AvaiableOperationType.Elimina)
        ' As in Update, AcceptChanges detaches the deleted rows only after the main-table delete
        ' pass has seen them.
        For i As Integer = 0 To d.GetUpperBound(0)
            d(i).AcceptChanges()
        Next
        ' Main-table inserts come only now, after the deletes. The side rows of the added cells
        ' follow in the loop below.
        prvTabelleCelle.Update(GetIntDataTable, False, AvaiableOperationType.Inserisci)

        d = SelectRowChanged(DataRowState.Added)
        ' Same as the added-row loop of Update: non-blank formulas, then a text row for type 1 or
        ' a numeric row for any other type.
        For i As Integer = 0 To d.GetUpperBound(0)
            If d(i)("Formula").ToString.Trim(" ") <> "" Then
                prvTabelleCelleForm.Param(0) = d(i)("Codice")
                prvTabelleCelleForm.Param(1) = d(i)("PosRiga")
                prvTabelleCelleForm.Param(2) = d(i)("PosCol")
                prvTabelleCelleForm.Param(3) = 1
                prvTabelleCelleForm.Param(4) = d(i)("Formula")
                prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.Inserisci)
                d(i)("ThereIsForm") = d(i)("Codice")
            End If
            'controllo
            If d(i)("FormulaControllo").ToString.Trim(" ") <> "" Then
                prvTabelleCelleForm.Param(0) = d(i)("Codice")
                prvTabelleCelleForm.Param(1) = d(i)("PosRiga")
                prvTabelleCelleForm.Param(2) = d(i)("PosCol")
                prvTabelleCelleForm.Param(3) = 2
                prvTabelleCelleForm.Param(4) = d(i)("FormulaControllo")
                prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.Inserisci)
                d(i)("ThereIsFormC") = d(i)("Codice")
            End If
            'cambio
            If d(i)("FormulaCambio").ToString.Trim(" ") <> "" Then
                prvTabelleCelleForm.Param(0) = d(i)("Codice")
                prvTabelleCelleForm.Param(1) = d(i)("PosRiga")
                prvTabelleCelleForm.Param(2) = d(i)("PosCol")
                prvTabelleCelleForm.Param(3) = 3
                prvTabelleCelleForm.Param(4) = d(i)("FormulaCambio")
                prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.Inserisci)
                d(i)("ThereIsFormCa") = d(i)("Codice")
            End If

            If d(i)("TipoContenuto") = 1 Then
                prvTabelleCelleContTesto.Param(0) = d(i)("Codice")
                prvTabelleCelleContTesto.Param(1) = d(i)("PosRiga")
                prvTabelleCelleContTesto.Param(2) = d(i)("PosCol")
                prvTabelleCelleContTesto.Param(3) = d(i)("CodTraduzione")
                prvTabelleCelleContTesto.Param(4) = d(i)("Contenuto")
                prvTabelleCelleContTesto.ExecDirectCommand(AvaiableOperationType.Inserisci)
                d(i)("ThereIsTrad") = d(i)("Codice")
            Else
                prvTabelleCelleContNum.Param(0) = d(i)("Codice")
                prvTabelleCelleContNum.Param(1) = d(i)("PosRiga")
                prvTabelleCelleContNum.Param(2) = d(i)("PosCol")
                prvTabelleCelleContNum.Param(3) = d(i)("Valore1")
                prvTabelleCelleContNum.Param(4) = d(i)("Valore2")
                prvTabelleCelleContNum.ExecDirectCommand(AvaiableOperationType.Inserisci)
                d(i)("ThereIsNum") = d(i)("Codice")
            End If
            d(i)("PrevTipoCont") = d(i)("TipoContenuto")
            d(i).AcceptChanges()
        Next

    End Function
    ''' <summary>
    ''' Guard that is set while dt_RowChanged writes DescCol and Cella. Those writes raise
    ''' RowChanged again, and the flag makes the nested call return at once instead of recursing.
    ''' </summary>
    Private IsChanging As Boolean = False
    ''' <summary>
    ''' Table whose RowChanged event drives the label columns.
    ''' </summary>
    Private WithEvents dt As DataTable
    Private InsertCmd As AppDbCommand
    Private DeleteCmd As AppDbCommand
    ''' <summary>
    ''' Runs for Add, Change and Rollback. A new row has no Original version, so it always gets
    ''' labels; a row that has one is recomputed only when PosCol or PosRiga differs from it.
    ''' Example: PosCol 3 and PosRiga 5 give DescCol "C" and Cella "C5". Any exception is shown in a
    ''' message box and swallowed, and the flag is reset afterwards.
    ''' </summary>
    Private Sub dt_RowChanged(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs) Handles dt.RowChanged
        If IsChanging Then Exit Sub
        If e.Action = DataRowAction.Add OrElse e.Action = DataRowAction.Change OrElse e.Action = DataRowAction.Rollback Then
            If e.Row.HasVersion(DataRowVersion.Original) Then
                If e.Row("PosCol") <> e.Row("PosCol", DataRowVersion.Original) OrElse e.Row("PosRiga") <> e.Row("PosRiga", DataRowVersion.Original) Then
                Else
                    Exit Sub
                End If
            End If
            IsChanging = True
            Try
                e.Row("DescCol") = CalcColLabelFromNumber(e.Row("PosCol"))
                e.Row("Cella") = e.Row("DescCol") & e.Row("PosRiga").ToString
            Catch exc As Exception
                MsgBox(exc.Message)
            End Try
            IsChanging = False
        End If
    End Sub
    ''' <summary>
    ''' Converts a 1-based column number into letters in base 26 with no zero digit, building the
    ''' label right to left. Each pass turns the remainder into a letter, then divides and subtracts
    ''' one. Trace for 28: 27 Mod 26 = 1 gives "B", and Fix(27/26)-1 = 0; then 0 Mod 26 gives "A",
    ''' and -1 ends the loop, so the result is "AB". Likewise 26 gives "Z" and 27 gives "AA". Number
    ''' must be at least 1 for the result to be all letters.
    ''' </summary>
    Public Shared Function CalcColLabelFromNumber(ByVal Number As Integer) As String
        Dim App As String
        Number -= 1 ' the computation works only if starts with 0
        Dim c As Integer
        Do
            c = Number Mod 26
            App = Chr(c + 65) & App
            Number = Fix(Number / 26) - 1
        Loop Until Number < 0
        CalcColLabelFromNumber = App
    End Function
    ''' <summary>
    ''' NewRow gives a row with the table's schema that stays detached until the caller adds it.
    ''' Assigning ItemArray copies every column value, key columns included.
    ''' </summary>
    Public Function CloneRow(ByRef Row As DataRow) As DataRow
        CloneRow = GetIntDataTable.NewRow
        CloneRow.ItemArray = Row.ItemArray
    End Function
    Public Sub SetCurrentRow(ByRef CurrentRow As DataRow)
        Me.uncheckedMoveTo(CurrentRow)
    End Sub
    ''' <summary>
    ''' Opens a gap of NumeroDiRighe rows at Posizione by adding that count to PosRiga of every row
    ''' of table Codice at or after Posizione, in all six cell tables, including the merge and label
    ''' tables. Example: inserting 2 rows at position 3 turns rows 3 and 4 into 5 and 6, while rows
    ''' 1 and 2 stay. This acts on the database only; rows already in the DataTable keep their old
    ''' positions.
    ''' </summary>
    Public Function InsertRows(ByVal CodiceTabella As Integer, ByVal Posizione As Integer, ByVal NumeroDiRighe As Integer) As Integer
        Dim sInsert As String
        ' The @ tokens are textual placeholders replaced by the numbers' text, not command
        ' parameters. @4 is filled last so the same text serves all six tables.
        sInsert = "UPDATE @4 SET PosRiga=PosRiga+@1 WHERE Codice=@2 And PosRiga>=@3"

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
    ''' Column counterpart of InsertRows, shifting PosCol instead. Example: inserting 1 column at
    ''' position 2 moves columns 2, 3 and onward to 3, 4 and onward, while column 1 stays.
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
    ''' Deletes the half-open range from Posizione up to Posizione+NumeroDiRighe, then moves every
    ''' later row up by the same count. Example: for Posizione 4 and 2 rows, rows 4 and 5 are
    ''' deleted, row 6 becomes 4 and row 7 becomes 5. The delete must run first, because shifting
    ''' first would put rows 6 and 7 on keys 4 and 5 while the rows to be removed still hold them.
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

        ' After the delete, the only rows left at or above Posizione are those that started at
        ' Posizione+NumeroDiRighe or higher, so the ">=" Posizione test catches exactly the rows
        ' to move.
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
    ''' Column counterpart of DeleteRows. Example: for Posizione 2 and 1 column, column 2 is deleted
    ''' and columns 3 and 4 become 2 and 3.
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
    ''' Rewrites formula text only, for modified rows that have at least one formula marker set. It
    ''' never inserts or deletes formula rows, so a formula of a kind whose marker is null is not
    ''' saved, and a blank one is written as blank.
    ''' </summary>
    Public Sub UpdateFormula()
        prvTabelleCelleForm.ParameterType = ParameterTypeAvaiable.Index
        ' Keeps rows where any of ThereIsForm, ThereIsFormC or ThereIsFormCa is not null, sorted
        ' by PosRiga and then PosCol ascending.
        Dim d() As DataRow = GetIntDataTable.Select("(NOT ThereIsForm IS NULL) OR (NOT ThereIsFormC IS NULL) OR (NOT ThereIsFormCa IS NULL)", "PosRiga,PosCol", DataViewRowState.ModifiedCurrent)
        For i As Integer = 0 To d.GetUpperBound(0)
            'posizionatura dati per delete 
            prvTabelleCelleForm.Param(0) = d(i)("Codice")
            prvTabelleCelleForm.Param(1) = d(i)("PosRiga")
            prvTabelleCelleForm.Param(2) = d(i)("PosCol")
            prvTabelleCelleForm.Param(3) = 1
            prvTabelleCelleForm.Param(4) = ""
            ' Params 5 to 7 hold the original key, so the formula rows of a moved cell are found
            ' at their old position. Param 8, set for each kind below, completes that match.
            prvTabelleCelleForm.Param(5) = d(i)("Codice", DataRowVersion.Original)
            prvTabelleCelleForm.Param(6) = d(i)("PosRiga", DataRowVersion.Original)
            prvTabelleCelleForm.Param(7) = d(i)("PosCol", DataRowVersion.Original)
            'formula
            If Not IsDBNull(d(i)("ThereIsForm")) Then
                prvTabelleCelleForm.Param(3) = 1
                prvTabelleCelleForm.Param(4) = d(i)("Formula")
                prvTabelleCelleForm.Param(8) = 1
                prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.Aggiorna)
            End If
            'controllo
            If Not IsDBNull(d(i)("ThereIsFormC")) Then
                prvTabelleCelleForm.Param(3) = 2
                prvTabelleCelleForm.Param(4) = d(i)("FormulaControllo")
                prvTabelleCelleForm.Param(8) = 2
                prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.Aggiorna)
            End If
            'cambio
            If Not IsDBNull(d(i)("ThereIsFormCa")) Then
                prvTabelleCelleForm.Param(3) = 3
                prvTabelleCelleForm.Param(4) = d(i)("FormulaCambio")
                prvTabelleCelleForm.Param(8) = 3
                prvTabelleCelleForm.ExecDirectCommand(AvaiableOperationType.Aggiorna)
            End If
            ' Marks the row Unchanged, so a later Update or UpdateDesc does not write it again as
            ' modified.
            d(i).AcceptChanges()
        Next
    End Sub

    ''' <summary>
    ''' Used only for the three transaction statements.
    ''' </summary>
    Private tranCmd As AppDbCommand

    ''' <summary>
    ''' Sends BEGIN TRANSACTION as plain SQL text on the constructor's connection, which every
    ''' helper and command in this class was also built on. Each call must be matched by CommitTrans
    ''' or RollbackTrans.
    ''' </summary>
    Public Sub BeginTrans()
        tranCmd.CommandText = "BEGIN TRANSACTION"
        tranCmd.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Sends COMMIT TRANSACTION on the same connection to close what BeginTrans opened.
    ''' </summary>
    Public Sub CommitTrans()
        tranCmd.CommandText = "COMMIT TRANSACTION"
        tranCmd.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Sends ROLLBACK TRANSACTION on the same connection. The database changes are undone, but rows
    ''' already passed to AcceptChanges in the DataTable are not restored by this call.
    ''' </summary>
    Public Sub RollbackTrans()
        tranCmd.CommandText = "ROLLBACK TRANSACTION"
        tranCmd.ExecuteNonQuery()
    End Sub
End Class
End Namespace
