' Maintains the adjusted balance sheets of the current period through a single-record form. Load
' opens the lookup tables and calls CaricaDatiTesteBil to fill prvTesteBilancio, then binds the
' header fields and the list grid to it. Toolbar clicks, mainly through
' GestioneRettificato_CustomButtonClick, read the current header row and pass its codes to other
' forms or to BilancioRettificato. BilancioRettificato generates the adjusted balance, after which
' the row is marked Rettificato = 1, and deletion, the detail view and the detail export all check
' that flag. Menu handlers export the balance as fixed-width text, Excel, generated documents, a
' report and XBRL, defaulting to a folder built from company code, year and zero-padded month.
' AppEnv must be assigned before the form loads, because Load and almost every handler read it.
Imports System.Resources
Imports System.Reflection
Imports System.IO
Imports System.Text

Namespace AppBase
''' <summary>
''' The base SinglePageForm supplies DataSource, BindComponent, SetDataEntryStatus and the
''' RowChanged, BeforeDeleteQuery and CustomButtonClick events. This class provides the header table
''' and reacts to navigation, delete requests and button clicks that the base raises.
''' </summary>
Public Class GestioneRettificato
    Inherits AppWindows.SinglePageForm


    ''' <summary>
    ''' Holds the balance headers of the current period. Its current row is the source of every
    ''' code, decimal setting and description handed to child forms and exporters. It is created in
    ''' CaricaDatiTesteBil, so an override of that method decides which headers the form shows.
    ''' </summary>
    Protected prvTesteBilancio As AppDBBaseClass.BilanciRettificatiTeste
    Private ElencoArrotonda As New ArrayList
    Private ElencoTipoBilancio As New ArrayList
    Private ElencoDivisa As New ArrayList
    ''' <summary>
    ''' Filtered in Load to the current company only. It is read in currZoom_SelectedRow for
    ''' CodAzienda when building the document folders.
    ''' </summary>
    Private prvAziende As AppDBBaseClass.Aziende
    Private prvDivise As AppDBBaseClass.Divise
    Private prvTipoBilancio As AppDBBaseClass.TipoBilancio
    Private prvTraduzioni As AppDBBaseClass.Traduzioni
    ''' <summary>
    ''' Loaded unfiltered in Load. IsBilancioXBRL seeks it by the header's CodStruttura to learn
    ''' whether that structure has a taxonomy.
    ''' </summary>
    Private prvStrutture As AppDBBaseClass.StruttureTeste
    ''' <summary>
    ''' Read once in Load, only to find whether the menu entry named Tassonomie_XBRL is enabled.
    ''' </summary>
    Private prvMenu As AppDBBaseClass.Menu

    ''' <summary>
    ''' Declared WithEvents so SelectedRow reaches currZoom_SelectedRow. MenuItem1_Click replaces it
    ''' on every print request, so only the latest zoom window is handled.
    ''' </summary>
    Protected WithEvents currZoom As AppWindows.ZoomForm
    ''' <summary>
    ''' Declared WithEvents so its GeneraRettificato event sets the GeneraRettificato field while
    ''' the modal dialog is open. The generate branches read that field right after ShowDialog
    ''' returns.
    ''' </summary>
    Private WithEvents frmSelRettifiche As SelezionaRettifiche
    ''' <summary>
    ''' Kept between clicks so that a second Tabelle request reactivates the open window instead of
    ''' creating a new one. The IsDisposed check catches a window the user has already closed.
    ''' </summary>
    Private frmTabelleTesta As TabelleTesta
    ''' <summary>
    ''' Set only by frmSelRettifiche_GeneraRettificato and read by both generate branches to decide
    ''' whether generation runs.
    ''' </summary>
    Private GeneraRettificato As Boolean
    ''' <summary>
    ''' Becomes True in Load only when the Tassonomie_XBRL menu row has Enabled = "T". It is one of
    ''' the two conditions IsBilancioXBRL requires.
    ''' </summary>
    Private BilancioXBRL As Boolean = False

    ''' <summary>
    ''' Data source of the list grid's inner lookup. Load adds TipoRettSocieta, value 0, as its only
    ''' entry.
    ''' </summary>
    Private ElencoRettificati As New ArrayList
    Protected TipoRettSocieta As New AppObject.ValueDescriptionItem(0, "Società")
    ''' <summary>
    ''' Created in Load by AddToolBarButton. GestioneRettificato_CustomButtonClick identifies the
    ''' clicked button by comparing against these references. btnNotaXBRL stays Nothing unless
    ''' AppEnv.GestioneXBRL is True.
    ''' </summary>
    Protected btnGenera As ToolBarButton
    Protected btnElimina1 As ToolBarButton
    Protected btnNota As ToolBarButton
    Protected btnStampe As ToolBarButton
    Protected btnDettaglio As ToolBarButton
    Protected btnDatiExtra As ToolBarButton
    Protected btnTabelle As ToolBarButton
    Protected btnNotaXBRL As ToolBarButton

    ''' <summary>
    ''' Must be assigned by the opener before Load runs. Nearly every method reads connections,
    ''' periods and company data from it.
    ''' </summary>
    Public AppEnv As AppObject.AppEnv
    ''' <summary>
    ''' These three public settings are copied into BilancioRettificato each time
    ''' GeneraBilancioRettificato runs, so their values at generation time are the ones used.
    ''' </summary>
    Public GeneraIntercompany As Boolean = True
    Public ParametriRigheBilancio_UtilePerditaCE As ParametriRigheBilancio.IndiceParametro = ParametriRigheBilancio.IndiceParametro.Risultato_Esercizio
    Public OffsetIndiceParametro As Integer = 0

    ''' <summary>
    ''' Declared before DescArrotonda because field initializers run in declaration order. If it
    ''' were moved below, DescArrotonda would be built while ResourceMgr is still Nothing.
    ''' </summary>
    Private ResourceMgr As New System.Resources.ResourceManager("AppBase._GestioneRettificato", System.Reflection.Assembly.GetExecutingAssembly())
    ''' <summary>
    ''' Three localized captions read from the resource manager when the form is constructed, at
    ''' indexes 0 to 2 in the order listed.
    ''' </summary>
    Private DescArrotonda() As String = _
        New String() _
        { _
            ResourceMgr.GetObject("DescArrotonda_nessuno"), _
            ResourceMgr.GetObject("DescArrotonda_SuConto"), _
            ResourceMgr.GetObject("DescArrotonda_SuSottoconto") _
        }

#Region " Codice generato da Progettazione Windows Form "

    ''' <summary>
    ''' Language is a culture name. Nothing keeps the culture the thread already has.
    ''' </summary>
    Public Sub New(ByRef Language As String)
        ' The base constructor must run first, as VB requires for a MyBase.New call.
        MyBase.New(Language)

        If Not Language Is Nothing Then
            Try
                ' The culture is set on the current thread before InitializeComponent, so the
                ' designer code and later ResourceMgr lookups resolve resources for it. An unknown
                ' culture name makes CultureInfo throw; the catch shows a message and leaves the
                ' previous UI culture in place.
                System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(Language)
            Catch Exception As Exception
                MessageBox.Show("The language you have selected is not avaiable!" & vbNewLine & _
                                "The application will use the default language", _
                                "Application message", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Error)
            End Try
        End If


        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' Builds the toolbar, opens the lookup tables, loads the headers through CaricaDatiTesteBil
    ''' and binds the controls. The order matters: periods are read before the headers, and the
    ''' header table exists before DataSource, the column settings and the bindings use it.
    ''' </summary>
    Private Sub GestioneRettificato_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' In the designer AppEnv is not assigned, so leaving here avoids every AppEnv access
        ' below.
        If Me.DesignMode Then Exit Sub

        'Visibilità del commandButtonBar
        CmdToolBar.Buttons(0).Visible = False
        ' Hides the first three buttons of the inherited command bar and the designer ToolBar1,
        ' then moves Panel1 up to 46 to use the freed space. ToolBar1_ButtonClick is therefore
        ' reached mainly through direct calls.
        CmdToolBar.Buttons(1).Visible = False
        CmdToolBar.Buttons(2).Visible = False
        ToolBar1.Visible = False
        Panel1.Top = 46

        ' pulsanti extra
        MIDatiEsterni.Enabled = AppEnv.FonteDatiEsterna
        MenuItem9.Visible = AppEnv.EsportazioneExtra
        MenuItem10.Visible = AppEnv.EsportazioneExtra

        Me.Text = ResourceMgr.GetObject("caption")

        'ToolBar
        btnGenera = AddToolBarButton(ToolBarButtonStyle.DropDownButton, ResourceMgr.GetObject("btnGenera"), ImageList2.Images(2))
        btnGenera.DropDownMenu = CMBilancio

        btnDettaglio = AddToolBarButton(ToolBarButtonStyle.DropDownButton, ResourceMgr.GetObject("btnDettaglio"), ImageList2.Images(1))
        btnDettaglio.DropDownMenu = cmAppunti

        btnElimina1 = AddToolBarButton(ToolbarButtonStyle.PushButton, ResourceMgr.GetObject("btnElimina1"), ImageList2.Images(3))
        AddToolBarButton(ToolbarButtonStyle.Separator, "Sep1", Nothing)

        btnDatiExtra = AddToolBarButton(ToolBarButtonStyle.DropDownButton, ResourceMgr.GetObject("btnDatiExtra"), ImageList2.Images(8))
        btnDatiExtra.DropDownMenu = ContextMenu2

        ' btnNotaXBRL exists only when GestioneXBRL is True. GestioneRettificato_RowChanged checks
        ' the same flag before touching it. Without XBRL management the two XBRL menu items are
        ' hidden instead.
        If AppEnv.GestioneXBRL Then
            btnNota = AddToolBarButton(ToolbarButtonStyle.PushButton, ResourceMgr.GetObject("btnNota"), ImageList2.Images(5))
            btnNotaXBRL = AddToolBarButton(ToolbarButtonStyle.PushButton, "Nota XBRL", ImageList2.Images(5))
        Else
            MenuItem8.Visible = False
            MenuItem7.Visible = False
            btnNota = AddToolBarButton(ToolbarButtonStyle.PushButton, ResourceMgr.GetObject("btnNota"), ImageList2.Images(5))
        End If

        btnTabelle = AddToolBarButton(ToolbarButtonStyle.PushButton, ResourceMgr.GetObject("btnTabelle"), ImageList2.Images(7))
        AddToolBarButton(ToolbarButtonStyle.Separator, "Sep2", Nothing)

        btnStampe = AddToolBarButton(ToolbarButtonStyle.DropDownButton, ResourceMgr.GetObject("btnStampe"), ImageList2.Images(9))
        btnStampe.DropDownMenu = ContextMenu1

        ' Tabs 1 and 3 of the environment tab manager are copied only when chkLoadTab reports
        ' them.
        If AppEnv.EnvTabManager.chkLoadTab(1) Then AppEnv.EnvTabManager.CopyTab(1)
        If AppEnv.EnvTabManager.chkLoadTab(3) Then _
            AppEnv.EnvTabManager.CopyTab(3)

        ElencoRettificati.Add(TipoRettSocieta)
        ' The inner lookup displays Description and stores StoreValue of the ValueDescriptionItem
        ' entries. The null text comes from resources.
        ListGrid.LookUpEdit_Interno.Properties.LookUpData.DataSource = ElencoRettificati
        ListGrid.LookUpEdit_Interno.Properties.PopulateColumns()
        ListGrid.LookUpEdit_Interno.Properties.LookUpData.DisplayField = "Description"
        ListGrid.LookUpEdit_Interno.Properties.LookUpData.KeyField = "StoreValue"
        ListGrid.LookUpEdit_Interno.Properties.NullString = ResourceMgr.GetObject("NullString")

        prvMenu = New AppDBBaseClass.Menu(AppEnv.EnvConnGlobal.Conn, "Menu", AppEnv.MenuID)
        prvMenu.GetTable()

        ' The first row whose Name matches decides the flag. Enabled is concatenated with an empty
        ' string so a null reads as not "T" instead of failing, and with no matching row
        ' BilancioXBRL stays False.
        Dim rXBRLMenu As DataRow() = prvMenu.GetDataTable().Select("Name = 'Tassonomie_XBRL'")
        If rXBRLMenu.Length > 0 Then
            BilancioXBRL = (rXBRLMenu(0)("Enabled") & "" = "T")
        End If

        prvStrutture = New AppDBBaseClass.StruttureTeste(AppEnv.EnvConnGlobal.Conn, "StruttureTeste")
        prvStrutture.GetTable()

        'TipoBilancio
        prvTipoBilancio = New AppDBBaseClass.TipoBilancio(AppEnv.EnvConnGlobal.Conn, "TipoBilancio")
        prvTipoBilancio.GetTable()
        ' Both lookups show only the Descrizione column and store Codice. TabellaGlobale and
        ' Codice stay loaded but hidden.
        With LookUpTipoBilancio.Properties
            .LookUpData.DataSource = prvTipoBilancio.GetDataTable()
            .PopulateColumns()
            .LookUpData.DisplayField = "Descrizione"
            .LookUpData.KeyField = "Codice"
            .LookUpData.ListFields("Descrizione").Caption = ResourceMgr.GetObject("LookUpTipoBilancio_Descrizione")
            .LookUpData.ListFields("TabellaGlobale").Visible = False
            .LookUpData.ListFields("Codice").Visible = False
        End With

        'Traduzioni
        prvTraduzioni = New AppDBBaseClass.Traduzioni(AppEnv.EnvConnGlobal.Conn, "Traduzioni")
        prvTraduzioni.GetTable()
        With LookUpTraduzione.Properties
            .LookUpData.DataSource = prvTraduzioni.GetDataTable()
            .PopulateColumns()
            .LookUpData.DisplayField = "Descrizione"
            .LookUpData.KeyField = "Codice"
            .LookUpData.ListFields("Descrizione").Caption = ResourceMgr.GetObject("LookUpTraduzione_Descrizione")
            .LookUpData.ListFields("TabellaGlobale").Visible = False
            .LookUpData.ListFields("Codice").Visible = False
        End With

        ' The two currency choices store 1 or 2 as Short. Through LookUpEdit1 they become the
        ' DivisaPercRif value of the header.
        ElencoDivisa.Add(New AppObject.ValueDescriptionItem(1S, ResourceMgr.GetObject("ElencoDivisa_PrimaDivisa")))
        ElencoDivisa.Add(New AppObject.ValueDescriptionItem(2S, ResourceMgr.GetObject("ElencoDivisa_SecondaDivisa")))

        With LookUpEdit1.Properties
            .LookUpData.DataSource = ElencoDivisa
            .PopulateColumns()
            .LookUpData.DisplayField = "Description"
            .LookUpData.KeyField = "StoreValue"
            .LookUpData.ListFields("StoreValue").Visible = False
            .LookUpData.ListFields("Description").Caption = ResourceMgr.GetObject("LookUpEdit1_Descrizione")
        End With

        'Aziende
        prvAziende = New AppDBBaseClass.Aziende(AppEnv.EnvConnGlobal.Conn, "Aziende")
        ' Only three columns of the single current-company row are read. The WHERE text embeds
        ' AziendaCorrente directly.
        prvAziende.FieldsNameList = "Codice,CodAzienda,RagioneSociale"
        prvAziende.WhereString = "Codice = " & AppEnv.EnvAziende.AziendaCorrente.ToString
        prvAziende.GetTable()

        'periodi
        AppEnv.EnvPeriodi.GetPeriodo()

        Me.CaricaDatiTesteBil()
        ' Assigning the data source hands the header table to the base form. The next step clears
        ' ReadOnly on Rettificato so GeneraBilancioRettificato can write 1 into it.
        Me.DataSource = prvTesteBilancio

        'permette la modifica dell'attributo Rettificato
        prvTesteBilancio.GetDataTable.Columns("Rettificato").ReadOnly = False

        'visualizzazione della lista
        HideListGridColumnList("Codice,CodStruttura,TipoCE,CodTradDef,Tipo,Periodo,CodPrimaDivisa,ArrotondaPD," & _
                               "DecimaliContoPD,DecimaliSottocontoPD,CodSecondaDivisa,ArrotondaSD,DecimaliContoSD," & _
                               "DecimaliSottocontoSD,DivisaPercRif,DecimaliPerc,Intercompany,SommaIntercompany," & _
                               "DescPD,DescSD,DescStruttura,Origine,CodHolding,Ambito,PerConsolidare,BloccaBilancio")
        ' After the long hide list, three list columns remain visible. Their widths 130 + 60 + 50
        ' add up to the 240-pixel grid width.
        ListGrid.Width = 240
        ListGrid.ColumnWidthList = "130,60,50"

        ' These bindings link the header text boxes, the two lookups, the currency choice and the
        ' percentage decimals to the header columns, so navigation refreshes them.
        BindComponent(txtDescrizione, "Text", "DescBilancio", True)
        BindComponent(txtStrBilancio, "Text", "DescStruttura", True)
        BindComponent(txtPrimaDivisa, "Text", "DescPD", True)
        BindComponent(txtSecondaDivisa, "Text", "DescSD", True)
        BindComponent(LookUpTipoBilancio, "EditValue", "Tipo")
        BindComponent(LookUpTraduzione, "EditValue", "CodTradDef", True)
        BindComponent(LookUpEdit1, "EditValue", "DivisaPercRif", True)
        BindComponent(SpinEdit1, "EditValue", "DecimaliPerc", True)

        With DirectCast(ListGrid.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
            ' The flag value is combined with Or, so the existing behavior options of the grid
            ' view are kept.
            .BehaviorOptions = .BehaviorOptions Or 262144
        End With
        ' The Predefinito check box stores "T" or "F" and shows DBNull as the grayed state. It is
        ' read-only, so the list cannot change the flag.
        Me.ListGrid.RepositoryItemCheckEdit1.Properties.ReadOnly = True
        Me.ListGrid.RepositoryItemCheckEdit1.Properties.AllowGrayed = True
        Me.ListGrid.RepositoryItemCheckEdit1.Properties.ValueChecked = "T"
        Me.ListGrid.RepositoryItemCheckEdit1.Properties.ValueUnchecked = "F"
        Me.ListGrid.RepositoryItemCheckEdit1.Properties.ValueGrayed = DBNull.Value
        Me.ListGrid.RepositoryItemCheckEdit1.Properties.CheckStyle = DorleMex.XtraEditors.Controls.CheckStyles.Standard
        Me.ListGrid.RepositoryItemCheckEdit1.Properties.NullStyle = DorleMex.XtraEditors.Controls.StyleIndeterminate.Unchecked

        Me.ListGrid.GridView2.Columns("Predefinito").ColumnEdit = Me.ListGrid.RepositoryItemCheckEdit1

        ' A VisibleIndex of -1 hides Rettificato from the list, while the column stays in the
        ' table for the flag checks.
        ListGrid.GridView2.Columns("Rettificato").VisibleIndex = -1
        ListGrid.ColumnCaptionList = ResourceMgr.GetObject("ColumnCaptionList")

        ' In the site consolidation application, ToolBar1 button 5 and MenuItem6 are hidden.
        ' Without MenuItem6 the DATI_TABELLE import type cannot be selected from the menu.
        If AppEnv.TipoApplicazione = AppObject.EnvTypeApp.APP_CONSOLIDATO_SITO Then
            ToolBar1.Buttons(5).Visible = False
            Me.MenuItem6.Visible = False
        End If

        ' ABM35 hides only btnTabelle. The Tabelle branch of the custom handler stays in place but
        ' cannot be clicked.
        If AppEnv.CodiceApplicazione = AppObject.EnvCodApp.ABM35 Then Me.btnTabelle.Visible = False

        ' With no header for the period, ToolBar1 is disabled.
        If prvTesteBilancio.RecordCount = 0 Then
            ToolBar1.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Creates the header table on the local connection for the current PeriodoID. Overrides must
    ''' assign prvTesteBilancio, because Load binds it right after this call.
    ''' </summary>
    Protected Overridable Sub CaricaDatiTesteBil()
        prvTesteBilancio = New AppDBBaseClass.BilanciRettificatiTeste(AppEnv.EnvConnLocal.Conn, "BilanciTeste", AppEnv.EnvPeriodi.PeriodoID, 0)
    End Sub

    ''' <summary>
    ''' Handles ToolBar1 clicks. Both generate branches also call it directly with the Dettaglio
    ''' button to open the detail after generation. Compared with the custom handler, it does not
    ''' check BloccaBilancio, ignores MIDatiEsterni and copies tables from the header's own
    ''' structure.
    ''' </summary>
    Protected Overridable Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        Dim frmNotaStandard As Nota
        Dim frmDettaglio As DettaglioRettificato
        Dim frmImportaDatiExt As ImportaDatiExt
        Dim frmTabelleTeste As AppDBBaseClass.TabelleTeste

        ' The selection dialog is modal. Generation runs only if its GeneraRettificato event last
        ' reported True.
        If e.Button.Equals(Genera) Then
            frmSelRettifiche = New SelezionaRettifiche
            OpenFormSelRett(frmSelRettifiche)
            If GeneraRettificato Then
                GeneraBilancioRettificato()
                ' Generation has just set Rettificato to 1, so this call takes the Dettaglio
                ' branch and opens the detail form instead of the not-available message.
                ToolBar1_ButtonClick(Me, New System.Windows.Forms.ToolBarButtonClickEventArgs(Dettaglio))
            End If
        ElseIf e.Button.Equals(Elimina1) Then
            ' The base form starts the delete. GestioneRettificato_BeforeDeleteQuery can still
            ' cancel it.
            SetDataEntryStatus(AppWindows.SinglePageForm.Operation.DELETE_RECORD)
        ElseIf e.Button.Equals(Nota) Then
            frmNotaStandard = New Nota(AppEnv.EnvLanguage)
            Me.OpenFormNotaStd(frmNotaStandard)
        ElseIf e.Button.Equals(Stampe) Then
            MenuItem1_Click(MenuItem1, e)
        ElseIf e.Button.Equals(Dettaglio) Then
            ' OrElse tests DBNull first, so the numeric comparison never runs on a null flag.
            If prvTesteBilancio("Rettificato") Is DBNull.Value OrElse _
               prvTesteBilancio("Rettificato") = 0 Then
                MsgBox("Bilancio Rettificato non disponibile.")
            Else
                frmDettaglio = New DettaglioRettificato(AppEnv.EnvLanguage)
                OpenFormDettBilRett(frmDettaglio)
            End If
        ElseIf e.Button.Equals(DatiExtra) Then
            ' The import form is opened modeless as an MDI child with the current balance code and
            ' structure code.
            frmImportaDatiExt = New ImportaDatiExt
            frmImportaDatiExt.AppEnv = AppEnv
            frmImportaDatiExt.CodiceBilancio = prvTesteBilancio("Codice")
            frmImportaDatiExt.CodiceEntitaColl = prvTesteBilancio("CodStruttura")
            If MenuItem6.Checked Then
                frmImportaDatiExt.TipoImportazione = ImportaDatiExt.Tipo.DATI_TABELLE
            Else
                frmImportaDatiExt.TipoImportazione = ImportaDatiExt.Tipo.DATI_EXTRA
            End If
            frmImportaDatiExt.MdiParent = AppEnv.ApplContainer
            frmImportaDatiExt.Show()
        ElseIf e.Button.Equals(Tabelle) Then
            frmTabelleTeste = New AppDBBaseClass.TabelleTeste(AppEnv.EnvConnLocal.Conn, "TabelleTeste")
            ' CheckTable reports whether the balance already has its own tables. Only when it has
            ' none does the user get the offer to copy them from the structure.
            If Not frmTabelleTeste.CheckTable(AppEnv.EnvConnLocal.Conn, prvTesteBilancio("Codice"), AppDBBaseClass.TabelleTeste.TipoTabella.Bilancio) Then
                If MsgBox("Generare Tabelle al Bilancio?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    ' Copies the structure tables of CodStruttura to this balance with Standard
                    ' nature.
                    AppObject.ObjCopy.CopiaTab(AppEnv, AppEnv.EnvConnGlobal.Conn, CType(prvTesteBilancio("Codice"), Integer), CType(prvTesteBilancio("CodStruttura"), Integer), AppDBBaseClass.TabelleTeste.TipoTabella.Bilancio, AppDBBaseClass.TabelleTeste.TipoTabella.STRUTTURA_BILANCIO, AppDBBaseClass.TabelleTeste.NaturaTabella.Standard)

                    Dim StruttureTeste_Strutture As New AppDBBaseClass.TabelleTeste(AppEnv.EnvConnGlobal.Conn, "TabelleTeste")
                    Dim BilancioTabForm_BilancioTabForm As New AppDBBaseClass.TabelleCelleForm(AppEnv.EnvConnLocal.Conn, "TabelleCelleForm")
                    Dim ContoTabCella_ContoTabCella As New AppDBBaseClass.TabelleCelle(AppEnv.EnvConnLocal.Conn, "TabelleCelle")

                    ' Structure tables come from the global connection and balance tables from the
                    ' local one. The two sets are paired through CodInterno.
                    StruttureTeste_Strutture.WhereString = "CodEntitaColl = " & CInt(prvTesteBilancio("CodStruttura")) & " AND Tipo = " & AppDBBaseClass.TabelleTeste.TipoTabella.STRUTTURA_BILANCIO
                    StruttureTeste_Strutture.GetTable()

                    frmTabelleTeste.WhereString = "CodEntitaColl = " & CInt(prvTesteBilancio("Codice")) & " AND Tipo = " & AppDBBaseClass.TabelleTeste.TipoTabella.Bilancio
                    frmTabelleTeste.GetTable()
                    ' Walks the balance tables row by row with the NoMoreRows and GetNextRow
                    ' cursor.
                    Do Until frmTabelleTeste.NoMoreRows
                        Dim Rows() As DataRow = StruttureTeste_Strutture.SelectRow("CodInterno = '" & frmTabelleTeste("CodInterno") & "'")

                        If Rows.Length > 0 Then
                            ' The formulas and cells of one balance table are loaded by its
                            ' Codice. SostituisciCelle then overlays the holding settings of the
                            ' matching structure table onto them.
                            BilancioTabForm_BilancioTabForm.Param(0) = frmTabelleTeste("Codice")
                            BilancioTabForm_BilancioTabForm.WhereString = "Codice = ?"
                            BilancioTabForm_BilancioTabForm.GetTable()

                            ContoTabCella_ContoTabCella.Param(0) = frmTabelleTeste("Codice")
                            ContoTabCella_ContoTabCella.WhereString = "Codice = ?"
                            ContoTabCella_ContoTabCella.GetTable()
                            SostituisciCelle(CType(prvTesteBilancio("CodStruttura"), Integer), _
                                                CType(Rows(0)("Codice"), Integer), _
                                                BilancioTabForm_BilancioTabForm, _
                                                ContoTabCella_ContoTabCella)
                        End If
                        frmTabelleTeste.GetNextRow()
                    Loop
                Else
                    ' When the user declines the copy, the handler ends without opening the tables
                    ' window.
                    Exit Sub
                End If
            End If

            ' ElencoTipoBilRif is filled only when the window is created, so reactivating it does
            ' not add the two entries again.
            If frmTabelleTesta Is Nothing OrElse frmTabelleTesta.IsDisposed Then
                frmTabelleTesta = New TabelleTesta
                frmTabelleTesta.ElencoTipoBilRif.Add( _
                    New AppObject.ValueDescriptionItem( _
                        1S, _
                        "Bilancio"))
                frmTabelleTesta.ElencoTipoBilRif.Add( _
                    New AppObject.ValueDescriptionItem( _
                        2S, _
                        "Bilancio Rettificato"))
            Else
                frmTabelleTesta.Activate()
            End If
            ' The properties are set again on every call, so a reused window follows the currently
            ' selected header.
            OpenFormTabelleBil(frmTabelleTesta, AppDBBaseClass.TabelleTeste.TipoTabella.Bilancio)
        End If

    End Sub

    ''' <summary>
    ''' Overlays holding settings onto one balance table. For each holding cell at a position
    ''' present in TabellaCelle, it copies the decimals and rounding settings and inserts or
    ''' replaces the formulas of that position. Holding cells with no matching local cell are
    ''' skipped together with their formulas. Both tables are saved only at the end.
    ''' </summary>
    Private Sub SostituisciCelle(ByVal CodiceStruttura As Integer, ByVal CodiceTabella As Integer, ByRef TabellaFormule As AppDBBaseClass.TabelleCelleForm, ByRef TabellaCelle As AppDBBaseClass.TabelleCelle)
        Dim StrutturheTabCella As New AppDBBaseClass.TabelleCelleHolding(AppEnv.EnvConnGlobal.Conn, "CelleHolding")
        Dim StrutturheTabForm As New AppDBBaseClass.TabelleCelleFormHolding(AppEnv.EnvConnGlobal.Conn, "FormuleHolding")
        ' The holding cells and formulas are selected by table code, with TipoEntitaRif=2 and
        ' CodEntitaRif equal to the structure code.
        StrutturheTabCella.WhereString = "Codice=" & CodiceTabella.ToString & " AND TipoEntitaRif=2 AND CodEntitaRif=" & CodiceStruttura.ToString
        StrutturheTabCella.GetTable()
        StrutturheTabForm.WhereString = "Codice=" & CodiceTabella.ToString & " AND TipoEntitaRif=2 AND CodEntitaRif=" & CodiceStruttura.ToString
        StrutturheTabForm.GetTable()
        For Each RowCella As DataRow In StrutturheTabCella.GetDataTable.Rows
            Dim ArrRowCella() As DataRow
            ' Matching is by PosRiga and PosCol only. For example, a holding cell at row 4, column
            ' 2 updates only the local cell at row 4, column 2.
            ArrRowCella = TabellaCelle.SelectRow("PosRiga=" & RowCella("PosRiga") & " AND PosCol=" & RowCella("PosCol"))
            If ArrRowCella.Length > 0 Then
                ' A negative NumeroDecimali leaves the local value unchanged: -1 keeps it, while 2
                ' overwrites it with 2. A null AppCambioRidDec also keeps the local value.
                If RowCella("NumeroDecimali") >= 0 Then ArrRowCella(0)("NumeroDecimali") = RowCella("NumeroDecimali")
                If Not IsDBNull(RowCella("AppCambioRidDec")) Then ArrRowCella(0)("AppCambioRidDec") = RowCella("AppCambioRidDec")
                ' Only formulas at the same position with a non-null Formula are carried over.
                Dim Formule() As DataRow = _
                    StrutturheTabForm.SelectRow("PosRiga=" & RowCella("PosRiga") & _
                                                 " AND PosCol=" & RowCella("PosCol") & _
                                                 " AND Formula Not Is Null")
                For Each RowFormula As DataRow In Formule
                    Dim ArrRowFormula() As DataRow
                    ' The key includes TipoFormula, so one cell may hold several formulas, one for
                    ' each type.
                    ArrRowFormula = TabellaFormule.SelectRow("PosRiga=" & RowFormula("PosRiga") & _
                                                                  " AND PosCol=" & RowFormula("PosCol") & _
                                                                  " AND TipoFormula=" & RowFormula("TipoFormula"))
                    ' Missing formulas are added. Codice is read from TabellaFormule's current
                    ' row, which the caller loaded for the single table being processed.
                    If ArrRowFormula.Length = 0 Then
                        Dim NewRowFormula As DataRow = TabellaFormule.GetDataTable.NewRow
                        NewRowFormula("Codice") = TabellaFormule("Codice")
                        NewRowFormula("PosRiga") = RowFormula("PosRiga")
                        NewRowFormula("PosCol") = RowFormula("PosCol")
                        NewRowFormula("TipoFormula") = RowFormula("TipoFormula")
                        NewRowFormula("Formula") = RowFormula("Formula")
                        TabellaFormule.GetDataTable.Rows.Add(NewRowFormula)
                    Else
                        ArrRowFormula(0)("Formula") = RowFormula("Formula")
                    End If
                Next
            End If
        Next
        ' The edits stay in memory until these two Update calls. Cells are saved before formulas.
        TabellaCelle.Update()
        TabellaFormule.Update()

    End Sub

    ''' <summary>
    ''' Copies every generation input from the current header row, plus the three public settings,
    ''' into BilancioRettificato and runs the generation. It then marks the header as generated.
    ''' </summary>
    Private Sub GeneraBilancioRettificato()
        Dim BilRett As New BilancioRettificato

        BilRett.AppEnv = AppEnv
        BilRett.PeriodoID = prvTesteBilancio("Periodo")
        BilRett.BilancioID = prvTesteBilancio("Codice")
        BilRett.StrutturaBilancioID = prvTesteBilancio("CodStruttura")
        BilRett.CodiceTraduzione = prvTesteBilancio("CodTradDef")
        BilRett.CodPrimaDivisa = prvTesteBilancio("CodPrimaDivisa")
        BilRett.TipoArrotondamentoPD = prvTesteBilancio("ArrotondaPD")
        BilRett.CifreDecimaliCPD = prvTesteBilancio("DecimaliContoPD")
        BilRett.CifreDecimaliSCPD = prvTesteBilancio("DecimaliSottoContoPD")
        BilRett.CodSecondaDivisa = prvTesteBilancio("CodSecondaDivisa")
        BilRett.TipoArrotondamentoSD = prvTesteBilancio("ArrotondaSD")
        BilRett.CifreDecimaliCSD = prvTesteBilancio("DecimaliContoSD")
        BilRett.CifreDecimaliSCSD = prvTesteBilancio("DecimaliSottoContoSD")
        BilRett.GeneraIntercompany = GeneraIntercompany
        BilRett.ParametriRigheBilancio_UtilePerditaCE = ParametriRigheBilancio_UtilePerditaCE
        BilRett.OffsetIndiceParametro = OffsetIndiceParametro
        BilRett.Ambito = prvTesteBilancio("Ambito")

        ' The wait cursor covers the generation call and is reset after the flag is set.
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        BilRett.GeneraBilRett()
        ' Rettificato = 1 is the flag that unlocks Dettaglio, deletion and MIExpBillRett_Click.
        ' The base Load made this column writable for this purpose.
        prvTesteBilancio("Rettificato") = 1
        Windows.Forms.Cursor.Current = Cursors.Default

    End Sub

    'Parametri_BilRett
    Protected Overridable Sub OpenFormSelRett(ByRef frmSelRettifiche As SelezionaRettifiche)
        ' Callers pass the WithEvents field itself, so the GeneraRettificato event is already
        ' wired when ShowDialog opens. A form that is not the field would never update the flag.
        ' The dialog gets the company adjustment group and selection type 0.
        frmSelRettifiche.AppEnv = AppEnv
        frmSelRettifiche.Conn = AppEnv.EnvConnLocal.Conn
        frmSelRettifiche.BilancioID = prvTesteBilancio("Codice")
        frmSelRettifiche.GruppoRettifiche = DERettificheTeste.GruppiRettifiche.Genera_RettificatoSocietà
        frmSelRettifiche.TipoSelezione = 0
        frmSelRettifiche.ShowDialog()
    End Sub

    ''' <summary>
    ''' Passes the balance codes, rounding and decimal settings to the detail form and opens it
    ''' modally. A BloccaBilancio of "T" becomes True, and a null becomes False.
    ''' </summary>
    Protected Sub OpenFormDettBilRett(ByRef frmDettaglioRettificato As DettaglioRettificato)
        frmDettaglioRettificato.AppEnv = AppEnv
        frmDettaglioRettificato.BilancioID = prvTesteBilancio("Codice")
        frmDettaglioRettificato.Ambito = prvTesteBilancio("Ambito")
        frmDettaglioRettificato.CodiceTraduzione = CType(prvTesteBilancio("CodTradDef"), Integer)
        frmDettaglioRettificato.StrutturaBilancioID = CType(prvTesteBilancio("CodStruttura"), Integer)
        frmDettaglioRettificato.CifreDecimaliCPD = prvTesteBilancio("DecimaliContoPD")
        frmDettaglioRettificato.CifreDecimaliCSD = prvTesteBilancio("DecimaliContoSD")
        frmDettaglioRettificato.CifreDecimaliP = prvTesteBilancio("DecimaliPerc")
        frmDettaglioRettificato.DivisaPercRif = prvTesteBilancio("DivisaPercRif")
        frmDettaglioRettificato.PeriodoID = prvTesteBilancio("Periodo")
        frmDettaglioRettificato.CodPrimaDivisa = prvTesteBilancio("CodPrimaDivisa")
        frmDettaglioRettificato.TipoArrotondamentoPD = prvTesteBilancio("ArrotondaPD")
        frmDettaglioRettificato.CodSecondaDivisa = prvTesteBilancio("CodSecondaDivisa")
        frmDettaglioRettificato.TipoArrotondamentoSD = prvTesteBilancio("ArrotondaSD")
        frmDettaglioRettificato.CifreDecimaliSCSD = prvTesteBilancio("DecimaliSottoContoSD")
        frmDettaglioRettificato.CifreDecimaliSCPD = prvTesteBilancio("DecimaliSottoContoPD")
        frmDettaglioRettificato.BloccaBilancio = (prvTesteBilancio("BloccaBilancio") & "" = "T")
        frmDettaglioRettificato.DecimaliPerc = prvTesteBilancio("DecimaliPerc")
        frmDettaglioRettificato.DescBilancio = prvTesteBilancio("DescBilancio")
        frmDettaglioRettificato.ShowDialog()
    End Sub

    ''' <summary>
    ''' Opens a local note for the current balance, modeless. Each new Nota gets its own two-entry
    ''' reference list, with 1 for the balance and 2 for the adjusted balance.
    ''' </summary>
    Protected Overridable Sub OpenFormNotaStd(ByRef frmNotaStandard As Nota)
        frmNotaStandard.TipoNota = AppDBBaseClass.Nota.TipoNota.Locale
        frmNotaStandard.CodEntitaColl = prvTesteBilancio.Item("Codice")
        frmNotaStandard.TipoBilancio = prvTesteBilancio.Item("Tipo")
        frmNotaStandard.CodiceStruttura = prvTesteBilancio.Item("CodStruttura")
        frmNotaStandard.AppEnv = AppEnv
        frmNotaStandard.TestaBilancioColl = prvTesteBilancio.GetCurrentRow

        frmNotaStandard.BilancioRif.Add(New AppObject.ValueDescriptionItem(1S, ResourceMgr.GetObject("frmNotaStandard_Bilancio")))
        frmNotaStandard.BilancioRif.Add(New AppObject.ValueDescriptionItem(2S, ResourceMgr.GetObject("frmNotaStandard_BilancioRettificato")))

        frmNotaStandard.Show()
    End Sub
    ''' <summary>
    ''' Shows the tables window modeless for the current balance code and the given table type.
    ''' </summary>
    Protected Sub OpenFormTabelleBil(ByRef frmTabelleTesta As TabelleTesta, ByRef TipoTabella As AppDBBaseClass.TabelleTeste.TipoTabella)
        frmTabelleTesta.AppEnv = AppEnv
        frmTabelleTesta.CodiceEntitaColl = prvTesteBilancio("Codice")
        frmTabelleTesta.TipoTabelle = TipoTabella
        frmTabelleTesta.InfoEntitaColl = prvTesteBilancio.GetCurrentRow
        frmTabelleTesta.Show()
    End Sub

    ''' <summary>
    ''' Raised by the selection dialog. The value is read once the dialog returns.
    ''' </summary>
    Private Sub frmSelRettifiche_GeneraRettificato(ByVal Value As Boolean) Handles frmSelRettifiche.GeneraRettificato
        GeneraRettificato = Value
    End Sub

    ''' <summary>
    ''' Cancels deletion when the adjusted balance was never generated, that is when Rettificato is
    ''' null or 0. Otherwise Cancel keeps the value it arrived with.
    ''' </summary>
    Private Sub GestioneRettificato_BeforeDeleteQuery(ByRef Cancel As Boolean) Handles MyBase.BeforeDeleteQuery
        If prvTesteBilancio("Rettificato") Is DBNull.Value OrElse _
           prvTesteBilancio("Rettificato") = 0 Then
            MsgBox(ResourceMgr.GetObject("ErrorMsg1"))
            Cancel = True
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Also called from both Stampe branches, with the toolbar event arguments used as plain
    ''' EventArgs.
    ''' </summary>
    Protected Overridable Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        currZoom = New AppWindows.ZoomForm
        currZoom.Text = "Stampe bilancio"
        OpenFormZoomStampe(currZoom)
    End Sub

    ''' <summary>
    ''' Lists the layouts of the header's structure, showing only Descrizione. The chosen row comes
    ''' back through currZoom_SelectedRow.
    ''' </summary>
    Protected Sub OpenFormZoomStampe(ByRef currZoom As AppWindows.ZoomForm)
        currZoom.Connection = AppEnv.EnvConnGlobal.Conn
        currZoom.ZoomName = "Layout"
        currZoom.WhereString = "CodEntitaColl = " & prvTesteBilancio("CodStruttura").ToString & " And Tipo = " & 2
        currZoom.ViewDef = "Nota"
        currZoom.VisibleColumnList = "Descrizione"
        currZoom.Show()
    End Sub

    Private Sub currZoom_SelectedRow(ByVal RowSelected As System.Data.DataRow) Handles currZoom.SelectedRow
        ' The parameters come from an overridable factory. If the dialog is cancelled, nothing is
        ' generated.
        Dim frmParamLayout As ParametriLayout = CreateParametriLayoutForm()

        If frmParamLayout.ShowDialog() = DialogResult.OK Then
            ' NomeFile is resolved under AppEnv.Path. If the template cannot be opened,
            ' DocumentError makes the handler stop before any folder is created.
            Dim frmToWord As New ToWord(AppEnv.Path + RowSelected("NomeFile"))
            Dim DirDoc As String
            Dim Path As String
            If frmToWord.DocumentError Then Exit Sub
            ' DirDoc is the company folder that holds Layout.Dot. Path adds a subfolder of year
            ' and month padded to two digits, so month 3 of year E gives \Documenti\<CodAzienda>\E
            ' 03.
            DirDoc = "\Documenti\" & prvAziende("CodAzienda")
            Path = "\Documenti\" + prvAziende("CodAzienda") + "\" + AppEnv.EnvPeriodi.Esercizio.ToString + " " + AppEnv.EnvPeriodi.Mese.ToString.PadLeft(2, "0")
            Windows.Forms.Cursor.Current = Cursors.WaitCursor
            frmToWord.ShowWaitForm()

            frmToWord.AppEnv = AppEnv
            frmToWord.TipoNota = AppDBBaseClass.Nota.TipoNota.Locale

            frmToWord.TestaBilancioColl = prvTesteBilancio.GetCurrentRow
            frmToWord.TipoBilRif = frmParamLayout.CategoriaBilancio
            frmToWord.DivisaTabRif = frmParamLayout.TipoImporto
            frmToWord.EscludiCommenti = frmParamLayout.EscludiCommenti
            frmToWord.EscludiSottoconti = frmParamLayout.EscludiSottoconti
            frmToWord.EscludiSottocontiAZero = frmParamLayout.EscludiSottocontiAZero
            frmToWord.EscludiContiAZero = frmParamLayout.EscludiContiAZero
            frmToWord.EscludiSoloContiConTuttiSottocontiAZero = frmParamLayout.EscludiSoloContiConTuttiSottocontiAZero
            frmToWord.VisualizzaGenerazione = frmParamLayout.VisualizzaGenerazione
            frmToWord.FormatoTabellePredefinito = frmParamLayout.FormatoTabellePredefinito
            frmToWord.OrientamentoOrizzontale = frmParamLayout.OrientamentoOrizzontale

            ' CreateDirectory builds every missing level and does nothing when the folder already
            ' exists.
            IO.Directory.CreateDirectory(AppEnv.Path & Path)

            frmToWord.SetWaitFormProgressBar(10)
            ' The progress bar moves to 10 before preparing the content and to 40 before the
            ' document is written.
            frmToWord.PrepareToWord(frmToWord.TipoBilRif, frmToWord.DivisaTabRif)

            frmToWord.SetWaitFormProgressBar(40)
            ' The output goes to the month folder as "<DescBilancio> (<Codice>).Doc". For example,
            ' description Annual with code 15 gives "Annual (15).Doc". Generation is shown only
            ' when VisualizzaGenerazione is "T".
            frmToWord.RtfToWord(AppEnv.Path + DirDoc + "\Layout.Dot", (AppEnv.Path & Path & "\") + prvTesteBilancio("DescBilancio") + " (" + prvTesteBilancio("Codice").ToString + ").Doc", IIf(frmToWord.VisualizzaGenerazione = "T", True, False))

            Windows.Forms.Cursor.Current = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Overridable so derived forms can supply another parameters form. This one passes 2.
    ''' </summary>
    Protected Overridable Function CreateParametriLayoutForm() As ParametriLayout
        Return New ParametriLayout(2)
    End Function

    ''' <summary>
    ''' Loads the recoded balance and its adjustments for the current balance and translation, then
    ''' shows rptRettificheBT.rpt from the Report folder next to the executable.
    ''' </summary>
    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        Dim paramArrayList As New ArrayList
        ' The only report parameter carries the company name, with RagioneSociale as its
        ' description.
        paramArrayList.Add(New AppObject.ValueDescriptionItem(AppEnv.EnvAziende.RagioneSociale, "RagioneSociale"))
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Dim CRBilTras As New CRBilancioTrascodifica(AppEnv.EnvConnLocal.Conn, _
                                                                "CRBilTras", _
                                                                prvTesteBilancio("Codice"), _
                                                                prvTesteBilancio("CodTradDef"))
        CRBilTras.GetTable()

        Dim CRRetTras As New CRRettificheBT(AppEnv.EnvConnLocal.Conn, _
                                                         "CRBilTras", _
                                                         prvTesteBilancio("Codice"), _
                                                         prvTesteBilancio("CodTradDef"))

        CRRetTras.GetTable()
        ' ImportFrom is called on CRBilTras with CRRetTras, and only CRBilTras's table is given to
        ' the report, so the adjustment rows reach the report through this call.
        CRBilTras.ImportFrom(CRRetTras)
        Windows.Forms.Cursor.Current = Cursors.Default

        Dim rpt As New frmReportView

        rpt.rptPath = Application.StartupPath & "\Report"
        rpt.rptName = "rptRettificheBT.rpt"
        rpt.rptTable = CRBilTras.GetDataTable
        rpt.rptParameters = paramArrayList
        rpt.ShowDialog()

    End Sub

    ''' <summary>
    ''' MenuItem4, MenuItem6 and MIDatiEsterni act as one exclusive choice. Each click clears the
    ''' other two and checks itself, and GestioneRettificato_CustomButtonClick reads the result for
    ''' the import type.
    ''' </summary>
    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        SetMenuItem(MenuItem6, False)
        SetMenuItem(MIDatiEsterni, False)
        SetMenuItem(MenuItem4, True)
    End Sub

    Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        SetMenuItem(MenuItem4, False)
        SetMenuItem(MIDatiEsterni, False)
        SetMenuItem(MenuItem6, True)
    End Sub

    Private Sub MIDatiEsterni_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIDatiEsterni.Click
        SetMenuItem(MenuItem4, False)
        SetMenuItem(MIDatiEsterni, True)
        SetMenuItem(MenuItem6, False)
    End Sub

    ''' <summary>
    ''' Checked and DefaultItem move together, so the active import mode is also the menu's default
    ''' item.
    ''' </summary>
    Private Sub SetMenuItem(ByRef MenuItem As MenuItem, ByVal Value As Boolean)
        MenuItem.Checked = Value
        MenuItem.DefaultItem = Value
    End Sub

    ''' <summary>
    ''' Exports the current balance and translation rows to the format picked in the save dialog.
    ''' The dialog starts in the company's year and month folder.
    ''' </summary>
    Private Sub MIEsporta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIEsporta.Click
        Dim fileDialog As New SaveFileDialog
        fileDialog.Filter = ResourceMgr.GetObject("frmFileDialog_Filter")

        Dim Path As String = "\Documenti\" & AppEnv.EnvAziende.CodAzienda & "\" & AppEnv.EnvPeriodi.Esercizio.ToString & " " & AppEnv.EnvPeriodi.Mese.ToString.PadLeft(2, "0")
        fileDialog.InitialDirectory = AppEnv.Path + Path
        fileDialog.RestoreDirectory = True

        If fileDialog.ShowDialog() = DialogResult.OK Then

            Dim CRTable As DataTable
            Windows.Forms.Cursor.Current = Cursors.WaitCursor

            Dim cryRpt As New CrystalDecisions.CrystalReports.Engine.ReportDocument
            Dim ContoBil As EsportaBilancio
            ContoBil = New EsportaBilancio(AppEnv.EnvConnLocal.Conn, "EsportaBilancio", prvTesteBilancio("Codice"), prvTesteBilancio("CodTradDef"))
            ContoBil.GetTable()

            ' FilterIndex is 1-based, so subtracting 1 gives 0 for text, 1 for the Excel template
            ' and 2 for the table export, in the filter order from resources.
            Select Case fileDialog.FilterIndex - 1
                Case 0
                    ' ASCIIEncoding writes any non-ASCII character as "?". False overwrites an
                    ' existing file.
                    Dim FileOut As IO.StreamWriter = New IO.StreamWriter(fileDialog.FileName, False, New ASCIIEncoding)
                    Dim Riga As String = ""
                    Do Until ContoBil.NoMoreRows
                        ' Fixed-width fields: external account 20, account 6, sub-account 3 and
                        ' description 100 are left-aligned, and the two amounts are right-aligned
                        ' in 20 each, with single spaces between. A line is 174 characters when no
                        ' value is longer than its width, because the padding never truncates.
                        Riga = ContoBil("ContoEsterno").ToString.PadRight(20, " ") & " " & _
                                       ContoBil("Conto").ToString.PadRight(6, " ") & " " & _
                                       ContoBil("Sottoconto").ToString.PadRight(3, " ") & " " & _
                                       RemoveCRLF(ContoBil("Descrizione").ToString).PadRight(100, " ") & " " & _
                                       ContoBil("ImportoRett").ToString.PadLeft(20, " ") & " " & _
                                       ContoBil("ImportoSDRett").ToString.PadLeft(20, " ")
                        FileOut.WriteLine(Riga)
                        ContoBil.GetNextRow()
                    Loop

                    FileOut.Close()

                Case 1
                    CRTable = ContoBil.GetDataTable
                    ' The data table is written through the ExcExp02.xls template in the Strutture
                    ' Base folder.
                    Dim exp2Excel As New ImpExpData.DataToExcel(CRTable, AppEnv.Path + "\Strutture Base\ExcExp02.xls")
                    exp2Excel.OutFileName = fileDialog.FileName
                    exp2Excel.Export()

                Case 2
                    Dim DescBil As String
                    ' The balance description names the exported sheet and is cut to 32
                    ' characters. A 40-character description keeps its first 32, and shorter ones
                    ' stay as they are.
                    If CStr(prvTesteBilancio("DescBilancio")).Length > 32 Then
                        DescBil = CStr(prvTesteBilancio("DescBilancio")).Substring(0, 32)
                    Else
                        DescBil = CStr(prvTesteBilancio("DescBilancio"))
                    End If
                    Dim Exp2Access As New ImpExpData.ToExcelFile
                    Exp2Access.ExportDataTable(ContoBil.GetDataTable, "Conto,Sottoconto,Descrizione,ImportoRett,ImportoSDRett", DescBil, fileDialog.FileName)
            End Select


            Windows.Forms.Cursor.Current = Cursors.Default
            MsgBox("Esportazione completata.")
        End If

    End Sub

    ''' <summary>
    ''' Removes one trailing CR or LF only. For example, "abc" &amp; CR &amp; LF ends with LF and
    ''' returns "abc" &amp; CR. Line breaks inside the text are kept.
    ''' </summary>
    Private Function RemoveCRLF(ByVal Stringa As String) As String
        If Stringa.EndsWith(Chr(13)) Then
            Return Stringa.Remove(Stringa.LastIndexOf(Chr(13)), 1)
        ElseIf Stringa.EndsWith(Chr(10)) Then
            Return Stringa.Remove(Stringa.LastIndexOf(Chr(10)), 1)
        Else
            Return Stringa
        End If
    End Function

    ''' <summary>
    ''' Walks back from the end to the last backslash and returns what follows it. "C:\a\b.doc"
    ''' gives "b.doc", and a string with no backslash comes back whole.
    ''' </summary>
    Private Function GetFileName(ByVal File As String) As String
        Dim FileSb As New System.Text.StringBuilder(File)
        Dim I As Integer = FileSb.Length

        Do While I > 0 And Not FileSb(I - 1) = "\"
            I -= 1
        Loop

        Return FileSb.Remove(0, I).ToString
    End Function

    ''' <summary>
    ''' Cuts the file name off the end and keeps the trailing backslash, so "C:\a\b.doc" gives
    ''' "C:\a\".
    ''' </summary>
    Private Function GetFilePath(ByVal File As String) As String
        Return File.Substring(0, File.Length - GetFileName(File).Length)
    End Function

    ''' <summary>
    ''' Dispatches clicks of the buttons created in Load. It adds the BloccaBilancio lock for
    ''' generate and delete, the external data import mode, and the reclassified-balance table path.
    ''' </summary>
    Protected Overridable Sub GestioneRettificato_CustomButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles MyBase.CustomButtonClick
        Dim frmNotaStandard As Nota
        Dim frmDettaglio As DettaglioRettificato
        Dim frmImportaDatiExt As ImportaDatiExt
        Dim frmTabelleTeste As AppDBBaseClass.TabelleTeste

        If e.Button.Equals(btnGenera) Then
            ' Concatenating with an empty string turns a null BloccaBilancio into a value that is
            ' not "T", so only an explicit "T" blocks the action.
            If CBool(prvTesteBilancio("BloccaBilancio") & "" = "T") Then
                MsgBox(ResourceMgr.GetObject("InfoMsg3"), MsgBoxStyle.Information)
                Exit Sub
            End If
            frmSelRettifiche = New SelezionaRettifiche
            OpenFormSelRett(frmSelRettifiche)
            If GeneraRettificato Then
                GeneraBilancioRettificato()
                ' Generation sets Rettificato to 1, so the direct call to the ToolBar1 handler
                ' with Dettaglio opens the detail form.
                ToolBar1_ButtonClick(Me, New System.Windows.Forms.ToolBarButtonClickEventArgs(Dettaglio))
            End If
        ElseIf e.Button.Equals(btnElimina1) Then
            If CBool(prvTesteBilancio("BloccaBilancio") & "" = "T") Then
                MsgBox(ResourceMgr.GetObject("InfoMsg3"), MsgBoxStyle.Information)
                Exit Sub
            End If
            SetDataEntryStatus(AppWindows.SinglePageForm.Operation.DELETE_RECORD)
        ElseIf e.Button.Equals(btnNota) Then
            frmNotaStandard = New Nota(AppEnv.EnvLanguage)
            Me.OpenFormNotaStd(frmNotaStandard)
        ElseIf e.Button.Equals(btnStampe) Then
            MenuItem1_Click(MenuItem1, e)
        ElseIf e.Button.Equals(btnDettaglio) Then
            If prvTesteBilancio("Rettificato") Is DBNull.Value OrElse _
               prvTesteBilancio("Rettificato") = 0 Then
                MsgBox("Bilancio Rettificato non disponibile.")
            Else
                frmDettaglio = New DettaglioRettificato(AppEnv.EnvLanguage)
                OpenFormDettBilRett(frmDettaglio)
            End If
        ElseIf e.Button.Equals(btnDatiExtra) Then
            frmImportaDatiExt = New ImportaDatiExt
            frmImportaDatiExt.AppEnv = AppEnv
            frmImportaDatiExt.CodiceBilancio = prvTesteBilancio("Codice")
            frmImportaDatiExt.CodiceEntitaColl = prvTesteBilancio("CodStruttura")

            ' External data wins over tables, and tables win over extra data when more than one
            ' item is checked.
            If MIDatiEsterni.Checked Then
                frmImportaDatiExt.TipoImportazione = ImportaDatiExt.Tipo.DATI_ESTERNI
            Else
                If MenuItem6.Checked Then
                    frmImportaDatiExt.TipoImportazione = ImportaDatiExt.Tipo.DATI_TABELLE
                Else
                    frmImportaDatiExt.TipoImportazione = ImportaDatiExt.Tipo.DATI_EXTRA
                End If
            End If

            frmImportaDatiExt.MdiParent = AppEnv.ApplContainer
            frmImportaDatiExt.Show()
        ElseIf e.Button.Equals(btnTabelle) Then
            frmTabelleTeste = New AppDBBaseClass.TabelleTeste(AppEnv.EnvConnLocal.Conn, "TabelleTeste")
            'Verifico se il bilancio è costituito da tabelle
            If Not frmTabelleTeste.CheckTable(AppEnv.EnvConnLocal.Conn, prvTesteBilancio("Codice"), AppDBBaseClass.TabelleTeste.TipoTabella.Bilancio) Then
                'Se non c'è mi chiede la creazione
                Dim risp As String = "Generare Tabelle al Bilancio?"
                ' Origine 2 only changes the prompt wording. The same value later turns on the
                ' value copy from the source balance.
                If prvTesteBilancio("Origine") = 2 Then risp = "Generare Tabelle al Bilancio Riclassificato?"
                If MsgBox(risp, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    'Se si crea il dd di tabelle all'interno del db locale
                    Dim cmd As New AppDb.AppDbCommand(AppEnv.EnvConnLocal.Conn.ProviderType)
                    cmd.Connection = AppEnv.EnvConnLocal.Conn
                    Dim StruttureHolding_StruttureHolding As New AppDBBaseClass.StruttureHolding(AppEnv.EnvConnGlobal.Conn, "StruttureHolding")
                    ' The tables are copied from the holding's consolidation structure for this
                    ' period, found through Periodo and CodHolding; where the holding has none (-1),
                    ' from the balance's own CodStruttura.
                    Dim CodStrutturaBilConsolidamento As Integer = StruttureHolding_StruttureHolding.CodiceStrutturaBilConsolidamento(CType(prvTesteBilancio("Periodo"), Integer), _
                                                                                                  CType(prvTesteBilancio("CodHolding"), Integer))
                    If CodStrutturaBilConsolidamento = -1 Then CodStrutturaBilConsolidamento = CType(prvTesteBilancio("CodStruttura"), Integer)

                    AppObject.ObjCopy.CopiaTab(AppEnv, AppEnv.EnvConnGlobal.Conn, CType(prvTesteBilancio("Codice"), Integer), CodStrutturaBilConsolidamento, AppDBBaseClass.TabelleTeste.TipoTabella.Bilancio, AppDBBaseClass.TabelleTeste.TipoTabella.STRUTTURA_BILANCIO, AppDBBaseClass.TabelleTeste.NaturaTabella.Standard)

                    'A questo punto il dd di tabelle è stato riportato sul db globale
                    'apro in insert lo Stutture_Strutture e poi lo scorro completamente
                    'in modo da aprire lo Strutture_Classificazioni

                    Dim BilancioTabForm_BilanciTabFormLoc As New AppDBBaseClass.TabelleTeste(AppEnv.EnvConnLocal.Conn, "TabelleTeste")
                    ' Structure tables are read from the global connection for the structure the
                    ' tables were copied from. The balance tables copied from it are on the local
                    ' connection.
                    Dim StruttureTeste_StruttureGlob As New AppDBBaseClass.TabelleTeste(AppEnv.EnvConnGlobal.Conn, "TabelleTeste")
                    Dim BilancioTabForm_BilancioTabForm As New AppDBBaseClass.TabelleCelleForm(AppEnv.EnvConnLocal.Conn, "TabelleCelleForm")
                    ' The source and target cell contents use two objects under different table
                    ' names, so both can be loaded at the same time.
                    Dim ContoTabCella_ContoTabCellaRettSrc As New AppDBBaseClass.TabelleCelleContNum(AppEnv.EnvConnLocal.Conn, "TabelleCelleContNumSrc")
                    Dim ContoTabCella_ContoTabCellaRett As New AppDBBaseClass.TabelleCelleContNum(AppEnv.EnvConnLocal.Conn, "TabelleCelleContNum")


                    Dim ContoTabCella_ContoTabCella As New AppDBBaseClass.TabelleCelle(AppEnv.EnvConnLocal.Conn, "TabelleCelle")
                    StruttureTeste_StruttureGlob.WhereString = "CodEntitaColl = " & CodStrutturaBilConsolidamento & " AND Tipo = " & AppDBBaseClass.TabelleTeste.TipoTabella.STRUTTURA_BILANCIO
                    StruttureTeste_StruttureGlob.GetTable()

                    frmTabelleTeste.WhereString = "CodEntitaColl = " & CInt(prvTesteBilancio("Codice")) & " AND Tipo = " & AppDBBaseClass.TabelleTeste.TipoTabella.Bilancio
                    frmTabelleTeste.GetTable()
                    Dim rowCodiceBillRett As Object

                    ' RiclassificaBilSrc is the balance this one is reclassified from. A null or
                    ' missing value becomes 0, which turns off the value copy below.
                    cmd.CommandText = "SELECT RiclassificaBilSrc FROM BilanciTeste WHERE Codice = " & CInt(prvTesteBilancio("Codice"))
                    rowCodiceBillRett = cmd.ExecuteScalar()
                    If Not IsDBNull(rowCodiceBillRett) And Not rowCodiceBillRett Is Nothing Then
                        BilancioTabForm_BilanciTabFormLoc.WhereString = "CodEntitaColl = " & CInt(rowCodiceBillRett) & " AND Tipo = " & AppDBBaseClass.TabelleTeste.TipoTabella.Bilancio
                        BilancioTabForm_BilanciTabFormLoc.GetTable()
                    Else
                        rowCodiceBillRett = 0
                    End If

                    Do Until frmTabelleTeste.NoMoreRows
                        ' Balance tables are paired with structure tables through CodInterno, as
                        ' in the ToolBar1 handler.
                        Dim Rows() As DataRow = StruttureTeste_StruttureGlob.SelectRow("CodInterno = '" & frmTabelleTeste("CodInterno") & "'")

                        If Rows.Length > 0 Then
                            BilancioTabForm_BilancioTabForm.Param(0) = frmTabelleTeste("Codice")
                            BilancioTabForm_BilancioTabForm.WhereString = "Codice = ?"
                            BilancioTabForm_BilancioTabForm.GetTable()

                            ContoTabCella_ContoTabCella.Param(0) = frmTabelleTeste("Codice")
                            ContoTabCella_ContoTabCella.WhereString = "Codice = ?"
                            ContoTabCella_ContoTabCella.GetTable()
                            ' The holding cells and formulas are looked up with the header's own
                            ' CodStruttura.
                            SostituisciCelle(CType(prvTesteBilancio("CodStruttura"), Integer), _
                                                CType(Rows(0)("Codice"), Integer), _
                                                BilancioTabForm_BilancioTabForm, _
                                                ContoTabCella_ContoTabCella)
                        End If

                        ' Only reclassified balances (Origine 2) with a source balance copy their
                        ' cell values. The source table is the one whose CodInterno matches the
                        ' current balance table.
                        If prvTesteBilancio("Origine") = 2 And rowCodiceBillRett <> 0 Then
                            Rows = BilancioTabForm_BilanciTabFormLoc.SelectRow("CodInterno = '" & frmTabelleTeste("CodInterno") & "'")
                            'nella select rows risultano le righe fonte
                            If Rows.Length > 0 Then
                                ContoTabCella_ContoTabCellaRettSrc.WhereString = "Codice = " & CInt(Rows(0)("Codice"))
                                ContoTabCella_ContoTabCellaRettSrc.GetTable()
                                ContoTabCella_ContoTabCellaRett.WhereString = "Codice = " & CInt(frmTabelleTeste("Codice"))
                                ContoTabCella_ContoTabCellaRett.GetTable()

                                Do Until ContoTabCella_ContoTabCellaRettSrc.NoMoreRows
                                    ' Valore1 and Valore2 are copied cell by cell by row and
                                    ' column. A source cell without a target cell shows a message
                                    ' naming table, row and column, and the loop continues.
                                    Dim RowsTabP() As DataRow = ContoTabCella_ContoTabCellaRett.SelectRow("PosRiga = " & ContoTabCella_ContoTabCellaRettSrc("PosRiga") & " AND PosCol = " & ContoTabCella_ContoTabCellaRettSrc("PosCol"))
                                    If RowsTabP.Length > 0 Then
                                        RowsTabP(0)("Valore1") = ContoTabCella_ContoTabCellaRettSrc("Valore1")
                                        RowsTabP(0)("Valore2") = ContoTabCella_ContoTabCellaRettSrc("Valore2")
                                    Else
                                        Dim DescErr As String = "Tabella : " & frmTabelleTeste("CodInterno") & Chr(10) & _
                                                                " Riga : " & ContoTabCella_ContoTabCellaRettSrc("PosRiga") & Chr(10) & _
                                                                " Colonna : " & ContoTabCella_ContoTabCellaRettSrc("PosCol")
                                        MsgBox("Cella non definita." & Chr(10) & DescErr)
                                    End If
                                    ContoTabCella_ContoTabCellaRettSrc.GetNextRow()
                                Loop

                                ' The target cell contents are saved once per table, after all its
                                ' source cells are processed.
                                ContoTabCella_ContoTabCellaRett.Update()
                            End If
                        End If
                        frmTabelleTeste.GetNextRow()
                    Loop
                Else
                    Exit Sub
                End If
            End If
            'apro il form con le tab
            If frmTabelleTesta Is Nothing OrElse frmTabelleTesta.IsDisposed Then
                ' The two reference entries are added only at creation, as in the ToolBar1
                ' handler.
                frmTabelleTesta = New TabelleTesta
                frmTabelleTesta.ElencoTipoBilRif.Add( _
                    New AppObject.ValueDescriptionItem( _
                        1S, _
                        "Bilancio"))
                frmTabelleTesta.ElencoTipoBilRif.Add( _
                    New AppObject.ValueDescriptionItem( _
                        2S, _
                        "Bilancio Rettificato"))
            Else
                frmTabelleTesta.Activate()
            End If
            OpenFormTabelleBil(frmTabelleTesta, AppDBBaseClass.TabelleTeste.TipoTabella.Bilancio)
        ElseIf e.Button.Equals(btnNotaXBRL) Then
            ' Opens the XBRL note for the balance as an MDI child. The note taxonomy comes from
            ' the structure, the source comes from the reclassification source, and the
            ' translation is fixed at 1.
            Dim frmXBRL As New frmNotaXBRL()
            frmXBRL.AppEnv = AppEnv
            frmXBRL.CodTassonomia = AppDBBaseClass.StruttureTeste.GetCodTassonomiaNI(AppEnv.EnvConnGlobal.Conn, prvTesteBilancio("CodStruttura"))
            frmXBRL.CodTraduzione = 1
            frmXBRL.CodBilSrcRicl = AppDBBaseClass.BilanciTeste.GetBilSrcRiclassifica(AppEnv.EnvConnLocal.Conn, prvTesteBilancio("Codice"))
            frmXBRL.TipoNota = AppDBBaseClass.Nota.TipoNota.XBRL
            frmXBRL.CodEntitaColl = prvTesteBilancio("Codice")
            frmXBRL.TipoBilancio = prvTesteBilancio("Tipo")
            frmXBRL.TestaBilancioColl = prvTesteBilancio.GetCurrentRow
            frmXBRL.MdiParent = AppEnv.ApplContainer
            frmXBRL.Show()
        End If
    End Sub

    ''' <summary>
    ''' Exports the adjusted balance detail to Excel, but only after generation. The parameters
    ''' dialog is given the exporter first, so its choices apply before Esporta runs.
    ''' </summary>
    Private Sub MIExpBillRett_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIExpBillRett.Click
        Dim ParamRett As New ExpDettRettParam
        Dim fileDialog As New SaveFileDialog()

        If prvTesteBilancio("Rettificato") Is DBNull.Value OrElse prvTesteBilancio("Rettificato") = 0 Then
            MsgBox(ResourceMgr.GetObject("InfoMsg1"), MsgBoxStyle.Information)
            Exit Sub
        End If

        Dim DettaglioRett As New ExpDettRett(AppEnv, _
                                             prvTesteBilancio("Codice"), _
                                             prvTesteBilancio("CodTradDef"), _
                                             prvTesteBilancio("DecimaliContoPD"), _
                                             prvTesteBilancio("DescBilancio"))
        ' The same ExpDettRett object is set up by the parameters dialog and then used by Esporta.
        ParamRett.ExpDettRettObj = DettaglioRett
        If ParamRett.ShowDialog() = DialogResult.OK Then
            fileDialog.Filter = "Microsoft Excel (*.xls)|*.xls"

            Dim Path As String = "\Documenti\" _
                                    & AppEnv.EnvAziende.CodAzienda _
                                    & "\" & AppEnv.EnvPeriodi.Esercizio.ToString & " " & AppEnv.EnvPeriodi.Mese.ToString.PadLeft(2, "0")
            fileDialog.InitialDirectory = AppEnv.Path + Path
            fileDialog.RestoreDirectory = True

            If fileDialog.ShowDialog() = DialogResult.OK Then
                Windows.Forms.Cursor.Current = Cursors.WaitCursor

                DettaglioRett.Esporta(fileDialog.FileName)

                Windows.Forms.Cursor.Current = Cursors.Default
                MsgBox(ResourceMgr.GetObject("InfoMsg2"), MsgBoxStyle.Information)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Exports the recoded adjusted detail with the same default folder and Excel filter as
    ''' MIExpBillRett_Click.
    ''' </summary>
    Private Sub MIExpBillRettTras_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIExpBillRettTras.Click
        Dim fileDialog As New SaveFileDialog()

        Dim DettaglioRett As New ExpDettRettTrasc(AppEnv, _
                                             prvTesteBilancio("Codice"), _
                                             prvTesteBilancio("CodTradDef"), _
                                             prvTesteBilancio("DecimaliContoPD"), _
                                             prvTesteBilancio("DescBilancio"))

        fileDialog.Filter = "Microsoft Excel (*.xls)|*.xls"
        Dim Path As String = "\Documenti\" _
        & AppEnv.EnvAziende.CodAzienda _
        & "\" & AppEnv.EnvPeriodi.Esercizio.ToString & " " & AppEnv.EnvPeriodi.Mese.ToString.PadLeft(2, "0")
        fileDialog.InitialDirectory = AppEnv.Path + Path
        fileDialog.RestoreDirectory = True

        If fileDialog.ShowDialog() = DialogResult.OK Then
            Windows.Forms.Cursor.Current = Cursors.WaitCursor

            DettaglioRett.Esporta(fileDialog.FileName)

            Windows.Forms.Cursor.Current = Cursors.Default
            MsgBox(ResourceMgr.GetObject("InfoMsg2"), MsgBoxStyle.Information)
        End If
    End Sub

    ''' <summary>
    ''' Builds an XBRL instance from the current balance rows, the previous-period balance, the
    ''' period dates, the taxonomy, the company master data and, if chosen, the note rows, then
    ''' writes it to the chosen file.
    ''' </summary>
    Private Sub MenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem7.Click
        Dim prvSecondaDivisa As Boolean = False
        Dim prvNotaIntegrativa As Boolean = False
        Dim fileDialog As New SaveFileDialog

        fileDialog.Filter = "Formato XBRL (*.xbrl)|*.xbrl"

        Dim Path As String = "\Documenti\" _
        & AppEnv.EnvAziende.CodAzienda _
        & "\" & AppEnv.EnvPeriodi.Esercizio.ToString & " " & AppEnv.EnvPeriodi.Mese.ToString.PadLeft(2, "0")
        fileDialog.InitialDirectory = AppEnv.Path + Path
        fileDialog.RestoreDirectory = True

        If fileDialog.ShowDialog() = DialogResult.OK Then
            Dim IstanzaXBRL As New xbrl()

            ' The two answers decide whether amounts and decimals come from the second currency
            ' and whether the note is included.
            If MessageBox.Show("Esportare il bilancio nella seconda divisa?", "Esportazione XBRL", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                prvSecondaDivisa = True
            End If

            If MessageBox.Show("Esportare la nota integrativa?", "Esportazione XBRL", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                prvNotaIntegrativa = True
            End If

            'Righe bilancio (grid principale)
            Dim RigheBill As New DEBilanciRigheRettificate(AppEnv.EnvConnLocal.Conn, "Conti", _
                                                prvTesteBilancio("Codice"), _
                                                prvTesteBilancio("CodTradDef"), _
                                                DEBilanciRigheRettificate.TipoDettaglio.Conto)
            ' Current rows are loaded at account level for the balance code and its default
            ' translation.
            RigheBill.GetTable()

            '---------------------------------------------------------------------
            'Carico le righe per il bilancio del periodo precedente (solo Conto).
            '---------------------------------------------------------------------
            Dim TestaBilPrec As New AppDBBaseClass.BilanciTeste(AppEnv.EnvConnLocal.Conn, "BilanciTestePrec", AppEnv.EnvPeriodi.PeriodoID("B"))

            ' Previous-period headers are loaded through period "B" with the same Ambito as the
            ' current balance.
            TestaBilPrec.Ambito = prvTesteBilancio("Ambito")
            TestaBilPrec.GetTable()

            ' The previous balance must match the Analizzatore filter for Ambito, PerConsolidare
            ' and CodHolding, and must also share structure and type and be marked Predefinito
            ' "T". The first match is used.
            Dim Filtro As String = AppObject.Analizzatore.DeterminaFiltroBilancio(CInt(prvTesteBilancio("Ambito")), _
                                                                                 CStr(prvTesteBilancio("PerConsolidare")), _
                                                                                 prvTesteBilancio("CodHolding")) _
                                    & " And CodStruttura=" & prvTesteBilancio("CodStruttura") & " And Tipo='" & prvTesteBilancio("Tipo") & "' And Predefinito = 'T'"

            Dim ConPrecRow As DEBilanciRigheRettificate
            Dim Rows() As DataRow = TestaBilPrec.GetDataTable.Select(Filtro)
            If Rows.Length > 0 Then
                ConPrecRow = New DEBilanciRigheRettificate(AppEnv.EnvConnLocal.Conn, "Conti", _
                                                    Rows(0)("Codice"), _
                                                    Rows(0)("CodTradDef"), _
                                                    DEBilanciRigheRettificate.TipoDettaglio.Conto)
                ConPrecRow.GetTable()
            Else
                If MessageBox.Show("Attenzione, bilancio periodo precedente non trovato. Continuare?", "Esportazione XBRL", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                    Exit Sub
                End If
                ' Without a previous balance, the user may stop. If not, the rows are loaded with
                ' -1 in place of both the balance and translation codes.
                ConPrecRow = New DEBilanciRigheRettificate(AppEnv.EnvConnLocal.Conn, "Conti", -1, -1, DEBilanciRigheRettificate.TipoDettaglio.Conto)
                ConPrecRow.GetTable()
            End If

            'informazione sul periodo
            Dim currPeriodo As New AppDBBaseClass.Periodi(AppEnv.EnvConnGlobal.Conn, "periodi", CInt(prvTesteBilancio("Periodo")), 0)
            ' Period row of the current balance. The same object is queried again later for the
            ' previous period.
            currPeriodo.GetTable()

            'tabella della divisa
            Dim currDivisa As New AppDBBaseClass.Divise(AppEnv.EnvConnGlobal.Conn, "divise")
            currDivisa.GetTable()

            'Azienda corrente
            Dim currAzienda As New AppDBBaseClass.Aziende(AppEnv.EnvConnGlobal.Conn, "AziendeXBRL")
            currAzienda.WhereString = "Codice = ?"
            currAzienda.Param(0) = AppEnv.EnvAziende.AziendaCorrente
            currAzienda.GetTable()

            Dim currStruttura As New AppDBBaseClass.StruttureTeste(AppEnv.EnvConnGlobal.Conn, "strutture")
            currStruttura.WhereString = "Codice = ?"
            currStruttura.Param(0) = prvTesteBilancio("CodStruttura")
            currStruttura.GetTable()

            Dim currTassonomia As New AppDBBaseClass.XBRLTassonomieTeste(AppEnv.EnvConnGlobal.Conn, "TassonomieTeste")
            currTassonomia.WhereString = "Codice = ?"
            currTassonomia.Param(0) = currStruttura("CodTassonomia")
            currTassonomia.GetTable()

            ' The namespaces are the taxonomy NameSpace followed by its release date as
            ' yyyy-MM-dd. The typed variant inserts Tipo and a slash before the date.
            IstanzaXBRL.ns_itcc_bilancio = currTassonomia("NameSpace").ToString & DateValue(currTassonomia("DataRilascio")).ToString("yyyy-MM-dd")
            IstanzaXBRL.ns_itcc_bilancio_tipo = currTassonomia("NameSpace").ToString & currTassonomia("Tipo").ToString & "/" & DateValue(currTassonomia("DataRilascio")).ToString("yyyy-MM-dd")
            IstanzaXBRL.ns_unit = "http://www.xbrl.org/2003/" & currTassonomia("Unit").ToString
            IstanzaXBRL.xsd_FileName = currTassonomia("NomeFileSchema")
            IstanzaXBRL.TassonomiaBilancio = currTassonomia("Tassonomia")
            IstanzaXBRL.TassonomiaBilancioTipo = currTassonomia("Tassonomia").ToString & "-" & currTassonomia("Tipo").ToString
            IstanzaXBRL.TassonomiaUnit = currTassonomia("Unit")

            ' The start date is DataFine minus one year plus one day. An end of 31 December gives
            ' 1 January of the same year, and an end of 30 June gives 1 July of the year before.
            IstanzaXBRL.period_A = DateValue(currPeriodo("DataFine")).ToString("dd-MM-yyyy")
            IstanzaXBRL.AData_A = DateValue(currPeriodo("DataFine")).ToString("yyyy-MM-dd")
            IstanzaXBRL.DaData_A = CDate(DateValue(currPeriodo("DataFine")).AddYears(-1).AddDays(1)).ToString("yyyy-MM-dd")

            ' Param(0) is replaced with the previous period and the query is run again, so the B
            ' dates follow the same rule as the A dates.
            currPeriodo.Param(0) = AppEnv.EnvPeriodi.PeriodoID("B")
            currPeriodo.GetTable()

            IstanzaXBRL.period_B = DateValue(currPeriodo("DataFine")).ToString("dd-MM-yyyy")
            IstanzaXBRL.AData_B = DateValue(currPeriodo("DataFine")).ToString("yyyy-MM-dd")
            IstanzaXBRL.DaData_B = CDate(DateValue(currPeriodo("DataFine")).AddYears(-1).AddDays(1)).ToString("yyyy-MM-dd")

            'Tassonomia
            currTassonomia.WhereString = "Versione = ? AND TipoDati = ?"
            ' Versione is read from the balance taxonomy row before the query runs again. After
            ' GetTable, currTassonomia holds the master data taxonomy of the same version.
            currTassonomia.Param(0) = currTassonomia("Versione")
            currTassonomia.Param(1) = AppDBBaseClass.XBRLTassonomieTeste.TipoDati.Dati_Anagrafici
            currTassonomia.GetTable()

            'Dati anagrafici
            Dim currDatiAnagrafici As New AppDBBaseClass.XBRLTassonomieDatiAnagrafici(AppEnv.EnvConnGlobal.Conn, "TassonomieDatiAnagrafici", CType(currTassonomia("Codice"), Integer))
            ' Master data rows are loaded for the Codice of that master data taxonomy.
            currDatiAnagrafici.GetTable()

            'Righe della Tassonomia della nota integrativa
            Dim currTassonomieRighe As New AppDBBaseClass.XBRLTassonomieRighe(AppEnv.EnvConnGlobal.Conn, "TassonomieRighe")
            ' The taxonomy rows cover both the structure's balance taxonomy and the master data
            ' taxonomy.
            currTassonomieRighe.WhereString = "Codice = ? or Codice = ?"
            currTassonomieRighe.Param(0) = currStruttura("CodTassonomia")
            currTassonomieRighe.Param(1) = currTassonomia("Codice")
            currTassonomieRighe.GetTable()

            'Info nota integrativa
            Dim CodNotaXBRL As Integer
            ' The note taxonomy is taken from the structure, and the XBRL note is found from the
            ' balance code.
            Dim CodTassonomiaNI As Integer = AppDBBaseClass.StruttureTeste.GetCodTassonomiaNI(AppEnv.EnvConnGlobal.Conn, prvTesteBilancio("CodStruttura"))
            CodNotaXBRL = AppDBBaseClass.Nota.GetCodNotaXBRL(AppEnv.EnvConnLocal.Conn, prvTesteBilancio("Codice"))

            Dim currTassonomieRigheNI As New AppDBBaseClass.XBRLTassonomieRigheNI(AppEnv.EnvConnGlobal.Conn, "TassonomieRigheNI")
            currTassonomieRigheNI.WhereString = "Codice = ?"
            currTassonomieRigheNI.Param(0) = CodTassonomiaNI
            currTassonomieRigheNI.GetTable()
            Dim currXBRLRigheNI As New AppDBBaseClass.XBRLNotaRighe(AppEnv.EnvConnLocal.Conn, "XBRLNotaRighe", AppEnv.EnvConnGlobal.Conn)
            ' Only introduction, comment and cell rows that have content are sent.
            currXBRLRigheNI.WhereString = "NotaID = ? AND CodTassonomia = ? AND TipoTassonomia IN ('Introduzione', 'Commento', 'Cella') AND NOT Contenuto IS NULL AND Contenuto <> ''"
            currXBRLRigheNI.Param(0) = CodNotaXBRL
            currXBRLRigheNI.Param(1) = CodTassonomiaNI
            currXBRLRigheNI.GetTable()

            'Attributi per XBRL
            IstanzaXBRL.RigheConti_A = RigheBill.GetDataTable
            ' When no previous balance was found, these are the rows loaded with the -1 codes.
            IstanzaXBRL.RigheConti_B = ConPrecRow.GetDataTable
            IstanzaXBRL.TassonomieRighe = currTassonomieRighe.GetDataTable
            IstanzaXBRL.AziendaId = currAzienda("Stato").ToString
            IstanzaXBRL.SecondaDivisa = prvSecondaDivisa
            IstanzaXBRL.DatiAnagrafici = currDatiAnagrafici.GetDatiAzienda(AppEnv.EnvAziende.AziendaCorrente)
            IstanzaXBRL.NotaIntegrtiva = prvNotaIntegrativa
            IstanzaXBRL.TassonomieRigheNI = currTassonomieRigheNI.GetDataTable
            IstanzaXBRL.RigheNI = currXBRLRigheNI.GetDataTable


            'Simbolo
            Dim SimboloFilter As String
            ' The currency code comes from the second or the first currency, depending on the
            ' earlier answer. A null or blank symbol makes the unit fall back to "eur".
            SimboloFilter = "Codice = '" & prvTesteBilancio(IIf(prvSecondaDivisa, "CodSecondaDivisa", "CodPrimaDivisa")) & "'"
            Dim Simbolo As Object = currDivisa.SelectRow(SimboloFilter)(0)("Simbolo")
            If CStr(Simbolo & "") <> "" Then
                IstanzaXBRL.UnitId = CStr(Simbolo)
            Else
                IstanzaXBRL.UnitId = "eur"
            End If

            'Decimali
            IstanzaXBRL.Decimali = CInt(IIf(prvSecondaDivisa, prvTesteBilancio("DecimaliContoSD"), prvTesteBilancio("DecimaliContoPD")))

            'Invio alla funzione che crea il file XBRL
            IstanzaXBRL.createXBRL(fileDialog.FileName)
        End If

    End Sub

    ''' <summary>
    ''' Returns True only for Origine 0 or 2, when the header's structure has a CodTassonomia and
    ''' BilancioXBRL is set. For example, Origine 1 returns False, and Origine 2 with a null
    ''' CodTassonomia returns False.
    ''' </summary>
    Private Function IsBilancioXBRL() As Boolean
        Dim rstVal As Boolean = False

        If prvTesteBilancio("Origine") = 2 Or prvTesteBilancio("Origine") = 0 Then
            ' SeekRow positions prvStrutture on the structure's key. If no row is found, rstVal
            ' stays False.
            prvStrutture.SeekRow(New Object() {prvTesteBilancio("CodStruttura")})
            If prvStrutture.GetCurrentRow IsNot Nothing Then
                rstVal = Not IsDBNull(prvStrutture("CodTassonomia"))
            End If

            rstVal = rstVal And BilancioXBRL
        End If

        Return rstVal
    End Function

    ''' <summary>
    ''' Runs when the selected header changes. The GestioneXBRL check matches Load, which creates
    ''' btnNotaXBRL only under that flag.
    ''' </summary>
    Private Sub GestioneRettificato_RowChanged(ByRef sender As Object, ByVal rowtype As AppWindows.SinglePageForm.RowType) Handles MyBase.RowChanged
        If AppEnv.GestioneXBRL Then
            Dim BilXBRL As Boolean = IsBilancioXBRL()

            ' For XBRL balances the XBRL export is enabled and the XBRL note button replaces the
            ' plain note button. For other balances the opposite applies.
            MenuItem7.Enabled = BilXBRL
            btnNota.Visible = Not BilXBRL
            btnNotaXBRL.Visible = BilXBRL
        End If
    End Sub

    ''' <summary>
    ''' The export parameter forms get the header table object itself, so they read its current row.
    ''' </summary>
    Private Sub MenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem9.Click
        Dim f As New ParametriExpRett2Periodi
        f.CurrAppEnv = AppEnv
        f.TestaBilancio = prvTesteBilancio
        f.Show()
    End Sub

    Private Sub MenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem10.Click
        Dim f As New ParametriExpRett3Periodi
        f.CurrAppEnv = AppEnv
        f.TestaBilancio = prvTesteBilancio
        f.Show()
    End Sub

    ''' <summary>
    ''' The balance notes open modally for the current balance code.
    ''' </summary>
    Private Sub miNoteDiBilancio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miNoteDiBilancio.Click
        Dim f As New NoteDiBilancio
        f.AppEnv = AppEnv
        f.BilancioID = prvTesteBilancio("Codice")
        f.ShowDialog()
    End Sub

End Class
End Namespace
