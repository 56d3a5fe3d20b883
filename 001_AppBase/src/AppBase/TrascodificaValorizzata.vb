' Maps the balance-data codes (ContoDatiBil) of one bilancio onto Conto/SottoConto pairs, computes
' an amount for each mapping row from a DEDatiBilancio table, and writes mapping changes back to
' Trascodifica. The constructor sets up the query and loads the balance data. GetTable then fills
' the mapping table, and the RowChanged handler computes ImportoOrigine and Importo for each row
' as it is loaded or edited, using ApplicaRegola for sign and filter rules. CalcolaTotali groups
' the computed rows into a totals table and a detail table that RilevaPosteInter reads, so it must
' run after GetTable and before RilevaPosteInter. Update, Copia, Cancella and
' CancellaContiNonPresenti write to the database directly.
Namespace AppBase
Public Class TrascodificaValorizzata
    Inherits AppDb.AppDbTable

    ''' <summary>
    ''' Command runner: Update fills its Param slots and runs its insert, update and delete
    ''' commands, and the cross-connection Copia imports rows into it.
    ''' </summary>
    Private CurrTras As AppDBBaseClass.Trascodifica
    ''' <summary>
    ''' Balance data for this bilancio, loaded once in the constructor; amounts, descriptions and
    ''' existence checks read its CodConto, Importo, SocietaExt and Descrizione columns in memory.
    ''' </summary>
    Private DatiCompleti As DEDatiBilancio

    ''' <summary>
    ''' Declared WithEvents so CurrTable_RowChanged runs on row changes; GetTable reassigns it to
    ''' the table the base class fills, so the handler follows that table.
    ''' </summary>
    Private WithEvents CurrTable As DataTable
    Private prvTotaleImporto As Decimal
    Private prvTotalePosteInter As Decimal
    Private prvNumeroPosteInter As Integer

    ''' <summary>
    ''' Totals per Conto/SottoConto built by CalcolaTotali; it is cleared and refilled on each call
    ''' and the same object is returned, so a table returned earlier changes too.
    ''' </summary>
    Private prvResult As New DataTable
    ''' <summary>
    ''' Detail rows for PosteInter entries (Conto, SottoConto, CodSocietaPoste, ImportoPosteInter);
    ''' recreated by each CalcolaTotali call and Nothing before the first one.
    ''' </summary>
    Private dettaglioPoste As DataTable
    ''' <summary>
    ''' Re-entrancy guard: the handler writes to the row it is handling, which raises RowChanged
    ''' again; while True, those nested events are ignored.
    ''' </summary>
    Private IsChanging As Boolean = False
    ''' <summary>
    ''' True only while the base class loads rows in GetTable; the handler then accepts each row's
    ''' changes and skips CapoConto='T' rows, whose prefix totals need the whole table.
    ''' </summary>
    Private IsFillingTable As Boolean = False
    ''' <summary>
    ''' Sorted view shared by CalcolaTotali, _CalcolaTotali and _RilevaPosteInter; each of them
    ''' replaces it, so it reflects the last call.
    ''' </summary>
    Private prvOrdinePerConto As DataView
    ''' <summary>
    ''' Kept for Cancella, which deletes by this code.
    ''' </summary>
    Protected Friend prvCodiceBilancio As Integer
    Private prvDataAdapterConn As AppDb.AppDbConnection
    ''' <summary>
    ''' Aziende table loaded by CalcolaTotali to turn a SocietaExt value into a code through
    ''' GetCodice.
    ''' </summary>
    Private prvAziende As AppDBBaseClass.Aziende

    Public ReadOnly Property TotalePosteInter() As Decimal
        Get
            Return prvTotalePosteInter
        End Get
    End Property

    Public ReadOnly Property TotaleImporto() As Decimal
        Get
            Return prvTotaleImporto
        End Get
    End Property

    ''' <summary>
    ''' Configures the base query for one bilancio, keeps a first reference to the internal table,
    ''' creates the command runner and loads the balance data; the mapping rows themselves are
    ''' loaded later by GetTable.
    ''' </summary>
    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal CodiceBilancio As Integer)
        MyBase.New(DataAdapterConn, Name)
        ' The LEFT JOIN to the derived set DA supplies DatiAssenti, which is non-null for a
        ' mapping row that matches a DA row. The first branch of DA lists CapoConto='F' rows of
        ' this bilancio whose ContoDatiBil has no DatiBilancio code linked to the bilancio through
        ' BilanciDatiBilancio. The second branch works on CapoConto='T' rows, using their code
        ' plus '%' as a LIKE prefix.
        MyBase.FromString = _
        "Trascodifica T " & _
        "LEFT OUTER JOIN ((SELECT DISTINCT CodiceBilancio,Conto,SottoConto,ContoDatiBil FROM " & _
                        "(Trascodifica T LEFT OUTER JOIN (DatiBilancio DB INNER JOIN BilanciDatiBilancio BDB ON (BDB.DatiBilancioID=DB.CodDefinizione)) ON (T.ContoDatiBil=DB.CodConto AND T.CodiceBilancio=BDB.BilancioID)) " & _
                        "Where T.CodiceBilancio=? AND T.CapoConto='F' And CodConto IS NULL) " & _
                        "UNION " & _
                        "(SELECT T.CodiceBilancio,T.Conto,T.SottoConto,T.ContoDatiBil1 FROM " & _
                        "(SELECT DISTINCT DB.CodConto,Descrizione FROM DatiBilancio DB INNER JOIN BilanciDatiBilancio BDB ON (DB.CodDefinizione=BDB.DatiBilancioID) WHERE BDB.BilancioID=?) PC1," & _
                        "(SELECT ContoDatiBil+'%' AS ContoDatiBil1,Conto,SottoConto,CodiceBilancio FROM Trascodifica WHERE CapoConto='T' And CodiceBilancio=?) T " & _
                        "WHERE PC1.CodConto LIKE T.ContoDatiBil1 AND PC1.CodConto NOT IN (SELECT ContoDatiBil FROM Trascodifica WHERE CodiceBilancio=? And CapoConto='F') " & _
                        "GROUP BY T.CodiceBilancio,T.Conto,T.SottoConto,T.ContoDatiBil1 " & _
                        "HAVING COUNT(*)=0)) " & _
                        "DA ON (T.CodiceBilancio=DA.CodiceBilancio AND T.Conto=DA.Conto AND T.SottoConto=DA.SottoConto AND T.ContoDatiBil=DA.ContoDatiBil)"
        MyBase.FieldsNameList = "T.CodiceBilancio,T.ContoDatiBil,T.Conto,T.SottoConto,CapoConto,Segno,Regola,AppRegolaSuSottoConto,CodSocietaPoste,DA.Conto AS DatiAssenti"
        ' Four-part key; Update passes the same four columns, in their original version, to locate
        ' changed and deleted rows.
        MyBase.KeyFieldsList = "CodiceBilancio,ContoDatiBil,Conto,SottoConto"
        MyBase.WhereString = "T.CodiceBilancio=?"

        ' The query holds five ? placeholders, four inside FromString and one in WhereString,
        ' bound by position; every slot must be set even though all carry the same code.
        MyBase.Param(0) = CodiceBilancio
        MyBase.Param(1) = CodiceBilancio
        MyBase.Param(2) = CodiceBilancio
        MyBase.Param(3) = CodiceBilancio
        MyBase.Param(4) = CodiceBilancio

        ' GetTable reassigns this after the schema is loaded.
        CurrTable = MyBase.GetIntDataTable()
        CurrTras = New AppDBBaseClass.Trascodifica(DataAdapterConn, Name)
        ' Loaded now so the RowChanged computations have balance data when GetTable fills the
        ' rows.
        DatiCompleti = New DEDatiBilancio(DataAdapterConn, "TrasDatiCompleti", CodiceBilancio)
        DatiCompleti.GetTable()

        ' Filled by CalcolaTotali: Importo is the group's sum of row amounts, and
        ' ImportoPosteInter and NumeroPosteInter are the group's PosteInter total and count.
        prvResult.Columns.Add("Conto", GetType(String))
        prvResult.Columns.Add("SottoConto", GetType(String))
        prvResult.Columns.Add("Importo", GetType(Decimal))
        prvResult.Columns.Add("ImportoPosteInter", GetType(Decimal))
        prvResult.Columns.Add("NumeroPosteInter", GetType(Integer))

        prvCodiceBilancio = CodiceBilancio
        prvDataAdapterConn = DataAdapterConn
    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

    ''' <summary>
    ''' The schema is read first so the computed columns and defaults exist before rows arrive; rows
    ''' are then loaded with IsFillingTable set, so each one gets its amounts and is accepted as
    ''' unchanged.
    ''' </summary>
    Public Overrides Function GetTable()
        MyBase.GetTableSchema()
        CurrTable = MyBase.GetIntDataTable
        ' Computed in memory by CurrTable_RowChanged; not in the select list and not sent by
        ' Update.
        CurrTable.Columns.Add("ImportoOrigine", GetType(System.Decimal))
        CurrTable.Columns.Add("Importo", GetType(System.Decimal))
        ' Defaults match what the handler expects: Segno 1 keeps the sign, Regola 0 lets
        ' ApplicaRegola pass every amount, and CapoConto 'F' marks a single code.
        CurrTable.Columns("Segno").DefaultValue = 1
        CurrTable.Columns("Regola").DefaultValue = 0
        CurrTable.Columns("CapoConto").DefaultValue = "F"
        CurrTable.Columns("AppRegolaSuSottoConto").DefaultValue = "T"
        IsFillingTable = True
        MyBase.GetTable()
        IsFillingTable = False

        Dim ContoRow As DataRow
        ' Makes the joined DatiAssenti column writable when it is present.
        If GetIntDataTable().Columns.Contains("DatiAssenti") Then
            GetIntDataTable().Columns("DatiAssenti").ReadOnly = False
        End If
        ' Second pass for CapoConto='T' rows: their totals exclude codes mapped by any 'F' row, so
        ' they can be computed only once every row is loaded. The handler is called directly with
        ' a Change action, and since IsFillingTable is now False it does not accept these rows'
        ' changes.
        For Each ContoRow In MyBase.GetIntDataTable().Select("CapoConto='T'")
            CurrTable_RowChanged(MyBase.GetIntDataTable, New System.Data.DataRowChangeEventArgs(ContoRow, DataRowAction.Change))
        Next
    End Function

    ''' <summary>
    ''' Sends pending changes through CurrTras in three passes: modified, then deleted, then added
    ''' rows. Each row is accepted right after its command, so it is not sent again.
    ''' </summary>
    Public Overrides Function Update()
        CurrTras.ParameterType = ParameterTypeAvaiable.EXTERNAL


        Dim j As Integer
        Dim CurSel() As System.Data.DataRow = MyBase.SelectRowChanged(DataRowState.Modified)
        ' Any exception stops the remaining passes; rows already sent stay accepted, and the rest
        ' keep their pending state.
        Try
            For j = 0 To CurSel.GetUpperBound(0)
                CurrTras.Param(0) = CurSel(j).Item("CodiceBilancio")
                CurrTras.Param(1) = CurSel(j).Item("ContoDatiBil")
                CurrTras.Param(2) = CurSel(j).Item("Conto")
                CurrTras.Param(3) = CurSel(j).Item("SottoConto")
                CurrTras.Param(4) = CurSel(j).Item("CapoConto")
                CurrTras.Param(5) = CurSel(j).Item("Segno")
                CurrTras.Param(6) = CurSel(j).Item("Regola")
                CurrTras.Param(7) = CurSel(j).Item("AppRegolaSuSottoConto")
                CurrTras.Param(8) = CurSel(j).Item("CodSocietaPoste")

                ' Slots 0-8 carry the new values and 9-12 the original key, so a row whose key
                ' columns were edited is still found under its old key.
                CurrTras.Param(9) = CurSel(j).Item("CodiceBilancio", DataRowVersion.Original)
                CurrTras.Param(10) = CurSel(j).Item("ContoDatiBil", DataRowVersion.Original)
                CurrTras.Param(11) = CurSel(j).Item("Conto", DataRowVersion.Original)
                CurrTras.Param(12) = CurSel(j).Item("SottoConto", DataRowVersion.Original)

                CurrTras.ExecDirectCommand(AppDb.AppDbTable.AvaiableOperationType.DB_UPDATE)
                CurSel(j).AcceptChanges()
            Next
            ' Deleted rows keep only their Original version, so the key is read from it.
            CurSel = MyBase.SelectRowChanged(DataRowState.Deleted)
            For j = 0 To CurSel.GetUpperBound(0)
                CurrTras.Param(0) = CurSel(j).Item("CodiceBilancio", DataRowVersion.Original)
                CurrTras.Param(1) = CurSel(j).Item("ContoDatiBil", DataRowVersion.Original)
                CurrTras.Param(2) = CurSel(j).Item("Conto", DataRowVersion.Original)
                CurrTras.Param(3) = CurSel(j).Item("SottoConto", DataRowVersion.Original)
                CurrTras.ExecDirectCommand(AppDb.AppDbTable.AvaiableOperationType.DB_DELETE)
                CurSel(j).AcceptChanges()
            Next
            ' Deletes run before inserts, so a key removed and re-added in the same session is
            ' deleted before the new row is inserted.
            CurSel = MyBase.SelectRowChanged(DataRowState.Added)
            For j = 0 To CurSel.GetUpperBound(0)
                CurrTras.Param(0) = CurSel(j).Item("CodiceBilancio")
                CurrTras.Param(1) = CurSel(j).Item("ContoDatiBil")
                CurrTras.Param(2) = CurSel(j).Item("Conto")
                CurrTras.Param(3) = CurSel(j).Item("SottoConto")
                CurrTras.Param(4) = CurSel(j).Item("CapoConto")
                CurrTras.Param(5) = CurSel(j).Item("Segno")
                CurrTras.Param(6) = CurSel(j).Item("Regola")
                CurrTras.Param(7) = CurSel(j).Item("AppRegolaSuSottoConto")
                CurrTras.Param(8) = CurSel(j).Item("CodSocietaPoste")
                CurrTras.ExecDirectCommand(AppDb.AppDbTable.AvaiableOperationType.DB_INSERT)
                CurSel(j).AcceptChanges()
            Next
        Catch
        End Try
    End Function

    ''' <summary>
    ''' Computes ImportoOrigine and Importo for an added or changed row from DatiCompleti. 'F' rows
    ''' use the exact code; 'T' rows add every code beginning with ContoDatiBil that no 'F' row
    ''' maps. When AppRegolaSuSottoConto is 'T', the rule is applied once to the total; otherwise it
    ''' is applied to each balance row.
    ''' </summary>
    Private Sub CurrTable_RowChanged(ByVal sender As Object, ByVal e As DataRowChangeEventArgs) Handles CurrTable.RowChanged
        Dim Variazione As DataRowChangeEventArgs
        If IsChanging = False And (e.Action = DataRowAction.Add Or e.Action = DataRowAction.Change) Then
            IsChanging = True
            Variazione = e
            Try
                ' A row with no CapoConto is treated as a single code, with the rule applied to
                ' its total.
                If Variazione.Row.Item("CapoConto") Is System.DBNull.Value Then
                    Variazione.Row.Item("CapoConto") = "F"
                    Variazione.Row.Item("AppRegolaSuSottoConto") = "T"
                End If
                If Variazione.Row.Item("CapoConto") <> "T" Then
                    ' SUM over no matching rows yields DBNull, which is replaced by 0 below.
                    Variazione.Row.Item("ImportoOrigine") = DatiCompleti.GetDataTable().Compute("SUM(Importo)", "CodConto = '" & Variazione.Row.Item("ContoDatiBil") & "'")
                    If Variazione.Row.Item("ImportoOrigine") Is System.DBNull.Value Then
                        Variazione.Row.Item("ImportoOrigine") = 0
                    End If
                    ' Example with balance rows 100 and -40, Segno 1, Regola 1: on the total, 60
                    ' passes and Importo is 60; per row, 100 passes and -40 gives 0, so Importo is
                    ' 100.
                    If Variazione.Row.Item("AppRegolaSuSottoConto") = "T" Then
                        Variazione.Row.Item("Importo") = ApplicaRegola(Variazione.Row.Item("ImportoOrigine"), Variazione.Row.Item("Segno"), Variazione.Row.Item("Regola"))
                    Else
                        Dim rowX() As DataRow = DatiCompleti.GetDataTable().Select("CodConto = '" & Variazione.Row.Item("ContoDatiBil") & "'")
                        Dim jX As Integer
                        Variazione.Row.Item("Importo") = 0
                        For jX = 0 To rowX.GetUpperBound(0)
                            Variazione.Row.Item("Importo") = Variazione.Row.Item("Importo") + ApplicaRegola(rowX(jX).Item("Importo"), Variazione.Row.Item("Segno"), Variazione.Row.Item("Regola"))
                        Next
                    End If

                Else
                    Dim row() As DataRow
                    Dim j As Integer

                    ' During the fill these rows are left for the second pass in GetTable.
                    If Not IsFillingTable Then
                        If Variazione.Row.Item("AppRegolaSuSottoConto") = "T" Then
                            ' Prefix match: a ContoDatiBil of '12' takes codes such as '12' and
                            ' '1205'. The 'F' check below looks at the whole table, not only at
                            ' rows with the same Conto.
                            row = DatiCompleti.GetDataTable().Select("CodConto LIKE '" & Variazione.Row.Item("ContoDatiBil") & "%'")
                            Variazione.Row.Item("Importo") = 0
                            For j = 0 To row.GetUpperBound(0)
                                'Carica del dati da MyBase.GetIntDataTable solo se il conto non esiste
                                If MyBase.GetIntDataTable().Select("ContoDatiBil='" & row(j).Item("CodConto") & "' And CapoConto='F'").Length = 0 Then
                                    Variazione.Row.Item("Importo") = Variazione.Row.Item("Importo") + _
                                                IIf(IsDBNull(row(j).Item("Importo")), 0, row(j).Item("Importo"))
                                End If

                            Next j
                            ' Raw amounts are summed with DBNull taken as 0, then the rule is
                            ' applied once to the sum.
                            Variazione.Row.Item("Importo") = ApplicaRegola(Variazione.Row.Item("Importo"), Variazione.Row.Item("Segno"), Variazione.Row.Item("Regola"))
                        Else
                            ' Here the rule is applied to each code's amount before summing.
                            row = DatiCompleti.GetDataTable().Select("CodConto LIKE '" & Variazione.Row.Item("ContoDatiBil") & "%'")
                            Variazione.Row.Item("Importo") = 0
                            For j = 0 To row.GetUpperBound(0)
                                'Carica del dati da MyBase.GetIntDataTable solo se il conto non esiste
                                If MyBase.GetIntDataTable().Select("ContoDatiBil='" & row(j).Item("CodConto") & "' And CapoConto='F'").Length = 0 Then
                                    Variazione.Row.Item("Importo") = Variazione.Row.Item("Importo") + _
                                                    ApplicaRegola(IIf(IsDBNull(row(j).Item("Importo")), 0, row(j).Item("Importo")), Variazione.Row.Item("Segno"), Variazione.Row.Item("Regola"))
                                End If
                            Next j

                        End If

                    End If
                End If
                ' Accepting during the fill keeps loaded rows Unchanged even though the computed
                ' columns were written, so they are not in the Modified state afterwards.
                If IsFillingTable Then
                    e.Row.AcceptChanges()
                Else
                End If
            Catch ex As Exception
                ' The error is shown in a message box, and the row keeps whatever was written
                ' before the failure; the guard is reset below in both cases.
                MsgBox(ex.ToString)
            End Try
            Variazione = Nothing
            IsChanging = False
        End If
    End Sub

    ''' <summary>
    ''' Returns Importo times Segno when Importo and Regola do not have opposite signs, else 0.
    ''' Regola 0 passes every amount, a positive Regola keeps amounts at or above 0, and a negative
    ''' one keeps amounts at or below 0. Example with Importo -50 and Segno 1: Regola 1 gives 0, and
    ''' Regola -1 gives -50.
    ''' </summary>
    Private Function ApplicaRegola(ByVal Importo As Decimal, ByVal Segno As Short, ByVal Regola As Short) As Decimal
        If Importo * Regola >= 0 Then
            Return Importo * Segno
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Returns the Descrizione of the first balance row with exactly this code, or an empty string
    ''' when none matches.
    ''' </summary>
    Public Function GetDescrizioneDatiBilalancio(ByRef Conto As String) As String
        Dim row() As DataRow = DatiCompleti.GetDataTable().Select("CodConto = '" & Conto & "'")
        GetDescrizioneDatiBilalancio = ""
        If row.Length > 0 Then
            GetDescrizioneDatiBilalancio = row(0).Item("Descrizione")
        End If
    End Function

    ''' <summary>
    ''' Walks the rows sorted by Conto and SottoConto and writes one prvResult row each time the key
    ''' changes, holding the sum of Importo and the PosteInter total and count; each PosteInter
    ''' entry also goes to dettaglioPoste. Needs GetTable first so Importo is computed, and returns
    ''' Nothing when the table has no current rows.
    ''' </summary>
    Public Function CalcolaTotali(ByRef ConnessioneGlobale As AppDb.AppDbConnection) As DataTable
        Dim CodSocietaPoste As Integer
        Dim conta As Integer = 0
        Dim Totale As Decimal
        Dim TotaleConPosteInter As Decimal
        Dim NumeroPosteInter As Integer
        Dim TmpElenco As Object
        Dim TmpConto, TmpSottoConto As String
        Dim Rows, TmpRows() As DataRow
        Dim ConPosteInter As Boolean = False

        InitDettaglioPoste()
        ' CurrentRows leaves out deleted rows; sorting puts equal Conto/SottoConto pairs next to
        ' each other, which the break test below relies on.
        prvOrdinePerConto = New DataView(MyBase.GetIntDataTable, "", "Conto,SottoConto", DataViewRowState.CurrentRows)
        ' Read through the connection passed in, not this object's own connection.
        prvAziende = New AppDBBaseClass.Aziende(ConnessioneGlobale, "prvAziende")
        prvAziende.GetTable()
        prvResult.Clear()

        If prvOrdinePerConto.Count <= 0 Then Exit Function

        TmpConto = prvOrdinePerConto(0).Item("Conto")
        TmpSottoConto = prvOrdinePerConto(0).Item("SottoConto")
        Do
            ' Every row counts toward the group total, whatever its PosteInter state.
            Totale += prvOrdinePerConto(conta).Item("Importo")

            CodSocietaPoste = -1
            ConPosteInter = False
            Dim Importo As Decimal
            If prvOrdinePerConto(conta).Item("CapoConto") <> "T" Then
                ' An explicit CodSocietaPoste on the mapping row wins; otherwise the balance rows
                ' with a non-empty SocietaExt decide, and the code comes from the first such row.
                If Not IsDBNull(prvOrdinePerConto(conta).Item("CodSocietaPoste")) Then
                    ConPosteInter = True
                    CodSocietaPoste = prvOrdinePerConto(conta).Item("CodSocietaPoste")
                    Importo = prvOrdinePerConto(conta).Item("Importo")
                Else
                    TmpRows = DatiCompleti.GetDataTable().Select("CodConto='" & prvOrdinePerConto(conta).Item("ContoDatiBil") & "' And SocietaExt<>''")
                    If Not TmpRows Is Nothing AndAlso TmpRows.Length > 0 Then
                        ConPosteInter = True
                        CodSocietaPoste = prvAziende.GetCodice(TmpRows(0).Item("SocietaExt"))
                    End If
                    'Se il conto trascodificato è il capo conto, ragiona a livello di Sottoconti
                    If prvOrdinePerConto(conta).Item("AppRegolaSuSottoConto") = "T" Then
                        ' With the rule on the total, only the SocietaExt part of the balance
                        ' amount is taken, multiplied by Segno (Regola 0 inside ApplicaRegola),
                        ' and only if the full amount passed the rule.
                        If prvOrdinePerConto(conta).Item("ImportoOrigine") * prvOrdinePerConto(conta).Item("Regola") >= 0 Then
                            TmpElenco = DatiCompleti.GetDataTable().Compute("SUM(Importo)", "CodConto='" & prvOrdinePerConto(conta).Item("ContoDatiBil") & "' And SocietaExt<>''")
                            Importo = ApplicaRegola(IIf(IsDBNull(TmpElenco), 0, TmpElenco), prvOrdinePerConto(conta).Item("Segno"), 0)
                        End If
                    Else
                        ' Otherwise the row's whole computed Importo is used.
                        Importo = prvOrdinePerConto(conta).Item("Importo")
                    End If
                End If

                If ConPosteInter Then
                    TotaleConPosteInter += Importo
                    NumeroPosteInter += 1
                    ' LoadDataRow with True adds the row as unchanged; dettaglioPoste has no
                    ' primary key, so each call adds a new row.
                    dettaglioPoste.LoadDataRow(New Object() {prvOrdinePerConto(conta).Item("Conto"), prvOrdinePerConto(conta).Item("SottoConto"), CodSocietaPoste, Importo}, True)
                End If
            Else
                'Se il conto trascodificato è il capo conto ragiona solo a livello di capoconto
                If Not IsDBNull(prvOrdinePerConto(conta).Item("CodSocietaPoste")) Then
                    ConPosteInter = True
                    CodSocietaPoste = prvOrdinePerConto(conta).Item("CodSocietaPoste")
                End If
                ' For 'T' rows, only an explicit CodSocietaPoste makes the row a PosteInter entry,
                ' and its computed Importo is used.
                If ConPosteInter Then
                    TotaleConPosteInter = TotaleConPosteInter + prvOrdinePerConto(conta).Item("Importo")
                    NumeroPosteInter += 1
                    dettaglioPoste.LoadDataRow(New Object() {prvOrdinePerConto(conta).Item("Conto"), prvOrdinePerConto(conta).Item("SottoConto"), CodSocietaPoste, prvOrdinePerConto(conta).Item("Importo")}, True)
                End If
            End If

            conta = conta + 1
            ' A result row is written when the rows run out or the next row has another Conto or
            ' SottoConto. Example: sorted keys (A,1),(A,1),(A,2) give two result rows, the first
            ' summing two rows.
            If conta >= prvOrdinePerConto.Count OrElse (prvOrdinePerConto(conta).Item("SottoConto") <> TmpSottoConto Or prvOrdinePerConto(conta).Item("Conto") <> TmpConto) Then
                Rows = prvResult.NewRow()

                Rows.Item("Conto") = TmpConto
                Rows.Item("SottoConto") = TmpSottoConto
                Rows.Item("Importo") = Totale
                Rows.Item("ImportoPosteInter") = TotaleConPosteInter
                Rows.Item("NumeroPosteInter") = NumeroPosteInter
                prvResult.Rows.Add(Rows)

                ' Accumulators are reset only when another group follows.
                If conta < prvOrdinePerConto.Count Then
                    TmpConto = prvOrdinePerConto(conta).Item("Conto")
                    TmpSottoConto = prvOrdinePerConto(conta).Item("SottoConto")
                    Totale = 0
                    TotaleConPosteInter = 0
                    NumeroPosteInter = 0
                End If
            End If
        Loop While conta < prvOrdinePerConto.Count

        Return prvResult
    End Function

    ''' <summary>
    ''' Returns the detail rows of one Conto/SottoConto from the last CalcolaTotali call;
    ''' dettaglioPoste is created there, so CalcolaTotali must have run first.
    ''' </summary>
    Public Function RilevaPosteInter(ByRef Conto As String, ByRef SottoConto As String) As DataRow()
        Dim jX As Integer
        Dim Collection As New ArrayList
        Collection.AddRange(dettaglioPoste.Select("Conto='" & Conto & "' And SottoConto='" & SottoConto & "'"))
        Return Collection.ToArray(GetType(DataRow))
    End Function

    ''' <summary>
    ''' A fresh table on each call, so detail from an earlier CalcolaTotali is dropped.
    ''' </summary>
    Private Sub InitDettaglioPoste()
        dettaglioPoste = New DataTable
        dettaglioPoste.Columns.Add("Conto", GetType(String))
        dettaglioPoste.Columns.Add("SottoConto", GetType(String))
        dettaglioPoste.Columns.Add("CodSocietaPoste", GetType(Integer))
        dettaglioPoste.Columns.Add("ImportoPosteInter", GetType(Decimal))
    End Sub

    ''' <summary>
    ''' Same grouping and result columns as CalcolaTotali, but PosteInter totals come straight from
    ''' balance rows with a non-empty SocietaExt, no detail rows are recorded, and 'F' rows with
    ''' CodSocietaPoste set add nothing to them.
    ''' </summary>
    Private Function _CalcolaTotali() As DataTable

        Dim conta As Integer = 0
        Dim Totale As Decimal
        Dim TotaleConPosteInter As Decimal
        Dim NumeroPosteInter As Integer
        Dim TmpElenco As Object
        Dim TmpConto, TmpSottoConto As String
        Dim Rows, TmpRows() As DataRow
        Dim NumeroNeutri As Integer

        prvOrdinePerConto = New DataView(MyBase.GetIntDataTable, "", "Conto,SottoConto", DataViewRowState.CurrentRows)
        prvResult.Clear()

        If prvOrdinePerConto.Count <= 0 Then Exit Function

        TmpConto = prvOrdinePerConto(0).Item("Conto")
        TmpSottoConto = prvOrdinePerConto(0).Item("SottoConto")
        Do
            Totale += prvOrdinePerConto(conta).Item("Importo")

            If prvOrdinePerConto(conta).Item("CapoConto") <> "T" Then
                ' For 'F' rows, only AppRegolaSuSottoConto 'T' contributes: the raw SocietaExt
                ' sum, without the rule, counted as one entry.
                If IsDBNull(prvOrdinePerConto(conta).Item("CodSocietaPoste")) OrElse prvOrdinePerConto(conta).Item("CodSocietaPoste") = "" Then
                    TmpElenco = DatiCompleti.GetDataTable().Compute("COUNT(Importo)", "CodConto='" & prvOrdinePerConto(conta).Item("ContoDatiBil") & "' And SocietaExt<>''")
                    If Not TmpElenco Is System.DBNull.Value AndAlso TmpElenco > 0 Then
                        'Se il conto trascodificato è il capo conto, ragiona a livello di Sottoconti
                        If prvOrdinePerConto(conta).Item("AppRegolaSuSottoConto") = "T" Then
                            TotaleConPosteInter += DatiCompleti.GetDataTable().Compute("SUM(Importo)", "CodConto='" & prvOrdinePerConto(conta).Item("ContoDatiBil") & "' And SocietaExt<>''")
                            NumeroPosteInter += 1
                        Else
                        End If
                    End If
                End If
            Else
                If prvOrdinePerConto(conta).Item("AppRegolaSuSottoConto") = "T" Then
                    ' Example with three prefix-matching rows 10, 20 and -5, Segno 1, Regola 1:
                    ' with the rule on the total it adds 25 and a count of 3; per row it adds
                    ' 10+20+0=30 and a count of 3.
                    NumeroNeutri = DatiCompleti.GetDataTable().Compute("COUNT(Importo)", "CodConto LIKE '" & prvOrdinePerConto(conta).Item("ContoDatiBil") & "%' And SocietaExt<>''")
                    If NumeroNeutri > 0 Then
                        TotaleConPosteInter = TotaleConPosteInter + ApplicaRegola(DatiCompleti.GetDataTable().Compute("SUM(Importo)", "CodConto LIKE '" & prvOrdinePerConto(conta).Item("ContoDatiBil") & "%' And SocietaExt<>''"), prvOrdinePerConto(conta).Item("Segno"), prvOrdinePerConto(conta).Item("Regola"))
                        NumeroPosteInter = NumeroPosteInter + NumeroNeutri
                    End If
                Else
                    TmpRows = DatiCompleti.GetDataTable().Select("CodConto LIKE '" & prvOrdinePerConto(conta).Item("ContoDatiBil") & "%' And SocietaExt<>''")
                    For jX As Integer = 0 To TmpRows.GetUpperBound(0)
                        TotaleConPosteInter = TotaleConPosteInter + ApplicaRegola(TmpRows(jX).Item("Importo"), prvOrdinePerConto(conta).Item("Segno"), prvOrdinePerConto(conta).Item("Regola"))
                        NumeroPosteInter = NumeroPosteInter + 1
                    Next
                End If
            End If

            conta = conta + 1
            If conta >= prvOrdinePerConto.Count OrElse (prvOrdinePerConto(conta).Item("SottoConto") <> TmpSottoConto Or prvOrdinePerConto(conta).Item("Conto") <> TmpConto) Then
                Rows = prvResult.NewRow()

                Rows.Item("Conto") = TmpConto
                Rows.Item("SottoConto") = TmpSottoConto
                Rows.Item("Importo") = Totale
                Rows.Item("ImportoPosteInter") = TotaleConPosteInter
                Rows.Item("NumeroPosteInter") = NumeroPosteInter
                prvResult.Rows.Add(Rows)

                If conta < prvOrdinePerConto.Count Then
                    TmpConto = prvOrdinePerConto(conta).Item("Conto")
                    TmpSottoConto = prvOrdinePerConto(conta).Item("SottoConto")
                    Totale = 0
                    TotaleConPosteInter = 0
                    NumeroPosteInter = 0
                End If
            End If
        Loop While conta < prvOrdinePerConto.Count

        Return prvResult
    End Function

    ''' <summary>
    ''' Lists the PosteInter entries of one Conto/SottoConto, computed on the fly: 'F' rows with
    ''' CodSocietaPoste set, and for 'T' rows the prefix-matching balance rows with a non-empty
    ''' SocietaExt. It replaces the shared sorted view with a filtered one.
    ''' </summary>
    Private Function _RilevaPosteInter(ByRef Conto As String, ByRef SottoConto As String) As System.Data.DataRowView()
        Dim jX As Integer
        Dim Collection As New ArrayList
        prvOrdinePerConto = New DataView(GetIntDataTable, "Conto='" & Conto & "' And SottoConto='" & SottoConto & "'", "Conto,SottoConto", DataViewRowState.CurrentRows)
        For jX = 0 To prvOrdinePerConto.Count - 1
            If prvOrdinePerConto(jX).Item("CapoConto") <> "T" Then
                If prvOrdinePerConto(jX).Item("CodSocietaPoste") IsNot System.DBNull.Value Then
                    Collection.Add(prvOrdinePerConto(jX))
                End If
            Else
                Collection.AddRange(DatiCompleti.GetDataTable().Select("CodConto LIKE '" & prvOrdinePerConto(jX).Item("ContoDatiBil") & "%' And SocietaExt<>''"))
            End If
        Next
        Return Collection.ToArray(GetType(DataRowView))
    End Function

    ''' <summary>
    ''' With CapoConto True, any code starting with Codice counts; otherwise only an exact match
    ''' does. COUNT over no rows gives 0, so the result is False.
    ''' </summary>
    Public Function EsisteDatoBilancio(ByRef Codice As String, ByVal CapoConto As Boolean) As Boolean
        Dim Trovati
        If CapoConto Then
            Trovati = DatiCompleti.GetDataTable().Compute("COUNT(CodConto)", "CodConto LIKE '" & Codice & "%'")
        Else
            Trovati = DatiCompleti.GetDataTable().Compute("COUNT(CodConto)", "CodConto='" & Codice & "'")
        End If
        If Not Trovati Is System.DBNull.Value AndAlso Trovati > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Copies all mapping rows of one bilancio onto another in the same database. The destination
    ''' rows are deleted first, then an INSERT ... SELECT copies the source rows with the
    ''' destination code as a constant. The statements run separately, so a failing insert leaves
    ''' the destination empty, and using one code for both deletes the rows and copies nothing.
    ''' </summary>
    Public Sub Copia(ByVal CodiceBilancioSrc As Integer, ByVal CodiceBilancioDest As Integer)
        Dim cmd As New AppDb.AppDbCommand(prvDataAdapterConn.ProviderType)
        cmd.Connection = prvDataAdapterConn
        Try
        cmd.CommandText = "DELETE FROM Trascodifica WHERE CodiceBilancio=" & CodiceBilancioDest.ToString
        cmd.ExecuteNonQuery()
        cmd.CommandText = "INSERT INTO Trascodifica (CodiceBilancio,ContoDatiBil,Conto,SottoConto,CapoConto,Segno,Regola,AppRegolaSuSottoConto,CodSocietaPoste) SELECT " & _
                          CodiceBilancioDest.ToString & ",ContoDatiBil,Conto,SottoConto,CapoConto,Segno,Regola,AppRegolaSuSottoConto,CodSocietaPoste FROM Trascodifica WHERE CodiceBilancio=" & CodiceBilancioSrc.ToString
        cmd.ExecuteNonQuery()
        Finally
            cmd.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Source rows are read through SourceConn with the destination code projected as
    ''' CodiceBilancio. The destination rows are deleted on this object's connection, and the rows
    ''' are imported into CurrTras and written by its Update. Clearing CurrTras first keeps rows
    ''' from an earlier use out of the import.
    ''' </summary>
    Public Sub Copia(ByVal CodiceBilancioSrc As Integer, ByVal CodiceBilancioDest As Integer, ByRef SourceConn As AppDb.AppDbConnection)
        Dim cmd As New AppDb.AppDbCommand(prvDataAdapterConn.ProviderType)
        Dim Source As New AppDBBaseClass.Trascodifica(SourceConn, "SourceTrascod")
        Source.WhereString = "CodiceBilancio=" & CodiceBilancioSrc.ToString
        Source.FieldsNameList = CodiceBilancioDest.ToString & " AS CodiceBilancio,ContoDatiBil,Conto,SottoConto,CapoConto,Segno,Regola,AppRegolaSuSottoConto,CodSocietaPoste"
        cmd.Connection = prvDataAdapterConn
        cmd.CommandText = "DELETE FROM Trascodifica WHERE CodiceBilancio=" & CodiceBilancioDest.ToString
        cmd.ExecuteNonQuery()
        CurrTras.GetDataTable().Clear()
        CurrTras.ImportFrom(Source)
        CurrTras.Update()

    End Sub


    ''' <summary>
    ''' Cancella i record dove il conto non è presente nel bilancio.
    ''' </summary>
    ''' <param name="conn">Connessione attiva</param>
    ''' <param name="codiceBilancio">Codice bilancio</param>
    Public Shared Sub CancellaContiNonPresenti(ByVal conn As AppDb.AppDbConnection, ByVal codiceBilancio As Integer)

        Dim cmd As AppDb.AppDbCommand = New AppDb.AppDbCommand(conn.ProviderType)
        cmd.Connection = conn

        'Query eseguita in SQL Server
        cmd.CommandText = "DELETE FROM Trascodifica FROM Trascodifica LEFT OUTER JOIN BilanciRighe ON Trascodifica.Conto = BilanciRighe.Conto AND Trascodifica.SottoConto = BilanciRighe.Sottoconto AND Trascodifica.CodiceBilancio = BilanciRighe.BilancioID "
        cmd.CommandText &= "WHERE (Trascodifica.CodiceBilancio = " & codiceBilancio.ToString & ") AND (BilanciRighe.BilancioID IS NULL)"
        cmd.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Deletes every stored mapping row of this object's bilancio in the database; the in-memory
    ''' table is left unchanged.
    ''' </summary>
    Public Sub Cancella()
        Dim cmd As New AppDb.AppDbCommand(prvDataAdapterConn.ProviderType)
        cmd.Connection = prvDataAdapterConn
        cmd.CommandText = "DELETE FROM Trascodifica WHERE CodiceBilancio=" & prvCodiceBilancio.ToString
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Returns the internal table, which includes ImportoOrigine, Importo and DatiAssenti once
    ''' GetTable has run.
    ''' </summary>
    Public Function GetDataTable() As DataTable
        Return MyBase.GetIntDataTable
    End Function
End Class
End Namespace
