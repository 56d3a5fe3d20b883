' On load, prepares the header counter, then reads companies, balance structures and currencies
' into lookups and binds them to the header table. Administrators see everything, while other
' users get tables built for their UserID. A new record gets its code from the counter before the
' entry command runs. Before each update, the company code is copied from the chosen company. The
' added Dettaglio button opens one CambioStoricoDettaglio window at a time for the current saved
' header. It passes that window the header code, the structure and a translation code taken from
' the structures table kept on this form.
Namespace AppBase
    ''' <summary>
    ''' Historical exchange rate headers (CambioStoricoTeste on the global database, listed with their company through
    ''' DECambioStorico): company, balance structure and the two currencies. Dettaglio opens the accounts and period
    ''' amounts of the selected header (CambioStoricoDettaglio). Users other than administrators see only the companies
    ''' given to them.
    ''' </summary>
    Public Class CambioStorico

        ''' <summary>
        ''' Must be set before the form loads; the load handler and the Dettaglio button both read
        ''' it.
        ''' </summary>
        Public AppEnv As AppObject.AppEnv

        Private prvTabella As DECambioStorico
        Private prvContatore As AppDBBaseClass.Contatore
        Private prvStrutture As AppDBBaseClass.StruttureTeste
        Private btnDettaglio As ToolBarButton
        Private frmDettaglio As CambioStoricoDettaglio

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Private Sub CambioStorico_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            If DesignMode Then Exit Sub
            Dim Conn As AppDb.AppDbConnection = AppEnv.EnvConnGlobal.Conn

            prvContatore = New AppDBBaseClass.Contatore(Conn, "Contatori")
            ' The counter is prepared once here, and new codes are later drawn from it in
            ' BeforeExecDataEntryCommand.
            prvContatore.GetCounter(AppDBBaseClass.Contatore.Contatori.Cambio_Storico)

            Dim Aziende As AppDBBaseClass.Aziende
            ' Non-administrators get both the header list and the company list built from their
            ' UserID, passed as a string to one and as a number to the other.
            If AppEnv.EnvUser.UserGroup = AppObject.UserGroup.Administrators Then
                prvTabella = New DECambioStorico(Conn, "CambioStorico")
                Aziende = New AppDBBaseClass.Aziende(Conn, "Aziende")
            Else
                prvTabella = New DECambioStorico(Conn, "CambioStorico", AppEnv.EnvUser.UserID.ToString)
                Aziende = New AppDBBaseClass.Aziende(Conn, "Aziende", AppEnv.EnvUser.UserID)
            End If
            ' Only these three columns are read, sorted by company name.
            Aziende.FieldsNameList = "Codice,CodAzienda,RagioneSociale"
            Aziende.OrderFieldsList = "RagioneSociale"
            Aziende.GetTable()
            Elenco(luAzienda, Aziende.GetDataTable, "RagioneSociale", "Codice")

            ' Kept as a field rather than a local, because the Dettaglio handler looks up the
            ' structure's CodTradDef in this table.
            prvStrutture = New AppDBBaseClass.StruttureTeste(Conn, "StruttureTeste")
            prvStrutture.GetTable()
            Elenco(luStruttura, prvStrutture.GetDataTable, "DescStruttura", "Codice")

            Dim Divise As New AppDBBaseClass.Divise(Conn, "Divise")
            Divise.GetTable()
            Elenco(luPrimaDivisa, Divise.GetDataTable, "Descrizione", "Codice")
            Elenco(luSecondaDivisa, Divise.GetDataTable, "Descrizione", "Codice")

            DataSource = prvTabella
            BindComponent(txtCodice, "EditValue", "Codice", True)
            BindComponent(luAzienda, "EditValue", "AziendaID")
            BindComponent(luStruttura, "EditValue", "StrutturaBilancioID")
            BindComponent(luPrimaDivisa, "EditValue", "PrimaDivisaID")
            BindComponent(luSecondaDivisa, "EditValue", "SecondaDivisaID")
            ' Hides the key and foreign-key columns in the list grid, leaving the descriptive ones
            ' visible.
            HideListGridColumnList("CodiceAzienda,Codice,AziendaID,StrutturaBilancioID,PrimaDivisaID,SecondaDivisaID")

            ' The reference is kept so the click handler can tell this button from other toolbar
            ' buttons.
            btnDettaglio = AddToolBarButton(ToolBarButtonStyle.PushButton, "Dettaglio", Nothing)
        End Sub

        ''' <summary>
        ''' Same helper as in Cambi: the editor displays Descrizione, stores Chiave and hides every
        ''' other column of the table.
        ''' </summary>
        Private Sub Elenco(ByVal Editor As DorleMex.XtraEditors.LookUpEdit, ByVal Tabella As DataTable, ByVal Descrizione As String, ByVal Chiave As String)
            Editor.Properties.LookUpData.DataSource = Tabella
            Editor.Properties.PopulateColumns()
            Editor.Properties.LookUpData.DisplayField = Descrizione
            Editor.Properties.LookUpData.KeyField = Chiave
            For Each Colonna As DataColumn In Tabella.Columns
                Editor.Properties.LookUpData.ListFields(Colonna.ColumnName).Visible = (Colonna.ColumnName = Descrizione)
            Next
        End Sub

        ''' <summary>
        ''' A new header takes its code from the Cambio_Storico counter when it starts, so the
        ''' (locked) code editor shows it and writes back a valid number on saving.
        ''' </summary>
        Private Sub CambioStorico_BeforeExecDataEntryCommand() Handles MyBase.BeforeExecDataEntryCommand
            ' A code is drawn only when both the current status and the selected command are
            ' new-record; other commands leave the default unchanged.
            If DataEntryStatus = AppWindows.SinglePageForm.Operation.NEW_RECORD And OperationSelected = AppWindows.SinglePageForm.Operation.NEW_RECORD Then
                prvTabella.DefaultValues("Codice") = prvContatore.GetCounterValue(1)
            End If
        End Sub

        ''' <summary>The listed company code is the chosen company's.</summary>
        Private Sub CambioStorico_BeforeUpdate(ByRef Cancel As Boolean) Handles MyBase.BeforeUpdate
            prvTabella("CodiceAzienda") = prvTabella("AziendaID")
        End Sub

        Private Sub CambioStorico_RowValidatingError(ByVal e As AppDb.AppDbValidatingErrorEventArgs) Handles MyBase.RowValidatingError
            ' ErrorCode 1 covers a missing company, structure or currency; other codes show
            ' nothing.
            If e.ErrorCode = 1 Then MsgBox("Azienda, struttura e divise sono obbligatorie.", MsgBoxStyle.Critical)
        End Sub

        Private Sub CambioStorico_CustomButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles MyBase.CustomButtonClick
            If Not e.Button Is btnDettaglio Then Exit Sub
            ' Nothing opens on an empty list or on a header whose code is still null.
            If prvTabella.RecordCount = 0 OrElse IsDBNull(prvTabella("Codice")) Then Exit Sub
            ' A detail window left open from an earlier click is closed first, so only one is
            ' shown at a time.
            If Not frmDettaglio Is Nothing AndAlso Not frmDettaglio.IsDisposed Then frmDettaglio.Close()

            frmDettaglio = New CambioStoricoDettaglio
            frmDettaglio.AppEnv = AppEnv
            frmDettaglio.Codice = prvTabella("Codice")
            frmDettaglio.CodStruttura = prvTabella("StrutturaBilancioID")
            ' The accounts are described in the structure's own language.
            Dim Riga() As DataRow = prvStrutture.GetDataTable.Select("Codice = " & CInt(prvTabella("StrutturaBilancioID")).ToString)
            ' When the structure's CodTradDef is null, the environment's language code is passed
            ' instead.
            frmDettaglio.CodTraduzione = IIf(Riga.Length > 0 AndAlso Not IsDBNull(Riga(0)("CodTradDef")), Riga(0)("CodTradDef"), AppEnv.EnvLanguageCode)
            ' The detail opens as another child of the same MDI parent as this form.
            frmDettaglio.MdiParent = Me.MdiParent
            frmDettaglio.Show()
        End Sub

    End Class
End Namespace
