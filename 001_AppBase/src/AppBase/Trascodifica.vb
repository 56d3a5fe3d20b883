' Edits the mappings of one balance between the accounts of a structure and the accounts of the
' imported data. Load builds the account and sub-account lists, the two views of the imported
' accounts and the mapping table DETrascodifica, which receives all four, and then binds the
' editors to that table. The grid of imported accounts beside the form fills the mapping's
' ContoDatiBil when it is double-clicked or when a new record starts. Choosing an account narrows
' the sub-account list through a DataView. After a save or a delete the imported accounts are
' shown again, so their use counts follow the change. AppEnv, CodiceBilancio and CodiceTraduzione
' must be set before Load, which reads them.
Namespace AppBase
    ''' <summary>
    ''' Transcoding of the balance CodiceBilancio (Trascodifica): which imported accounts (ContoDatiBil) make up each account and sub-account of the structure CodiceStruttura,
    ''' with sign and rule. BloccaBilancio opens it read-only. Beside each mapping the accounts of the imported data
    ''' (DEPianoConti) show how many mappings use them; the ones no mapping uses yet can be listed alone (DEPianoContiTrans).
    ''' </summary>
    Public Class Trascodifica

        Public AppEnv As AppObject.AppEnv
        Public CodiceBilancio As Integer
        Public CodiceStruttura As Integer
        Public CodiceTraduzione As Integer
        Public BloccaBilancio As Boolean

        Private prvTabella As DETrascodifica
        Private prvConti As TrasRigheBilancio
        Private prvSottoConti As TrasRigheBilancio
        Private prvPianoConti As DEPianoConti
        Private prvPianoContiTrans As DEPianoContiTrans
        Private prvSottoContiConto As DataView
        ''' <summary>
        ''' Item lists for the sign and rule look-ups, filled once in Load; the StoreValue of the
        ''' chosen item is what the bound field receives.
        ''' </summary>
        Private ElencoSegni As New ArrayList
        Private ElencoRegole As New ArrayList
        ''' <summary>
        ''' Declared WithEvents so that the DoubleClick handler is attached again each time
        ''' MostraPianoConti assigns the grid's current MainView.
        ''' </summary>
        Private WithEvents VistaPianoConti As DevExpress.XtraGrid.Views.Grid.GridView

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Private Sub Trascodifica_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' In the designer AppEnv is never set, so the rest of Load would fail on
            ' AppEnv.EnvConnLocal.
            If Me.DesignMode Then Exit Sub

            ' Both row lists are read for the same balance and translation; they differ only in
            ' the table name and the two flags.
            prvConti = New TrasRigheBilancio(AppEnv.EnvConnLocal.Conn, "TrasConti", True, False, CodiceBilancio, CodiceTraduzione)
            prvConti.GetTable()
            prvSottoConti = New TrasRigheBilancio(AppEnv.EnvConnLocal.Conn, "TrasSottoConti", False, True, CodiceBilancio, CodiceTraduzione)
            prvSottoConti.GetTable()
            prvPianoConti = New DEPianoConti(AppEnv.EnvConnLocal.Conn, "PianoConti", CodiceBilancio)
            prvPianoConti.GetTable()
            ' This view is not read here: MostraPianoConti reads it each time it is the one shown.
            prvPianoContiTrans = New DEPianoContiTrans(AppEnv.EnvConnLocal.Conn, "PianoContiTrans", CodiceBilancio)

            ' The mapping table is handed every table built above, so these must exist before it
            ' is constructed.
            prvTabella = New DETrascodifica(AppEnv.EnvConnLocal.Conn, "Trascodifica", CodiceBilancio, prvPianoConti, prvPianoContiTrans, prvConti, prvSottoConti)

            LookUpConto.Properties.LookUpData.DataSource = prvConti.GetDataTable
            LookUpConto.Properties.PopulateColumns()
            LookUpConto.Properties.LookUpData.DisplayField = "Conto"
            LookUpConto.Properties.LookUpData.KeyField = "Conto"
            ' NascondiColonne skips names that are not in the list, so this list may name columns
            ' the look-up lacks.
            NascondiColonne(LookUpConto, "BilancioID,Sottoconto,CodTraduzione,DatiAssenti,TipoConto")

            ' The sub-accounts offered are those of the chosen account.
            prvSottoContiConto = New DataView(prvSottoConti.GetDataTable)
            ' Until LookUpConto_EditValueChanged sets a RowFilter, the view shows every
            ' sub-account of the balance.
            LookUpSottoConto.Properties.LookUpData.DataSource = prvSottoContiConto
            LookUpSottoConto.Properties.PopulateColumns()
            LookUpSottoConto.Properties.LookUpData.DisplayField = "Sottoconto"
            LookUpSottoConto.Properties.LookUpData.KeyField = "Sottoconto"
            NascondiColonne(LookUpSottoConto, "BilancioID,CodTraduzione,DatiAssenti")

            ElencoSegni.Add(New AppObject.ValueDescriptionItem(CShort(1), "Positivo (+)"))
            ElencoSegni.Add(New AppObject.ValueDescriptionItem(CShort(-1), "Negativo (-)"))
            LookUpSegno.Properties.LookUpData.DataSource = ElencoSegni
            LookUpSegno.Properties.PopulateColumns()
            LookUpSegno.Properties.LookUpData.DisplayField = "Description"
            LookUpSegno.Properties.LookUpData.KeyField = "StoreValue"
            LookUpSegno.Properties.LookUpData.ListFields("StoreValue").Visible = False

            ' The rule keeps every amount (0), only those not below zero (1) or only those not above (-1).
            ElencoRegole.Add(New AppObject.ValueDescriptionItem(CShort(0), "Tutti gli importi"))
            ElencoRegole.Add(New AppObject.ValueDescriptionItem(CShort(1), "Solo importi positivi"))
            ElencoRegole.Add(New AppObject.ValueDescriptionItem(CShort(-1), "Solo importi negativi"))
            LookUpRegola.Properties.LookUpData.DataSource = ElencoRegole
            LookUpRegola.Properties.PopulateColumns()
            LookUpRegola.Properties.LookUpData.DisplayField = "Description"
            LookUpRegola.Properties.LookUpData.KeyField = "StoreValue"
            LookUpRegola.Properties.LookUpData.ListFields("StoreValue").Visible = False

            ' The check boxes store the strings "T" and "F" rather than Booleans, so the bound
            ' fields receive those letters.
            chkCapoConto.Properties.ValueChecked = "T"
            chkCapoConto.Properties.ValueUnchecked = "F"
            chkRegolaSuTotale.Properties.ValueChecked = "T"
            chkRegolaSuTotale.Properties.ValueUnchecked = "F"

            Connection = AppEnv.EnvConnLocal.Conn
            DataSource = prvTabella
            Me.BindComponent(txtContoDatiBil, "EditValue", "ContoDatiBil")
            Me.BindComponent(chkCapoConto, "EditValue", "CapoConto")
            Me.BindComponent(LookUpConto, "EditValue", "Conto")
            Me.BindComponent(LookUpSottoConto, "EditValue", "SottoConto")
            Me.BindComponent(LookUpSegno, "EditValue", "Segno")
            Me.BindComponent(LookUpRegola, "EditValue", "Regola")
            Me.BindComponent(chkRegolaSuTotale, "EditValue", "AppRegolaSuSottoConto")
            Me.BindComponent(txtImporto, "EditValue", "Importo", True)

            HideListGridColumnList("CodiceBilancio,CapoConto,AppRegolaSuSottoConto,CodSocietaPoste,DatiAssenti,ImportoOrigine")
            ListGrid.Width = 420

            MostraPianoConti()

            ' BloccaBilancio must be set before Load; disabling the whole command toolbar leaves
            ' the records viewable but prevents new, edit and delete.
            If BloccaBilancio Then CmdToolBar.Enabled = False
        End Sub

        Private Sub NascondiColonne(ByVal Editor As DorleMex.XtraEditors.LookUpEdit, ByVal Colonne As String)
            ' The names are split on commas only, so a space after a comma gives a name that
            ' matches no column and is skipped.
            For Each Colonna As String In Colonne.Split(","c)
                If Not Editor.Properties.LookUpData.ListFields(Colonna) Is Nothing Then
                    Editor.Properties.LookUpData.ListFields(Colonna).Visible = False
                End If
            Next
        End Sub

        ''' <summary>
        ''' The accounts of the imported data, all of them or only those that no mapping uses.
        ''' </summary>
        Private Sub MostraPianoConti()
            Dim Piano As DEPianoConti = prvPianoConti

            ' The unmapped view is reread from the database every time it is shown, while the full
            ' view is reread only after a save.
            If chkDaTrascodificare.Checked Then
                prvPianoContiTrans.GetTable()
                Piano = prvPianoContiTrans
            End If
            ' The mapping table receives the same choice, so it knows which of the two views is on
            ' screen.
            prvTabella.VediSoloDaTrascodificare = chkDaTrascodificare.Checked
            GridPianoConti.DataSource = Piano.GetDataTable
            GridPianoConti.ColumnCaption("CodConto") = "Conto"
            GridPianoConti.ColumnCaption("NumTrascodifiche") = "Trascodifiche"
            VistaPianoConti = GridPianoConti.MainView
        End Sub

        Private Sub chkDaTrascodificare_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDaTrascodificare.CheckedChanged
            ' CheckedChanged can be raised before Load has built prvTabella, and MostraPianoConti
            ' needs the tables.
            If Not prvTabella Is Nothing Then MostraPianoConti()
        End Sub

        ''' <summary>
        ''' While a mapping is edited, a double click on an account of the imported data puts it in the mapping.
        ''' </summary>
        Private Sub VistaPianoConti_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles VistaPianoConti.DoubleClick
            Dim Riga As DataRow = VistaPianoConti.GetDataRow(VistaPianoConti.FocusedRowHandle)

            ' GetDataRow gives Nothing when no row has the focus, for example on an empty grid.
            If Riga Is Nothing Then Exit Sub
            ' Outside new and modify the double click does nothing, so a record that is only being
            ' browsed is left unchanged.
            If DataEntryStatus = Operation.NEW_RECORD Or DataEntryStatus = Operation.MODIFY_RECORD Then
                txtContoDatiBil.EditValue = Riga("CodConto")
            End If
        End Sub

        Private Sub LookUpConto_EditValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LookUpConto.EditValueChanged
            If prvSottoContiConto Is Nothing Then Exit Sub
            ' Quotes are doubled for the filter syntax: an account A'1 gives Conto='A''1'. An
            ' empty or Nothing EditValue becomes '' after the concatenation, so the filter keeps
            ' only sub-accounts with an empty Conto.
            prvSottoContiConto.RowFilter = "Conto='" & (LookUpConto.EditValue & "").Replace("'", "''") & "'"
        End Sub

        ''' <summary>
        ''' A new mapping takes the account of the imported data chosen in the list, if any.
        ''' </summary>
        Private Sub Trascodifica_AfterExecDataEntryCommand() Handles MyBase.AfterExecDataEntryCommand
            ' Every new mapping is tied to this balance, even though CodiceBilancio is hidden from
            ' the list grid.
            If DataEntryStatus = Operation.NEW_RECORD Then
                prvTabella.Item("CodiceBilancio") = CodiceBilancio
                Dim Riga As DataRow = Nothing
                ' VistaPianoConti is Nothing until MostraPianoConti has run once.
                If Not VistaPianoConti Is Nothing Then Riga = VistaPianoConti.GetDataRow(VistaPianoConti.FocusedRowHandle)
                If Not Riga Is Nothing Then txtContoDatiBil.EditValue = Riga("CodConto")
            End If
        End Sub

        Private Sub Trascodifica_BeforeUpdate(ByRef Cancel As Boolean) Handles MyBase.BeforeUpdate
            ' Genera posts a mapping on its sub-account: one without account or sub-account is refused.
            If prvTabella("Conto") & "" = "" Or prvTabella("SottoConto") & "" = "" Then
                MsgBox("Conto e sottoconto sono obbligatori.", MsgBoxStyle.Information)
                Cancel = True
                Exit Sub
            End If
            If DataEntryStatus = Operation.NEW_RECORD Then
                ' Only new mappings go through ContrContoTras, with the chosen imported account
                ' and rule; changes to existing mappings skip this check.
                prvTabella.ContrContoTras(txtContoDatiBil.EditValue & "", CShort(LookUpRegola.EditValue))
            End If
        End Sub

        ''' <summary>
        ''' Saved mappings change the use count of their accounts in the imported data.
        ''' </summary>
        Private Sub Trascodifica_AfterUpdate() Handles MyBase.AfterUpdate
            If OperationSelected = Operation.SAVE_RECORD Then
                ' A save can change how many mappings use an account, so the full view is reread;
                ' MostraPianoConti rereads the unmapped view itself when that view is shown.
                prvPianoConti.GetTable()
                MostraPianoConti()
            End If
        End Sub

        Private Sub Trascodifica_AfterDelete(ByVal Cancel As Boolean) Handles MyBase.AfterDelete
            ' Shows the imported accounts again; the unmapped view is reread when it is the one on
            ' screen.
            MostraPianoConti()
        End Sub

        Private Sub Trascodifica_RowValidatingError(ByVal e As AppDb.AppDbValidatingErrorEventArgs) Handles MyBase.RowValidatingError
            ' Only error code 1 gets a message here, reporting a header account that overlaps
            ' another header account of the same mapping.
            If e.ErrorCode = 1 Then
                MsgBox("Il capoconto si sovrappone a un altro capoconto della trascodifica.", MsgBoxStyle.Information)
            End If
        End Sub

    End Class
End Namespace
