' The form loads the aggregation rules of BilancioID into a table that both the grid and the
' weight spinner edit. New rules arrive from a SelezionaBilancio window through its SelectedRow
' event, and removals only mark rows. Nothing reaches the database until OK, which saves the
' rules, passes the remaining rows to Aggregatore, checks compatibility, then aggregates and
' reports in message boxes. AppEnv, BilancioID, CodiceStruttura and Aggregatore must be set before
' the form loads or OK is pressed.
Namespace AppBase
    ''' <summary>
    ''' Parameters of the aggregation of the aggregated balance BilancioID (structure CodiceStruttura): the balances of the
    ''' companies that make it up, each with its weight (RegoleAggregazione), which columns are aggregated and whether the
    ''' adjusted balances are used; Aggregatore does the work.
    ''' </summary>
    Public Class ParametriAggregatore

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Public AppEnv As AppObject.AppEnv
        Public BilancioID As Integer
        Public CodiceStruttura As Integer
        Public Aggregatore As AggregatoreBilanci

        Private prvRegole As AppDBBaseClass.RegoleAggregazione
        Private WithEvents SelBilancio As SelezionaBilancio

        Private Sub ParametriAggregatore_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' In the designer there is no environment, so no data is read.
            If Me.DesignMode Then Exit Sub

            prvRegole = New AppDBBaseClass.RegoleAggregazione(AppEnv.EnvConnLocal.Conn, "RegoleAggregazione")
            prvRegole.WhereString = "BilancioID=?"
            prvRegole.Param(0) = BilancioID
            prvRegole.GetTable()
            ' Every new row, including the one made with NewRow in SelBilancio_SelectedRow, starts
            ' with weight 1.
            prvRegole.GetDataTable.Columns("Fattore").DefaultValue = 1

            AppGrid1.DataSource = prvRegole.GetDataTable
            AppGrid1.ColumnVisible("BilancioID") = False
            AppGrid1.ColumnVisible("TipoFiltro") = False
            AppGrid1.ColumnVisible("Filtro") = False
            AppGrid1.ColumnCaption("CodAzienda") = "Società"
            AppGrid1.ColumnCaption("CodBilancio") = "Bilancio"
            ' The spinner is bound through the form's binding context to the same table, so it
            ' edits the weight of the current rule; OK ends that edit before saving.
            SpinFattore.DataBindings.Add("EditValue", prvRegole.GetDataTable, "Fattore")
        End Sub

        ''' <summary>
        ''' A balance of any company, with the structure of the aggregated balance, is added with weight 1.
        ''' </summary>
        Private Sub btnAggiungi_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAggiungi.Click
            ' Only one picker is kept. While it is open, a second click brings it forward instead
            ' of opening another.
            If SelBilancio Is Nothing OrElse SelBilancio.IsDisposed Then
                SelBilancio = New SelezionaBilancio
                SelBilancio.AppEnv = AppEnv
                SelBilancio.CodiceBilancio = BilancioID
                SelBilancio.CodiceStruttura = CodiceStruttura
                ' With CodiceBilancio set, this keeps the aggregated balance itself out of the
                ' current company's list.
                SelBilancio.EscludiBilancioCorrente = True
                SelBilancio.MdiParent = Me.MdiParent
                SelBilancio.Show()
            Else
                SelBilancio.Activate()
            End If
        End Sub

        Private Sub SelBilancio_SelectedRow(ByRef Row As DataRow, ByRef Conn As AppDb.AppDbConnection) Handles SelBilancio.SelectedRow
            Dim Regola As DataRow

            ' A balance already in the rules is ignored silently. For company 3 and balance 12 the
            ' filter is CodAzienda=3 AND CodBilancio=12, and any match ends the handler.
            If prvRegole.GetDataTable.Select("CodAzienda=" & CInt(Row("CodAzienda")) & " AND CodBilancio=" & CInt(Row("Codice"))).Length > 0 Then Exit Sub
            Regola = prvRegole.GetDataTable.NewRow
            Regola("BilancioID") = BilancioID
            Regola("CodAzienda") = Row("CodAzienda")
            Regola("CodBilancio") = Row("Codice")
            Regola("Fattore") = 1
            prvRegole.GetDataTable.Rows.Add(Regola)
        End Sub

        Private Sub btnRimuovi_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRimuovi.Click
            Dim Vista As DevExpress.XtraGrid.Views.Grid.GridView = AppGrid1.MainView
            Dim Regola As DataRow = Vista.GetDataRow(Vista.FocusedRowHandle)

            ' The row is only marked deleted; it leaves the database when OK saves, and Annulla
            ' keeps it.
            If Not Regola Is Nothing Then Regola.Delete()
        End Sub

        ''' <summary>
        ''' Saves the rules, checks that the balances agree with the aggregated one and adds their
        ''' amounts into it, then lists the accounts that did not match.
        ''' </summary>
        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
            Dim Anomali As ContiAnomaliCollection
            Dim Testo As String

            ' Commits a weight still being typed in the spinner, otherwise Update would not see
            ' it.
            Me.BindingContext(prvRegole.GetDataTable).EndCurrentEdit()
            ' The rules are written before the check, so they stay saved even when the balances
            ' prove incompatible or the aggregation throws.
            prvRegole.Update()
            ' Select with no filter returns the current rows, so rules just deleted are not passed
            ' on.
            Aggregatore.RegoleAggregazione = prvRegole.GetDataTable.Select()

            Me.Cursor = Cursors.WaitCursor
            Try
                If Not Aggregatore.VerificaParametriBilanci(chkPrimaColonna.Checked, chkSecondaColonna.Checked, AppDBBaseClass.BilanciTeste.ColonneBilancio.Prima, AppDBBaseClass.BilanciTeste.ColonneBilancio.Seconda) Then
                    Testo = "I bilanci non sono compatibili con il bilancio aggregato:"
                    For Each Info As InfoIncompatibilita In Aggregatore.Incompatibilita
                        Testo &= vbCrLf & Info.Bilancio("DescBilancio") & ": " & IIf(Info.Tipo = InfoIncompatibilita.TipoIncompatibilita.Struttura, "struttura", Info.NomeCampo)
                    Next
                    ' Exit Sub skips the reset further down, so each early exit restores the
                    ' cursor itself.
                    Me.Cursor = Cursors.Default
                    MsgBox(Testo, MsgBoxStyle.Exclamation)
                    Exit Sub
                End If
                Anomali = Aggregatore.AggregaBilanciConVerificaConti(chkPrimaColonna.Checked, chkSecondaColonna.Checked, AppDBBaseClass.BilanciTeste.ColonneBilancio.Prima, AppDBBaseClass.BilanciTeste.ColonneBilancio.Seconda, chkRettificato.Checked)
            Catch ex As Exception
                Me.Cursor = Cursors.Default
                MsgBox(ex.Message, MsgBoxStyle.Critical)
                Exit Sub
            End Try
            Me.Cursor = Cursors.Default

            If Anomali.Count = 0 Then
                MsgBox("Aggregazione completata.", MsgBoxStyle.Information)
            Else
                Testo = "Aggregazione completata con " & Anomali.Count & " conti non corrispondenti:"
                For Each Conto As ContiAnomali In Anomali
                    ' Each account shows as Conto/Sottoconto followed by the reason. An anomaly of
                    ' type ContoInesistente on 10/5 reads "10/5 non presente"; any other anomaly
                    ' gives the name of its field.
                    Testo &= vbCrLf & Conto.BilancioRiga("Conto") & "/" & Conto.BilancioRiga("Sottoconto") & IIf(Conto.Tipo = ContiAnomali.TipoAnomalia.ContoInesistente, " non presente", " " & Conto.NomeCampo)
                Next
                MsgBox(Testo, MsgBoxStyle.Information)
            End If
            Me.Close()
        End Sub

        ''' <summary>
        ''' Closing here drops rules added or removed since the last OK, since only OK calls Update.
        ''' </summary>
        Private Sub btnAnnulla_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAnnulla.Click
            Me.Close()
        End Sub

    End Class
End Namespace
