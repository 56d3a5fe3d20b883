' Extends the expression evaluator for table cells. The STAMPABILANCIO, STAMPARENDICONTO and
' STAMPAREPORT functions expand the current cell's row into one row per balance line. To do this
' the code reads a layout template, resolves a balance code for each period and balance type,
' loads and merges those balances' lines, clones the row's cells with shifted formulas, fills them
' from the template columns, then shifts the rows below and refreshes the view. DetCellValue
' evaluates single cells with cycle detection and a per-key value cache. The formula rewriters
' shift cell references when rows or columns move. Callers must set CurrCell, CellDataTable and
' CurrVistaTab before evaluating, and the period and balance caches live for as long as the
' instance does.
Imports AppObject
Imports AppDBBaseClass
Namespace AppBase
Public Class AnalizzatoreTabelle
    Inherits Analizzatore

    Public Stampa As Boolean = False
    ''' <summary>
    ''' Template header table, searched either by layout code (no parameters) or by internal code
    ''' plus structure (two parameters) to get the template code, structure and style.
    ''' </summary>
    Protected prvStampaTemplateTeste As LayoutTeste
    ''' <summary>
    ''' prvStampaTempColDef holds the template's default columns ordered by Posizione, and
    ''' prvStampaTempCol the per-account override columns ordered by account, subaccount and
    ''' position; both are rebuilt on every expansion for the chosen template.
    ''' </summary>
    Protected prvStampaTempCol, prvStampaTempColDef As LayoutColonne
    ''' <summary>
    ''' Lines of every balance fetched by this instance; CaricaDatiSuCella seeks in it by balance
    ''' code, account and subaccount, and its WhereString is rebuilt on every expansion.
    ''' </summary>
    Protected prvBilRighe As BilanciRigheRettificateTrad
    ''' <summary>
    ''' Maps "Periodo_TipoBilancio" to a balance code, e.g. period "A" with type 2 gives key "A_2";
    ''' a code of -1 from TrovaCodBil is cached like any other.
    ''' </summary>
    Private CodBilPerPeriodo As New Hashtable
    ''' <summary>
    ''' Maps a balance code to a DataView of that balance's lines; only the first view per code is
    ''' kept, and the whole table is handed to FusioneDatiBilancio to drive the rows.
    ''' </summary>
    Private DatiBilPerPeriodo As New Hashtable
    ''' <summary>
    ''' Key is the exercise text followed by the two-digit month, value is the period code; the list
    ''' is sorted by that key, and CaricaDatiSuCella steps to the previous index to look in an
    ''' earlier period.
    ''' </summary>
    Private PeriodiOrd As New SortedList
    Private prvAppEnv As AppEnv
    Private prvBilRigheStr As BilanciRigheRettificateTrad
    ''' <summary>
    ''' Row definition of the cell table, read per expansion at the position of the expanded row and
    ''' cloned for each extra generated row.
    ''' </summary>
    Private prvRigaDefault As DETabelleRigheCol
    ''' <summary>
    ''' The balance-line and row-definition objects are only built when the local connection has an
    ''' internal object; without it they stay Nothing and the print functions cannot run.
    ''' </summary>
    Public Sub New(ByRef MyEnv As AppEnv)
        MyBase.New(MyEnv)
        prvStampaTemplateTeste = New LayoutTeste(MyEnv.EnvConnGlobal.Conn, "StampaTemplateTeste")
        If Not (MyEnv.EnvConnLocal.Conn.GetInternalObj Is Nothing) Then
            prvBilRighe = New BilanciRigheRettificateTrad(MyEnv.EnvConnLocal.Conn, "BilRigheTrad")
            prvBilRigheStr = New BilanciRigheRettificateTrad(MyEnv.EnvConnLocal.Conn, "BilRigheTrad")
            ' Restricts this second line table to account and subaccount fields, ordered the same
            ' way.
            prvBilRigheStr.FieldsNameList = "BR.Conto,BR.Sottoconto"
            prvBilRigheStr.OrderFieldsList = "BR.Conto,BR.Sottoconto"
            prvRigaDefault = New DETabelleRigheCol(MyEnv.EnvConnLocal.Conn, "RigaDefault", AppDBBaseClass.TabelleRigheCol.Tipo.Riga)
        End If
        prvAppEnv = MyEnv
    End Sub
    Private dr As New SortedList
    ''' <summary>
    ''' Cell row being evaluated; its PosRiga and PosCol anchor every generated row and column, and
    ''' it must be a row of CellDataTable because the expansion negates and later deletes it.
    ''' </summary>
    Public CurrCell As DataRow
    ''' <summary>
    ''' Cell table that generated rows are added to and that DetCellValue reads from.
    ''' </summary>
    Public CellDataTable As DETabellaCelle
    ''' <summary>
    ''' View that grows by the number of generated rows and whose cell displays are refreshed
    ''' afterwards.
    ''' </summary>
    Public CurrVistaTab As VistaTabella
    ''' <summary>
    ''' Handles the three print functions here and passes every other function name to the base
    ''' evaluator.
    ''' </summary>
    Protected Overrides Function CustomFunction(ByRef curr_token As Analizzatore.Token, ByRef Expression As String) As Object
        Select Case UCase(curr_token.token_item)
            Case "STAMPABILANCIO", "STAMPARENDICONTO", "STAMPAREPORT"
                'Calcola i Dati per le Celle
                Dim NumParam As Integer
                Dim idprec As Integer
                Dim iprec As Integer
                Dim p As String
                ' Tables of type NOTA are not expanded.
                If DefaultParameters.Item("TesteTabelle.TipoTabella") = TabelleTeste.TipoTabella.NOTA Then
                    Return ""
                End If
                ' Drops the opening parenthesis; the loop below then reads parameters separated by
                ' ';', evaluating each through livello1.
                Expression = Expression.Remove(0, 1)
                NumParam = 0
                p = get_param(Expression)
                ' Room for three parameters, but only zero or two parameters are accepted below;
                ' any other count gives OBJECT_NOT_FOUND.
                Dim ls(2) As String
                Dim idTempl As Integer
                Dim idStrut() As String
                Dim Totale As Boolean = False
                While p <> ""
                    ls(NumParam) = livello1(get_token(p), p)
                    NumParam = NumParam + 1
                    If Expression.Length > 0 AndAlso Expression(0) = ";" Then
                        Expression = Expression.Remove(0, 1)
                        p = get_param(Expression)
                    Else
                        p = get_param(Expression)
                    End If
                End While
                ' Drops the closing parenthesis left after the last parameter.
                Expression = Expression.Remove(0, 1)
                Dim row As DataRow
                Select Case NumParam
                    ' With no parameters the template comes from the default layout code, and the
                    ' structure and the ';'-separated account types come from the template itself.
                    Case 0
                        'template e struttura di base
                        idTempl = DefaultParameters.Item("StampaBilancio.CodLayout")
                        If GetAndCacheRows(prvStampaTemplateTeste, "Codice=" & idTempl, row) Then
                            idprec = row.Item("CodStruttura")
                            idStrut = Split(row.Item("TipoConto"), ";")
                            ' Lines get balance-driven styles (Totale) unless the template's
                            ' structure style is "F".
                            Totale = IIf(row.Item("StileStruttura") = "F", False, True)
                        Else
                            prvErrore = Analizzatore.ErrorType.OBJECT_NOT_FOUND
                            Return Nothing
                        End If
                    ' With two parameters, the first is a ';'-separated list of account types and
                    ' the second is the template's internal code, searched under the structure of
                    ' the current balance.
                    Case 2
                        If Not ((ls(0) Is Nothing) OrElse ls(0) = "") Then _
                            idStrut = Split(ls(0), ";")
                        If GetAndCacheRows(prvBilanciTeste, "Codice=" & DefaultParameters.Item("BilanciTeste.Codice"), row) Then
                            idprec = row.Item("CodStruttura")
                        Else
                            prvErrore = Analizzatore.ErrorType.OBJECT_NOT_FOUND
                            Return Nothing
                        End If
                        If GetAndCacheRows(prvStampaTemplateTeste, "CodInterno='" & ls(1) & "' And CodStruttura=" & idprec, row) Then
                            idTempl = row.Item("Codice")
                            Totale = IIf(row.Item("StileStruttura") = "F", False, True)
                        Else
                            prvErrore = Analizzatore.ErrorType.OBJECT_NOT_FOUND
                            Return Nothing
                        End If
                    Case Else
                        prvErrore = Analizzatore.ErrorType.OBJECT_NOT_FOUND
                        Return Nothing
                End Select
                ' The cells of this row are cloned below, so the clones carry no formula and
                ' evaluating them does not expand the row again.
                CurrCell.Item("Formula") = "" 'Annulla la formula per non creare più linee
                Dim CodBil As Integer
                Dim SottocontoFilter As String, LineeFilter As String, PostFix As String
                Dim j As Integer
                ' An empty first parameter gives no types and no filter: every line is taken.
                LineeFilter = ""
                ' Builds an OR filter on account types, e.g. types A and P give "(TipoConto='A' OR
                ' TipoConto='P' )" once the last "OR " is cut.
                If Not idStrut Is Nothing Then
                    LineeFilter = "("
                    For j = 0 To idStrut.Length - 1
                        LineeFilter &= "TipoConto='" & idStrut(j) & "' OR "
                    Next
                    LineeFilter = LineeFilter.Substring(0, LineeFilter.Length - 3) & ")" 'elimina l'ultimo OR nella costruzione filtro
                End If
                'FILTRO LINEE
                SottocontoFilter = ""
                If DefaultParameters.Item("StampaBilancio.EscludiSottoconti") = "T" Then
                    SottocontoFilter &= "BR.Sottoconto='000' AND "
                End If
                If DefaultParameters.Item("StampaBilancio.EscludiSottocontiAZero") = "T" Then
                    SottocontoFilter &= "(BR.Sottoconto='000' OR (BR.Sottoconto<>'000' AND @2.Importo<>0)) AND "
                End If
                ' Zero accounts are excluded in one of three ways: only accounts whose own and
                ' subaccount amounts are all zero, the same but also keeping non-zero subaccounts,
                ' or simply every zero or subaccount line.
                If DefaultParameters.Item("StampaBilancio.EscludiContiAZero") = "T" Then
                    If DefaultParameters.Item("StampaBilancio.EscludiSoloContiConTuttiSottocontiAZero") = "T" Then
                        If DefaultParameters.Item("StampaBilancio.EscludiSottocontiAZero") = "F" Then
                            ' The subquery keeps a zero account line when some subaccount of the
                            ' same account has a non-zero amount in the same balance; its own '?'
                            ' takes the balance code.
                            SottocontoFilter &= "((BR.Sottoconto='000' AND @2.Importo<>0) OR (BR.Sottoconto='000' AND @2.Importo=0 AND BR.Conto IN (SELECT BR.Conto FROM (BilanciRighe BR LEFT OUTER JOIN BilanciRigheRettificate BRR ON BR.BilancioID=BRR.BilancioID AND BR.Conto=BRR.Conto AND BR.SottoConto=BRR.SottoConto) WHERE @2.Importo<>0 AND BR.Sottoconto<>'000' AND BR.BilancioID=?))) AND "
                        Else
                            SottocontoFilter &= "((BR.Sottoconto='000' AND @2.Importo<>0) OR (BR.Sottoconto='000' AND @2.Importo=0 AND BR.Conto IN (SELECT BR.Conto FROM (BilanciRighe BR LEFT OUTER JOIN BilanciRigheRettificate BRR ON BR.BilancioID=BRR.BilancioID AND BR.Conto=BRR.Conto AND BR.SottoConto=BRR.SottoConto) WHERE @2.Importo<>0 AND BR.Sottoconto<>'000' AND BR.BilancioID=?)) OR (BR.Sottoconto<>'000' AND @2.Importo<>0)) AND "
                        End If
                    Else
                        SottocontoFilter &= "BR.Sottoconto='000' AND @2.Importo<>0 AND "
                    End If
                End If
                If DefaultParameters.Item("StampaBilancio.EscludiCommenti") = "T" Then
                    SottocontoFilter &= "NaturaConto<>'O' AND "
                End If
                ' For an adjusted balance the amounts are tested on the adjusted table BRR, and
                ' the postfix "Rett" selects the adjusted amount columns such as ImportoRett;
                ' otherwise BR is used and the postfix is empty.
                Select Case CType(DefaultParameters.Item("StampaBilancio.TipoBilRif"), CategoriaBilancio)
                    Case CategoriaBilancio.BILANCIO_RETTIFICATO
                        PostFix = "Rett"
                        SottocontoFilter = SottocontoFilter.Replace("@2", "BRR")
                    Case Else
                        PostFix = ""
                        SottocontoFilter = SottocontoFilter.Replace("@2", "BR")
                End Select
                SottocontoFilter = SottocontoFilter.Replace("@1", PostFix)
                ' Default columns (last argument True) give the position, period, balance type,
                ' currency, content and style of each output column.
                prvStampaTempColDef = New LayoutColonne(prvAppEnv.EnvConnGlobal.Conn, "StampaTemplateCol", idTempl, True)
                prvStampaTempColDef.OrderFieldsList = "Posizione"
                prvStampaTempColDef.GetTable()
                ' Override columns (last argument False) hold per-account settings that are
                ' written over the default cells at the same position.
                prvStampaTempCol = New LayoutColonne(prvAppEnv.EnvConnGlobal.Conn, "StampaTemplateCol", idTempl, False)
                prvStampaTempCol.OrderFieldsList = "Conto,Sottoconto,Posizione"
                prvStampaTempCol.GetTable()
                ' Lines of nature 'D' pass whatever the exclusion clauses say; the translation
                ' code keeps lines of the current translation or with none.
                prvBilRighe.WhereString = "((" & SottocontoFilter & "NaturaConto<>'D') OR (NaturaConto='D')) AND BR.BilancioID=? AND (CodTraduzione=" & DefaultParameters.Item("TesteTabelle.CodTraduzione").ToString & " OR CodTraduzione IS NULL)"
                ' For each default column, records its period and loads the balance for its period
                ' and type once.
                For Each row In prvStampaTempColDef.GetDataTable().Rows
                    'Raggruppo i periodi per esercizi-mesi
                    If Not (PeriodiOrd.Contains(prvAppEnv.EnvPeriodi.Esercizio(row.Item("Periodo")).ToString & Format(prvAppEnv.EnvPeriodi.Mese(row.Item("Periodo")), "00"))) Then
                        PeriodiOrd.Add(prvAppEnv.EnvPeriodi.Esercizio(row.Item("Periodo")).ToString & Format(prvAppEnv.EnvPeriodi.Mese(row.Item("Periodo")), "00"), row.Item("Periodo"))
                    End If
                    'TROVA COD BILANCIO----------------------------------------------------------------------------------------------------------------------------------------------------------------
                    iprec = IIf(IsDBNull(row.Item("TipoBilancio")), DefaultParameters.Item("BilanciTeste.Tipo"), row.Item("TipoBilancio"))
                    If Not CodBilPerPeriodo.Contains(row.Item("Periodo") & "_" & iprec.ToString) Then
                        CodBil = TrovaCodBil(row.Item("Periodo"), IIf(IsDBNull(row.Item("TipoBilancio")), DefaultParameters.Item("BilanciTeste.Tipo"), row.Item("TipoBilancio")), idprec, DefaultParameters.Item("BilanciTeste.CodHolding"), DefaultParameters.Item("BilanciTeste.Ambito"), DefaultParameters.Item("BilanciTeste.PerConsolidare"))
                        CodBilPerPeriodo.Add(row.Item("Periodo") & "_" & iprec.ToString, CodBil)
                        ' The filter can hold two placeholders, one inside the subquery and one on
                        ' BR.BilancioID. Both take the same balance code. The lines are added to
                        ' those of the balances already read, which the earlier views show.
                        prvBilRighe.Param(0) = CodBil
                        prvBilRighe.Param(1) = CodBil
                        prvBilRighe.GetTable(False)
                        ' The view keeps only the lines of this balance, restricted to the chosen
                        ' account types when there are any, sorted by balance, account and
                        ' subaccount.
                        If LineeFilter.Length > 0 Then
                            Dim dv As New DataView(prvBilRighe.GetDataTable, LineeFilter & " AND BilancioID=" & CodBil.ToString, "BilancioID,Conto,Sottoconto", DataViewRowState.CurrentRows)
                            If Not (DatiBilPerPeriodo.Contains(CodBil)) Then
                                DatiBilPerPeriodo.Add(CodBil, dv)
                            End If
                        Else
                            Dim dv As New DataView(prvBilRighe.GetDataTable, "BilancioID=" & CodBil.ToString, "BilancioID,Conto,Sottoconto", DataViewRowState.CurrentRows)
                            If Not (DatiBilPerPeriodo.Contains(CodBil)) Then
                                DatiBilPerPeriodo.Add(CodBil, dv)
                            End If
                        End If
                    End If
                Next
                ' OldRec holds the cells of the expanded row, CurrCell included, in column order;
                ' OldRow2 holds every cell below it.
                Dim OldRec() As DataRow = CellDataTable.GetDataTable.Select("PosRiga=" & CurrCell.Item("PosRiga"), "PosCol")
                'Inserire la prima riga ed utilizzare le options colonna come quelle della specifica cella
                Dim dr As DataRow
                Dim drCol As DataRow
                Dim OldRow2() As DataRow = CellDataTable.GetDataTable.Select("PosRiga>" & CurrCell.Item("PosRiga"))
                ' Row numbers below are negated and accepted so that the generated rows, which
                ' reuse positive row numbers, do not collide with them; they are restored after
                ' the fill.
                For Each dr In OldRow2
                    dr.Item("PosRiga") = -dr.Item("PosRiga")
                    dr.AcceptChanges()
                Next
                ' After this the expanded row's PosRiga is negative, so -CurrCell.Item("PosRiga")
                ' below gives back the original row number, e.g. row 5 becomes -5 and generated
                ' row 2 lands at 5+2=7.
                For Each dr In OldRec
                    dr.Item("PosRiga") = -dr.Item("PosRiga")
                    dr.AcceptChanges()
                Next
                ' Reads the row definition stored at the expanded row's original position.
                prvRigaDefault.WhereString = "Codice=" & DefaultParameters.Item("TabelleCelle.Codice").ToString & " AND Posizione=" & (-CurrCell.Item("PosRiga")).ToString
                prvRigaDefault.GetTable()
                'RIEMPIMENTO RIGHE BILANCIO-------------------------------------------------------------------------------------------------------------------------------------------------------------
                Dim fdb As New FusioneDatiBilancio(DatiBilPerPeriodo)
                Dim riga As Integer = 0
                Dim NoTotale As Boolean
                Dim Divisa As String
                Try
                    For Each dr In fdb
                        ' For every row after the first, clones the row definition and places it
                        ' at the new row position.
                        If prvRigaDefault.RecordCount > 0 And riga > 0 Then
                            drCol = prvRigaDefault.CloneRow()
                            drCol.Item("Posizione") = -CurrCell.Item("PosRiga") + riga
                        End If
                        'For ogni colonna aggiungere numeri per ogni chiave trovata
                        'Ottenere i dati per tutte le colonne a seconda delle chiavi
                        Dim RigheCol() As DataRow = prvStampaTempCol.GetDataTable.Select("Conto='" & dr.Item("Conto") & "' AND Sottoconto='" & dr.Item("Sottoconto") & "'")
                        Dim drNew As DataRow
                        Dim htc As New Hashtable
                        ' Clones each original cell into the new row, shifting its formula down by
                        ' riga rows, and indexes the clones by PosCol in htc.
                        For Each drCol In OldRec
                            drCol = CellDataTable.CloneRow(drCol)
                            If Not IsDBNull(drCol.Item("Formula")) AndAlso drCol.Item("Formula") <> "" Then
                                drCol.Item("Formula") = ReplicaFormula(drCol.Item("Formula"), riga)
                            End If
                            drCol.Item("PosRiga") = -CurrCell.Item("PosRiga") + riga
                            htc.Add(drCol.Item("PosCol"), drCol)
                        Next
                        ' Stile carries the last balance-line style to later columns of the same
                        ' row whose cell found no line.
                        Dim Stile As Integer = 0
                        For Each drCol In prvStampaTempColDef.GetDataTable().Rows
                            ' The target column is the expanded cell's column plus the template
                            ' position; an existing clone at that column is reused, otherwise a
                            ' new cell is made.
                            drNew = OttieniNuovaRiga(CurrCell.Item("PosCol") + drCol.Item("Posizione"), -CurrCell.Item("PosRiga") + riga, htc)
                            ' Currency 1 gives no suffix and 2 gives "SD"; any other value leaves
                            ' Divisa as it was from the previous column.
                            Select Case CInt(IIf(IsDBNull(drCol.Item("Divisa")), DefaultParameters.Item("StampaBilancio.Divisa"), drCol.Item("Divisa"))) - 1
                                Case 0 : Divisa = ""
                                Case 1 : Divisa = "SD"
                            End Select
                            ' Returns True when a balance line was found for this account,
                            ' subaccount and column period.
                            NoTotale = CaricaDatiSuCella(drCol, drNew, dr.Item("Conto"), dr.Item("Sottoconto"), Divisa, PostFix)
                            ' With balance styles on, a found line that has a style sets it and
                            ' remembers it, a missing line reuses the remembered style, and
                            ' otherwise the column's own style applies.
                            If Totale AndAlso NoTotale AndAlso Not (IsDBNull(prvBilRighe.Item("CodStile"))) Then
                                drNew.Item("CodStile") = prvBilRighe.Item("CodStile")
                                Stile = prvBilRighe.Item("CodStile")
                            ElseIf Totale AndAlso Not NoTotale Then
                                drNew.Item("CodStile") = Stile
                            ElseIf Not IsDBNull(drCol.Item("Stile")) Then
                                drNew.Item("CodStile") = drCol.Item("Stile")
                            End If
                        Next
                        ' Override columns may ask for a period or type that the default columns
                        ' did not cover, so that balance is resolved and fetched here first.
                        For Each drCol In RigheCol 'Test Tipo Bilancio
                            iprec = IIf(IsDBNull(drCol.Item("TipoBilancio")), DefaultParameters.Item("BilanciTeste.Tipo"), drCol.Item("TipoBilancio"))
                            If Not CodBilPerPeriodo.Contains(drCol.Item("Periodo") & "_" & iprec.ToString) Then
                                CodBil = TrovaCodBil(drCol.Item("Periodo"), IIf(IsDBNull(drCol.Item("TipoBilancio")), DefaultParameters.Item("BilanciTeste.Tipo"), drCol.Item("TipoBilancio")), idprec, DefaultParameters.Item("BilanciTeste.CodHolding"), DefaultParameters.Item("BilanciTeste.Ambito"), DefaultParameters.Item("BilanciTeste.PerConsolidare"))
                                CodBilPerPeriodo.Add(drCol.Item("Periodo") & "_" & iprec.ToString, CodBil)
                                prvBilRighe.Param(0) = CodBil
                                prvBilRighe.GetTable(False)
                            End If
                            ' Writes into the same cell slot as the default column at that
                            ' position, so override content, style, alignment and border win over
                            ' the default.
                            drNew = OttieniNuovaRiga(CurrCell.Item("PosCol") + drCol.Item("Posizione"), -CurrCell.Item("PosRiga") + riga, htc)
                            Select Case CInt(IIf(IsDBNull(drCol.Item("Divisa")), DefaultParameters.Item("StampaBilancio.Divisa"), drCol.Item("Divisa"))) - 1
                                Case 0 : Divisa = ""
                                Case 1 : Divisa = "SD"
                            End Select
                            CaricaDatiSuCella(drCol, drNew, dr.Item("Conto"), dr.Item("Sottoconto"), Divisa, PostFix)
                            'Impostare lo stile della Riga se presente, poi quello della colonna
                            If Not IsDBNull(drCol.Item("Stile")) Then
                                drNew.Item("CodStile") = drCol.Item("Stile")
                            End If
                            If Not IsDBNull(drCol.Item("Allineamento")) Then
                                drNew.Item("Allineamento") = drCol.Item("Allineamento")
                            End If
                            If Not IsDBNull(drCol.Item("Bordo")) Then
                                drNew.Item("Bordo") = drCol.Item("Bordo")
                            End If
                        Next
                        'Copiare in CellDataTable
                        For Each drCol In htc.Values
                            CellDataTable.GetDataTable.Rows.Add(drCol)
                        Next
                        riga += 1
                    Next
                Catch ex As Exception
                    ' Any exception stops the fill; rows already added stay in the table and the
                    ' row restore below still runs.
                    MsgBox(ex)
                End Try
                'RIEMPIMENTO RIGHE BILANCIO-------------------------------------------------------------------------------------------------------------------------------------------------------------

                For Each dr In OldRow2
                    dr.Item("PosRiga") = -dr.Item("PosRiga") + riga
                Next
                ' The original row's cells, still at negative positions, are deleted because the
                ' clones replace them.
                For Each drCol In OldRec
                    drCol.Delete()
                Next
                CellDataTable.GetDataTable.AcceptChanges()
                ' Passes riga-1, the number of generated rows beyond the one that takes the
                ' original row's place.
                CurrVistaTab.AggiungiRighe(1, riga - 1)
                'Vista Dati
                j = 0
                ' Refreshes the display of every cell inside the view bounds, then copies PValore1
                ' into the other three value fields.
                While j < CellDataTable.GetDataTable.Rows.Count
                    dr = CellDataTable.GetDataTable.Rows(j)
                    If dr.Item("PosRiga") <= CurrVistaTab.NumeroRighe And dr.Item("PosCol") <= CurrVistaTab.NumeroColonne Then
                        CurrVistaTab.GetVistaCella.AggiornaVistaCella(dr, CurrVistaTab.RiduzioneCifre, True)
                        dr.Item("Valore2") = dr.Item("PValore1")
                        dr.Item("Valore1") = dr.Item("PValore1")
                        dr.Item("PValore2") = dr.Item("PValore1")
                    End If
                    j += 1
                End While
                CellDataTable.GetDataTable.AcceptChanges()
                ' The cell's own result is replaced by the generated rows, so the call reports
                ' OBJECT_NOT_FOUND and returns Nothing.
                SetError(Analizzatore.ErrorType.OBJECT_NOT_FOUND)
                Return Nothing
            Case Else
                Return MyBase.CustomFunction(curr_token, Expression)
        End Select
    End Function
    ''' <summary>
    ''' Returns the cell for a column in the row being built: the cell already in Riga for that
    ''' column, or a new cell added to Riga with no decimal override (-1, which DetCellValue treats
    ''' as no rounding), border 0 and AppCambioRidDec "F".
    ''' </summary>
    Private Function OttieniNuovaRiga(ByVal PosizioneCol As Short, ByVal PosizioneRiga As Integer, ByRef Riga As Hashtable) As DataRow
        Dim dr As DataRow
        If Not (Riga.Contains(PosizioneCol)) Then
            dr = CellDataTable.GetDataTable.NewRow
            dr.Item("Codice") = CurrCell.Item("Codice")
            dr.Item("PosRiga") = PosizioneRiga
            dr.Item("PosCol") = PosizioneCol
            dr.Item("AppCambioRidDec") = "F"
            dr.Item("NumeroDecimali") = -1
            dr.Item("Bordo") = 0
            Riga.Add(dr.Item("PosCol"), dr)
        Else
            dr = Riga.Item(PosizioneCol)
        End If
        Return dr
    End Function
    ''' <summary>
    ''' Period "A" with the current balance's type returns the current balance directly. Otherwise
    ''' the period code is resolved through the base PERIODO function, and the default header
    ''' ("Predefinito='T'") matching that period, structure, type, holding, scope and consolidation
    ''' flag is searched. It returns -1 when the period or the header is not found.
    ''' </summary>
    Private Function TrovaCodBil(ByVal Periodo As String, ByVal TipoBilancio As Integer, ByVal CodiceStruttura As Integer, ByVal CodHolding As Object, ByVal Ambito As Object, ByVal PerConsolidare As Object) As Integer
        If Periodo = "A" And TipoBilancio = DefaultParameters.Item("BilanciTeste.Tipo") Then
            Return DefaultParameters.Item("BilanciTeste.Codice")
        Else
            Dim tk As Analizzatore.Token
            Dim idBil As Integer
            Dim CodHold As String
            Dim row As DataRow
            tk.token_item = "PERIODO"
            tk.token_type = Analizzatore.TokenType.MATHFUNCTION
            ' Calls the base evaluator with the expression "('<period>')" to get the period code,
            ' and relies on Errore to detect a missing period.
            idBil = MyBase.CustomFunction(tk, "('" & Periodo & "')")
            If Errore = Analizzatore.ErrorType.OBJECT_NOT_FOUND Then Return -1
            ' A DBNull holding, scope or consolidation flag becomes an IS Null test, so it matches
            ' only headers where that field is also empty.
            If CodHolding Is System.DBNull.Value Then
                CodHold = " And CodHolding IS Null"
            Else
                CodHold = " And CodHolding=" & CodHolding.ToString
            End If
            If Ambito Is System.DBNull.Value Then
                CodHold &= " And Ambito IS Null"
            Else
                CodHold &= " And Ambito=" & Ambito.ToString()
            End If
            If PerConsolidare Is System.DBNull.Value Then
                CodHold &= " And PerConsolidare IS Null"
            Else
                CodHold &= " And PerConsolidare='" & PerConsolidare.ToString & "'"
            End If
            If GetAndCacheRows(prvBilanciTeste, "Periodo=" & idBil.ToString & " And CodStruttura=" & CodiceStruttura & " And Tipo='" & TipoBilancio & "' And Predefinito='T'" & CodHold, row) Then
                Return row.Item("Codice")
            Else
                Return -1
            End If
        End If
    End Function
    ''' <summary>
    ''' Fills a cell from a template column only when NoContenuto is "F". Post joins currency and
    ''' adjustment labels, e.g. "SD" and "Rett" read ImportoSDRett. TipoContenuto is set to 1 for
    ''' text, 2 for percentages and 3 for amounts. The result tells whether a balance line was
    ''' found.
    ''' </summary>
    Private Function CaricaDatiSuCella(ByRef Dati As DataRow, ByRef Cella As DataRow, ByVal Conto As String, ByVal Sottoconto As String, ByVal DivisaLab As String, ByVal RettLab As String) As Boolean
        Dim Post As String = DivisaLab & RettLab
        Dim ris As Boolean = False
        If Dati.Item("NoContenuto") = "F" Then
            Dim iprec As Integer = IIf(IsDBNull(Dati.Item("TipoBilancio")), DefaultParameters.Item("BilanciTeste.Tipo"), Dati.Item("TipoBilancio"))
            Select Case Dati.Item("TipoContenuto")
                Case TemplateTipoContenuto.Descrizione
                    Cella.Item("TipoContenuto") = 1
                    ' Starts at the column's period and, when no line exists there, steps back one
                    ' entry in PeriodiOrd; it stops at the first entry or at a period not in the
                    ' list.
                    Dim currperiodo As String = Dati.Item("Periodo")
                    'Loop per inviare le query con periodi decrescenti
                    Do Until ris
                        ris = LGetAndCacheRows(prvBilRighe, New Object(2) {CodBilPerPeriodo.Item(currperiodo & "_" & iprec), Conto, Sottoconto}, Split("BilancioID,Conto,Sottoconto", ","))
                        If ris Then Cella.Item("Contenuto") = prvBilRighe.Item("Descrizione")
                        If PeriodiOrd.IndexOfValue(currperiodo) > 0 Then
                            currperiodo = PeriodiOrd.GetByIndex(PeriodiOrd.IndexOfValue(currperiodo) - 1)
                        Else
                            Exit Do
                        End If
                    Loop
                Case TemplateTipoContenuto.Importo
                    Cella.Item("TipoContenuto") = 3
                    ris = LGetAndCacheRows(prvBilRighe, New Object(2) {CodBilPerPeriodo.Item(Dati.Item("Periodo") & "_" & iprec), Conto, Sottoconto}, Split("BR.BilancioID,BR.Conto,BR.Sottoconto", ","))
                    If ris Then
                        Cella.Item("Valore1") = prvBilRighe.Item("Importo" & Post)
                        Cella.Item("PValore1") = prvBilRighe.Item("Importo" & Post)
                        Cella.Item("Valore2") = prvBilRighe.Item("Importo" & Post)
                        Cella.Item("PValore2") = prvBilRighe.Item("Importo" & Post)
                        ' Positions the header table on the line's balance so the format reads
                        ' that balance's decimal settings.
                        GetAndCacheRows(prvBilanciTeste, New Object() {prvBilRighe.Item("BilancioID")}, New String() {"Codice"})
                        Cella.Item("Formato") = CostruisciFormato(prvBilRighe.Item("BilancioID"), prvBilRighe.Item("Sottoconto"), DivisaLab)
                    End If
                Case TemplateTipoContenuto.Percentuale
                    Cella.Item("TipoContenuto") = 2
                    ris = LGetAndCacheRows(prvBilRighe, New Object(2) {CodBilPerPeriodo.Item(Dati.Item("Periodo") & "_" & iprec), Conto, Sottoconto}, Split("BR.BilancioID,BR.Conto,BR.Sottoconto", ","))
                    If ris Then
                        Cella.Item("Valore1") = prvBilRighe.Item("Percentuale" & Post)
                        Cella.Item("PValore1") = prvBilRighe.Item("Percentuale" & Post)
                        Cella.Item("Valore2") = prvBilRighe.Item("Percentuale" & Post)
                        Cella.Item("PValore2") = prvBilRighe.Item("Percentuale" & Post)
                        Cella.Item("Formato") = CostruisciFormatoPerc(prvBilRighe.Item("BilancioID"))
                    End If
                Case TemplateTipoContenuto.Conto
                    Cella.Item("TipoContenuto") = 1
                    Dim currperiodo As String = Dati.Item("Periodo")
                    Do Until ris
                        ris = LGetAndCacheRows(prvBilRighe, New Object(2) {CodBilPerPeriodo.Item(currperiodo & "_" & iprec), Conto, Sottoconto}, Split("BR.BilancioID,BR.Conto,BR.Sottoconto", ","))
                        If ris Then Cella.Item("Contenuto") = prvBilRighe.Item("Conto")
                        If PeriodiOrd.IndexOfValue(currperiodo) > 0 Then
                            currperiodo = PeriodiOrd.GetByIndex(PeriodiOrd.IndexOfValue(currperiodo) - 1)
                        Else
                            Exit Do
                        End If
                    Loop
                Case TemplateTipoContenuto.Sottoconto
                    Cella.Item("TipoContenuto") = 1
                    Dim currperiodo As String = Dati.Item("Periodo")
                    Do Until ris
                        ris = LGetAndCacheRows(prvBilRighe, New Object(2) {CodBilPerPeriodo.Item(currperiodo & "_" & iprec), Conto, Sottoconto}, Split("BR.BilancioID,BR.Conto,BR.Sottoconto", ","))
                        If ris Then Cella.Item("Contenuto") = prvBilRighe.Item("SottoConto")
                        If PeriodiOrd.IndexOfValue(currperiodo) > 0 Then
                            currperiodo = PeriodiOrd.GetByIndex(PeriodiOrd.IndexOfValue(currperiodo) - 1)
                        Else
                            Exit Do
                        End If
                    Loop
                Case TemplateTipoContenuto.Null
                    Cella.Item("TipoContenuto") = 1
                    Cella.Item("Contenuto") = ""
            End Select
        End If
        Return ris
    End Function
    ''' <summary>
    ''' Only seeks among rows already loaded in Table and reports whether a current row exists
    ''' afterwards; an empty table gives False without seeking.
    ''' </summary>
    Private Function LGetAndCacheRows(ByRef Table As AppDb.AppDbTable, ByRef KeyValues() As Object, ByRef KeyFields() As String) As Boolean
        If Table.RecordCount > 0 Then Table.SeekRow(KeyValues)
        If Table.GetCurrentRow Is Nothing Or Table.RecordCount = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Filters the loaded rows with WhereString and returns the first match through CurrentRow; no
    ''' match or an empty table gives False and leaves CurrentRow as it was.
    ''' </summary>
    Private Function LGetAndCacheRows(ByRef Table As AppDb.AppDbTable, ByRef WhereString As String, ByRef DBWhereString As String, ByRef CurrentRow As DataRow) As Boolean
        Dim drr() As DataRow
        If Table.RecordCount > 0 Then drr = Table.SelectRow(WhereString)
        If (drr Is Nothing) OrElse (drr.Length = 0 Or Table.RecordCount = 0) Then
            Return False
        Else
            CurrentRow = drr(0)
            Return True
        End If
    End Function
    Public Function LeggiProssimoConto(ByRef RigaConto As DataRow) As Boolean
        Dim cont As String = "", sott As String = ""
        Dim drv As DataView
        'Leggo dal primo bilancio
        Dim scorri As IDictionaryEnumerator = DatiBilPerPeriodo.GetEnumerator
        While scorri.MoveNext
            drv = scorri.Value
        End While
    End Function
    ''' <summary>
    ''' Uses the line's Decimali&lt;PostLab&gt; when it is set and not negative; otherwise it uses
    ''' the header's account or subaccount decimals, with an empty label read as "PD". For example 2
    ''' decimals give "#,##0.00", and 0 gives "#,##0.".
    ''' </summary>
    Public Function CostruisciFormato(ByVal CodiceBilancio As Integer, ByRef Sottoconto As String, ByVal PostLab As String) As String
        Dim deci As Integer
        If prvBilanciTeste.Item("Codice") <> CodiceBilancio Then
            GetAndCacheRows(prvBilanciTeste, New Object() {prvBilRighe.Item("BilancioID")}, New String() {"Codice"})
        End If
        If IsDBNull(prvBilRighe.Item("Decimali" & PostLab)) OrElse prvBilRighe.Item("Decimali" & PostLab) < 0 Then
            If PostLab = "" Then PostLab = "PD"
            If Sottoconto = "000" Then
                deci = prvBilanciTeste.Item("DecimaliConto" & PostLab)
            Else
                deci = prvBilanciTeste.Item("DecimaliSottoconto" & PostLab)
            End If
        Else
            deci = prvBilRighe.Item("Decimali" & PostLab)
        End If

        Return "#,##0." & New String("0", deci)
    End Function
    ''' <summary>
    ''' Percentage format with the header's DecimaliPerc zeros, or none when that field is null.
    ''' </summary>
    Public Function CostruisciFormatoPerc(ByVal CodiceBilancio As Integer) As String
        If prvBilanciTeste.Item("Codice") <> CodiceBilancio Then
            GetAndCacheRows(prvBilanciTeste, New Object() {prvBilRighe.Item("BilancioID")}, New String() {"Codice"})
        End If
        Return "#,##0." & New String("0", IIf(IsDBNull(prvBilanciTeste.Item("DecimaliPerc")), 0, prvBilanciTeste.Item("DecimaliPerc")))
    End Function
    'AggiornaFormula (Formula,OffsetRiga,PosizioneRiga,OffsetColonna,PosizioneColonna)
    '===Aggiorna le stringhe di formula dentro CellaAddr, che devono essere modificate prendendo in conto la cancellazione o l'aggiunta di colonne/righe
    'PARAMETRI:
    '		Formula = stringa contenente una o più formule separate da ; (tanti caratteri ; quante colonne)
    '		OffsetRiga = quantità di righe aggiunte (se negativo cancellazione)
    '		PosizioneRiga = numero di riga dove è stata eseguita l'aggiunta/cancellazione (la riga successiva verrà posizionata subito dopo le nuove inserite)
    '		OffsetColonna = quantità di colonne aggiunte o cancellate
    '		PosizioneColonna = colonna dalla quale sono state inserite o cancellate le colonne (le colonne successive verranno posizionate dopo le nuove inserite)
    'NOTE:
    '		Inserendo o Cancellando righe in mezzo o alla fine della tabella si deve inserire OffsetColonne=0 e PosizioneColonna>numero colonne
    '		Inserendo o Cancellando colonne in mezzo o alla fine della tabella si deve inserireOffsetRighe=0 e PosizioneRiga>numero righe
    '		La posizione totale della Tabella in Colonne è Numero Colonne+1 (estendendo la formula se non specificato ed usando TotaleColonne)
    '		La posizione totale della Tabella in Righe è Numero Righe+1 (estendendo la formula se non specificato ed usando TotaleRiga)
    Public Function AggiornaFormula(ByRef Formula As String, ByVal OffsetRiga As Integer, ByVal PosizioneRiga As Integer, ByVal OffsetColonna As Integer, ByVal PosizioneColonna As Integer) As String
        Dim ris As String
        Dim tk As Analizzatore.Token
        Dim c_Expr As String
        Dim c_Col As Integer
        Dim c_Tab As String
        Dim c_Row As Integer
        c_Expr = Formula
        If Formula <> "" Then
            tk = get_token(c_Expr)
            Do While tk.token_type <> Analizzatore.TokenType.EMPTY
                If tk.token_type = Analizzatore.TokenType.MATHFUNCTION Then
                    ' Only CELLATRC('table';row;col) references are rewritten; the table code comes
                    ' back from the tokenizer without its quotes. Each Right(..., Len - 1) skips one
                    ' separator character.
                    If tk.token_item = "CELLATRC" Then
                        c_Expr = Right(c_Expr, Len(c_Expr) - 1)
                        tk = get_token(c_Expr)
                        c_Tab = tk.token_item
                        c_Expr = Right(c_Expr, Len(c_Expr) - 1)
                        tk = get_token(c_Expr)
                        c_Row = Integer.Parse(tk.token_item)
                        '***ACTUNG*** controlla tutte le righe >= se PosizioneColonna=999999 e numberOffset=0 allora PosizioneColonna=NumeroColonne+1 e Offset>0
                        If PosizioneColonna = 999999 And OffsetColonna = 0 And c_Row >= PosizioneRiga Then
                            c_Row = c_Row + OffsetRiga
                        End If
                        c_Expr = Right(c_Expr, Len(c_Expr) - 1)
                        tk = get_token(c_Expr)
                        c_Col = Integer.Parse(tk.token_item)
                        '***ACTUNG*** controlla tutte le colonne >= se PosizioneRiga=999999 && numberOffset=0 allora PosizioneRiga=NumeroRighe+1 e Offset>0
                        If PosizioneRiga = 999999 And OffsetRiga = 0 And c_Col >= PosizioneColonna Then
                            c_Col = c_Col + OffsetColonna
                        End If
                        c_Expr = Right(c_Expr, Len(c_Expr) - 1)
                        ris &= "CELLATRC('" & c_Tab & "';" & c_Row.ToString & ";" & c_Col.ToString & ")"
                    Else
                        ris &= tk.token_item
                    End If
                Else
                    If tk.token_type = Analizzatore.TokenType.CHARACTERS Then
                        ris &= "'" & tk.token_item & "'"
                    Else
                        ' An empty separator token stands for a ';' that the tokenizer leaves in
                        ' place, so it is written out and skipped by hand.
                        If tk.token_type = Analizzatore.TokenType.SEPARATOR And tk.token_item = "" Then
                            ris &= ";"
                            c_Expr = Right(c_Expr, Len(c_Expr) - 1)
                        Else
                            ris &= tk.token_item
                        End If
                    End If
                End If
                tk = get_token(c_Expr)
            Loop
        End If
        Return ris
    End Function
    ''' <summary>
    ''' Moves every single-cell reference OffsetRiga rows through CellRifAdd, with no column shift;
    ''' used to adapt cloned formulas to their generated row.
    ''' </summary>
    Public Function ReplicaFormula(ByRef Formula As String, ByVal OffsetRiga As Integer) As String
        Dim ris As String
        Dim tk As Analizzatore.Token
        Dim c_Expr As String
        c_Expr = Formula
        If Formula <> "" Then
            tk = get_token(c_Expr)
            Do While tk.token_type <> Analizzatore.TokenType.EMPTY
                If tk.token_type = Analizzatore.TokenType.SINGLECELL Then
                    ris &= CellRifAdd(tk.token_item, OffsetRiga, 0)
                ElseIf tk.token_type = Analizzatore.TokenType.CHARACTERS Then
                    ris &= "'" & tk.token_item & "'"
                ElseIf tk.token_type = Analizzatore.TokenType.SEPARATOR And tk.token_item = "" Then
                    ris &= ";"
                    c_Expr = Right(c_Expr, Len(c_Expr) - 1)
                Else
                    ris &= tk.token_item
                End If
                tk = get_token(c_Expr)
            Loop
        End If
        Return ris
    End Function
    ''' <summary>
    ''' Shifts references at or after DaRiga or DaColonna by the given offsets, passing ChangeFixed
    ''' on to CellRifAdd. When the offset is negative, a reference to exactly the removed row or
    ''' column becomes "#ErrRif". For example, OffsetRiga -1 and DaRiga 4 turn a row-4 reference
    ''' into "#ErrRif" and move a row-6 reference up by one.
    ''' </summary>
    Public Function ReplicaFormula(ByRef Formula As String, ByVal OffsetRiga As Integer, ByVal DaRiga As Integer, ByVal OffsetColonna As Integer, ByVal DaColonna As Integer, ByVal ChangeFixed As Boolean) As String
        Dim ris As String
        Dim tk As Analizzatore.Token
        Dim c_Expr As String
        Dim flg_Row, flg_ColFix As Boolean
        Dim v_Row, v_Col As Integer
        Dim errCellRif As String
        c_Expr = Formula
        If Formula <> "" Then
            tk = get_token(c_Expr)
            Do While tk.token_type <> Analizzatore.TokenType.EMPTY
                If tk.token_type = Analizzatore.TokenType.SINGLECELL Then
                    errCellRif = ""
                    DetCellRif(tk.token_item, v_Row, v_Col, flg_ColFix, flg_Row)
                    ' And binds tighter than Or, so this reads as (row deleted at this reference)
                    ' or (column deleted at this reference).
                    If OffsetRiga < 0 And v_Row = DaRiga Or OffsetColonna < 0 And v_Col = DaColonna Then
                        errCellRif = "#ErrRif"
                    End If
                    If (v_Row >= DaRiga Or v_Col >= DaColonna) And errCellRif = "" Then
                        ris &= CellRifAdd(tk.token_item, OffsetRiga, OffsetColonna, ChangeFixed)
                    Else
                        ris &= IIf(errCellRif = "", tk.token_item, errCellRif)
                    End If
                Else
                    If tk.token_type = Analizzatore.TokenType.CHARACTERS Then
                        ris &= "'" & tk.token_item & "'"
                    Else
                        If tk.token_type = Analizzatore.TokenType.SEPARATOR And tk.token_item = "" Then
                            ris &= ";"
                            c_Expr = Right(c_Expr, Len(c_Expr) - 1)
                        Else
                            ris &= tk.token_item
                        End If
                    End If
                End If
                tk = get_token(c_Expr)
            Loop
        End If
        Return ris
    End Function
    ''' <summary>
    ''' Returns a cell's value. CheckAndPush reports a cell already being evaluated, which gives
    ''' CYCLICAL_FORMULA and Nothing. A formula is evaluated once per "row_col_TipoImporto" key,
    ''' e.g. "3_4_1", and cached in TempCellValue. The previous error state is restored afterwards,
    ''' so formula errors do not reach the caller. A missing cell gives 0. Pop runs only when the
    ''' push succeeded, and the table's current row is put back at the end.
    ''' </summary>
    Public Overrides Function DetCellValue(ByVal RowPos As Integer, ByVal ColPos As Integer) As Object
        Dim OldResult As Object, ris As Object
        Dim c_Expr As String
        Dim TipoGrezzo(2) As Object
        Dim CosRif(3), arg(2) As Object
        Dim OldPos As DataRow = CellDataTable.GetCurrentRow
        Dim errcod As Analizzatore.ErrorType
        Dim dr As DataRow
        Dim CellaRiferimento As Analizzatore.OggettoCella
        CellaRiferimento.CodiceTabella = DefaultParameters.Item("TabelleCelle.Codice")
        CellaRiferimento.Riga = RowPos
        CellaRiferimento.Colonna = ColPos
        Dim flg_ok As Boolean = CheckAndPush(CellaRiferimento)
        If flg_ok Then
            prvErrore = Analizzatore.ErrorType.CYCLICAL_FORMULA
        Else
            Dim SringaCaricamento As String = "Codice=" & DefaultParameters.Item("TabelleCelle.Codice") & " And PosRiga=" & RowPos.ToString & " And PosCol=" & ColPos.ToString
            Dim StringDBCaricamento As String = "TC.Codice=" & DefaultParameters.Item("TabelleCelle.Codice") & " And TC.PosRiga=" & RowPos.ToString & " And TC.PosCol=" & ColPos.ToString
            If GetAndCacheRows(CellDataTable, SringaCaricamento, StringDBCaricamento, dr) Then
                If Not IsDBNull(dr.Item("Formula")) AndAlso dr.Item("Formula") <> "" Then
                    c_Expr = dr.Item("Formula")
                    errcod = prvErrore
                    prvErrore = Analizzatore.ErrorType.NO_ERROR
                    'Verifica se il valore è già stato calcolato tramite la chiave della cella ed il tipo di importo richiesto
                    If TempCellValue.Contains(RowPos & "_" & ColPos & "_" & TipoImporto) Then
                        'Prende il valore già inserito nella tabella temporanea
                        ris = TempCellValue.Item(RowPos & "_" & ColPos & "_" & TipoImporto)
                    Else
                        ris = livello1(get_token(c_Expr), c_Expr)
                        ' Rounds with the environment's rounding rule only when the cell sets a
                        ' decimal count of 0 or more.
                        If dr.Item("NumeroDecimali") > -1 And Not (ris Is Nothing) Then
                            ris = prvAppEnv.Arrotonda(prvAppEnv.EnvCriterioArrotondamento, ris, dr.Item("NumeroDecimali"))
                        End If
                        ' A formula ending in OBJECT_NOT_FOUND with no value, such as one of the
                        ' print functions above, counts as 0.
                        If prvErrore = Analizzatore.ErrorType.OBJECT_NOT_FOUND AndAlso ris Is Nothing Then
                            ris = 0
                        End If
                        TempCellValue.Add(RowPos & "_" & ColPos & "_" & TipoImporto, ris)
                    End If
                    prvErrore = errcod
                Else
                    ' Cells without a formula return their text for type 1, or Valore1 or Valore2
                    ' for types 2 and 3 according to TipoImporto; any other combination returns
                    ' Nothing.
                    Select Case dr.Item("TipoContenuto")
                        Case 1
                            ris = dr.Item("Contenuto")
                        Case 2, 3
                            Select Case TipoImporto
                                Case 1
                                    ris = dr.Item("Valore1")
                                Case 2
                                    ris = dr.Item("Valore2")
                            End Select
                    End Select
                End If
            Else
                ris = 0
            End If
            Pop()
        End If
        CellDataTable.SetCurrentRow(OldPos)
        Return ris
    End Function

    Public Event FunctionExecutionDone(ByRef FunctionName As String, ByVal PercentDone As Integer, ByVal ItemCount As Integer)


    Private Sub AnalizzatoreTabelle_FunctionExecutionDone(ByRef FunctionName As String, ByVal PercentDone As Integer, ByVal ItemCount As Integer) Handles Me.FunctionExecutionDone

    End Sub
End Class

End Namespace
