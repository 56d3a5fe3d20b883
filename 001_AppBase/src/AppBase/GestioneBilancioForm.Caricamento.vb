' Sets up the balance-sheet management form when it loads: it builds the toolbar and its drop-down
' menus, fills value/description lists and lookup editors from the Menu, TipoBilancio,
' StruttureTeste, StruttureRiclassificheTeste, Divise and Traduzioni tables, and loads the balance
' headers through CaricaDatiTesteBil. The headers held in prvTesteBilancio become the form's
' DataSource, and each editor is bound to one of its columns. The order matters. Lookup data
' sources and lists are filled first, then the period is fetched, then the headers are loaded, and
' only then come the DataSource, the bindings and the checks on the current record that enable
' menus and toolbar buttons.
Imports System.Data.OleDb
Imports AppObject
Imports AppDBBaseClass
Imports AppDb
Imports AppWindows
Imports Microsoft.Office.Interop

Namespace AppBase
Partial Public Class GestioneBilancioForm
    Inherits AppWindows.SinglePageForm


    ''' <summary>
    ''' Load handler that runs the whole setup once. Fields it assigns, such as the toolbar buttons,
    ''' the prv* table objects and wView, are shared with the rest of the partial class.
    ''' </summary>
    Private Sub NuovoBilancio_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Returns at once in the designer, so no database queries or AppEnv access happen at
        ' design time.
        If Me.DesignMode() Then
            Exit Sub
        End If

        ToolBar1.Visible = False
        Me.Text = ResourceMgr.GetObject("caption")


        ' AddToolBarButton returns the created button, which is kept in a field for later
        ' enabling. Drop-down buttons get their context menu attached right after creation.
        btnNuovo = AddToolBarButton(ToolBarButtonStyle.DropDownButton, ResourceMgr.GetObject("btnNuovo"), ImageList2.Images(0))
        btnNuovo.DropDownMenu = CMBilancio
        btnModifica = AddToolBarButton(ToolBarButtonStyle.PushButton, "Modifica", ImageList1.Images(1))
        btnElimina = AddToolBarButton(ToolBarButtonStyle.PushButton, "Elimina", ImageList1.Images(2))
        AddToolBarButton(ToolBarButtonStyle.Separator, "Sep1", Nothing)
        btnDatiBilancio = AddToolBarButton(ToolBarButtonStyle.PushButton, ResourceMgr.GetObject("btnDatiBilancio"), ImageList2.Images(1))
        btnTrascodifica = AddToolBarButton(ToolBarButtonStyle.DropDownButton, ResourceMgr.GetObject("btnTrascodifica"), ImageList2.Images(3))
        btnTrascodifica.DropDownMenu = CMTrascodifica
        ' The Aggregato and Riclassifica buttons are still created, so their fields are not
        ' Nothing, but they are hidden straight away.
        btnAggregato = AddToolBarButton(ToolBarButtonStyle.PushButton, ResourceMgr.GetObject("btnAggregato"), ImageList2.Images(3))
        'Inserimento pulsante Aggregato

        'Inserimento Pulsante Riclassifica
        btnAggregato.Visible = False
        btnRiclassifica = AddToolBarButton(ToolBarButtonStyle.DropDownButton, ResourceMgr.GetObject("btnRiclassificato"), ImageList2.Images(8))
        btnRiclassifica.Visible = False
        btnRiclassifica.DropDownMenu = cmRiclassifica

        btnGenera = AddToolBarButton(ToolBarButtonStyle.DropDownButton, ResourceMgr.GetObject("btnGenera"), ImageList2.Images(2))
        btnGenera.DropDownMenu = CMGenera

        AddToolBarButton(ToolBarButtonStyle.Separator, "Sep2", Nothing)

        btnDettaglio = AddToolBarButton(ToolBarButtonStyle.DropDownButton, ResourceMgr.GetObject("btnDettaglio"), ImageList2.Images(3))
        btnDettaglio.DropDownMenu = cmAppunti
        btnRettifiche = AddToolBarButton(ToolBarButtonStyle.DropDownButton, ResourceMgr.GetObject("btnRettifiche"), ImageList2.Images(4))
        btnRettifiche.DropDownMenu = CMRettifiche

        AddToolBarButton(ToolBarButtonStyle.Separator, "Sep3", Nothing)

        btnStampe = AddToolBarButton(ToolBarButtonStyle.DropDownButton, ResourceMgr.GetObject("btnStampe"), ImageList2.Images(5))
        btnStampe.DropDownMenu = CMStampe

        'Inizializzazione ListBox prima della Bind DataSource
        ElencoArrotonda.Add(New ValueDescriptionItem(CType(1, Short), ResourceMgr.GetObject("ElencoArrotonda_Nessuno")))
        ' Codes 1, 2 and 3 are the stored rounding values (none, account, sub-account). The same
        ' list backs both the first- and second-currency rounding lookups.
        ElencoArrotonda.Add(New ValueDescriptionItem(CType(2, Short), ResourceMgr.GetObject("ElencoArrotonda_Conto")))
        ElencoArrotonda.Add(New ValueDescriptionItem(CType(3, Short), ResourceMgr.GetObject("ElencoArrotonda_Sottoconto")))

        ' Reads the menu table for the current menu only to find the Tassonomie_XBRL entry.
        prvMenu = New AppDBBaseClass.Menu(AppEnv.EnvConnGlobal.Conn, "Menu", AppEnv.MenuID)
        prvMenu.GetTable()
        Dim rowMenu() As DataRow = prvMenu.GetDataTable.Select("Name = 'Tassonomie_XBRL'")

        If rowMenu.Length > 0 Then
            ' Appending "" turns a DBNull Enabled value into an empty string, so a null compares
            ' as False. If no row matches, BilancioXBRL keeps whatever value it already had.
            BilancioXBRL = rowMenu(0)("Enabled") & "" = "T"
        End If

        ' Visibility follows the global XBRL setting. Whether the item is enabled is decided
        ' later, from the current record.
        MIBilancioXBRL.Visible = AppEnv.GestioneXBRL

        prvTipoBilancio = New TipoBilancio(AppEnv.EnvConnGlobal.Conn, "TipoBilancio")
        prvTipoBilancio.GetTable()
        ' Walks the TipoBilancio rows with the NoMoreRows/GetNextRow cursor, adding one Short code
        ' and its description per row. An empty table leaves the list empty.
        While Not prvTipoBilancio.NoMoreRows

            ElencoTipoBilancio.Add(New ValueDescriptionItem( _
            CType(prvTipoBilancio.Item("Codice"), Short), prvTipoBilancio.Item("Descrizione")))

            prvTipoBilancio.GetNextRow()
        End While

        ' Limited to three columns of the current company's row only.
        prvAziende = New AppDBBaseClass.Aziende(AppEnv.EnvConnGlobal.Conn, "Aziende")
        prvAziende.FieldsNameList = "Codice,CodAzienda,RagioneSociale"
        prvAziende.WhereString = "Codice = " & AppEnv.EnvAziende.AziendaCorrente.ToString()
        prvAziende.GetTable()

        ' Each lookup follows the same pattern: set the data source, generate columns, pick
        ' display and key fields, hide technical columns and set the caption. The ListFields
        ' entries adjusted afterwards are the generated columns, so PopulateColumns has to come
        ' first.
        LookUpTipoBilancio.Properties.LookUpData.DataSource = ElencoTipoBilancio
        LookUpTipoBilancio.Properties.PopulateColumns()
        LookUpTipoBilancio.Properties.LookUpData.DisplayField = "Description"
        LookUpTipoBilancio.Properties.LookUpData.KeyField = "StoreValue"
        LookUpTipoBilancio.Properties.LookUpData.ListFields("StoreValue").Visible = False
        LookUpTipoBilancio.Properties.LookUpData.ListFields("Description").Caption = ResourceMgr.GetObject("LookUpTipoBilancioCap")

        LookUpArrotondaPD.Properties.LookUpData.DataSource = ElencoArrotonda
        LookUpArrotondaPD.Properties.PopulateColumns()
        LookUpArrotondaPD.Properties.LookUpData.DisplayField = "Description"
        LookUpArrotondaPD.Properties.LookUpData.KeyField = "StoreValue"
        LookUpArrotondaPD.Properties.LookUpData.ListFields("StoreValue").Visible = False
        LookUpArrotondaPD.Properties.LookUpData.ListFields("Description").Caption = ResourceMgr.GetObject("LookUpArrotondaCap")

        ' Shares the ElencoArrotonda list with LookUpArrotondaPD, so both rounding editors offer
        ' identical choices.
        LookUpArrotondaSD.Properties.LookUpData.DataSource = ElencoArrotonda
        LookUpArrotondaSD.Properties.PopulateColumns()
        LookUpArrotondaSD.Properties.LookUpData.DisplayField = "Description"
        LookUpArrotondaSD.Properties.LookUpData.KeyField = "StoreValue"
        LookUpArrotondaSD.Properties.LookUpData.ListFields("StoreValue").Visible = False
        LookUpArrotondaSD.Properties.LookUpData.ListFields("Description").Caption = ResourceMgr.GetObject("LookUpArrotondaCap")

        prvStrutture = New AppDBBaseClass.StruttureTeste(AppEnv.EnvConnGlobal.Conn, "StruttureTeste")
        prvStrutture.GetTable()

        ' The structure lookup shows only the description; the code, default translation and
        ' compatible-structure columns stay hidden.
        LookUpStrBilancio.Properties.LookUpData.DataSource = prvStrutture.GetDataTable
        LookUpStrBilancio.Properties.PopulateColumns()
        LookUpStrBilancio.Properties.LookUpData.DisplayField = "DescStruttura"
        LookUpStrBilancio.Properties.LookUpData.KeyField = "Codice"
        LookUpStrBilancio.Properties.LookUpData.ListFields("Codice").Visible = False
        LookUpStrBilancio.Properties.LookUpData.ListFields("CodTradDef").Visible = False
        LookUpStrBilancio.Properties.LookUpData.ListFields("StruttCompatibile").Visible = False
        LookUpStrBilancio.Properties.LookUpData.ListFields("DescStruttura").Caption = ResourceMgr.GetObject("LookUpStrBilancioCap")


        prvRiclassifiche = New AppDBBaseClass.StruttureRiclassificheTeste(AppEnv.EnvConnGlobal.Conn, "StruttureRiclassificheTeste")
        prvRiclassifiche.GetTable()

        LookUpStrRiclassifica.Properties.LookUpData.DataSource = prvRiclassifiche.GetDataTable
        LookUpStrRiclassifica.Properties.PopulateColumns()
        LookUpStrRiclassifica.Properties.LookUpData.DisplayField = "Descrizione"
        LookUpStrRiclassifica.Properties.LookUpData.KeyField = "Codice"
        LookUpStrRiclassifica.Properties.LookUpData.ListFields("Codice").Visible = False
        LookUpStrRiclassifica.Properties.LookUpData.ListFields("StrutturaSrc").Visible = False
        LookUpStrRiclassifica.Properties.LookUpData.ListFields("StrutturaDest").Visible = False
        LookUpStrRiclassifica.Properties.LookUpData.ListFields("UsaSecondaDivisa").Visible = False
        LookUpStrRiclassifica.Properties.LookUpData.ListFields("Descrizione").Caption = ResourceMgr.GetObject("LookUpStrBilancioCap")
        ' Text shown when no reclassification is chosen. CodRiclassifica is bound with null
        ' storing below, so an empty choice is saved as null.
        LookUpStrRiclassifica.Properties.NullString = "(Nessuna)"

        prvDivise = New Divise(AppEnv.EnvConnGlobal.Conn, "Divise")
        prvDivise.GetTable()

        ' Both currency lookups use the same Divise DataTable, hiding TabellaGlobale and showing
        ' description and decimal count.
        LookUpPrimaDivisa.Properties.LookUpData.DataSource = prvDivise.GetDataTable
        LookUpPrimaDivisa.Properties.PopulateColumns()
        LookUpPrimaDivisa.Properties.LookUpData.DisplayField = "Descrizione"
        LookUpPrimaDivisa.Properties.LookUpData.KeyField = "Codice"
        LookUpPrimaDivisa.Properties.LookUpData.ListFields("TabellaGlobale").Visible = False
        LookUpPrimaDivisa.Properties.LookUpData.ListFields("Descrizione").Caption = ResourceMgr.GetObject("LookUpDivisaCap_Desc")
        LookUpPrimaDivisa.Properties.LookUpData.ListFields("NumeroDecimali").Caption = ResourceMgr.GetObject("LookUpDivisaCap_Dec")

        LookUpSecondaDivisa.Properties.LookUpData.DataSource = prvDivise.GetDataTable
        LookUpSecondaDivisa.Properties.PopulateColumns()
        LookUpSecondaDivisa.Properties.LookUpData.DisplayField = "Descrizione"
        LookUpSecondaDivisa.Properties.LookUpData.KeyField = "Codice"
        LookUpSecondaDivisa.Properties.LookUpData.ListFields("TabellaGlobale").Visible = False
        LookUpSecondaDivisa.Properties.LookUpData.ListFields("Descrizione").Caption = ResourceMgr.GetObject("LookUpDivisaCap_Desc")
        LookUpSecondaDivisa.Properties.LookUpData.ListFields("NumeroDecimali").Caption = ResourceMgr.GetObject("LookUpDivisaCap_Dec")

        prvTraduzioni = New Traduzioni(AppEnv.EnvConnGlobal.Conn, "Traduzioni")
        prvTraduzioni.GetTable()

        LookUpTraduzione.Properties.LookUpData.DataSource = prvTraduzioni.GetDataTable
        LookUpTraduzione.Properties.PopulateColumns()
        LookUpTraduzione.Properties.LookUpData.DisplayField = "Descrizione"
        LookUpTraduzione.Properties.LookUpData.KeyField = "Codice"
        LookUpTraduzione.Properties.LookUpData.ListFields("Descrizione").Caption = ResourceMgr.GetObject("LookUpTraduzioneCap")
        LookUpTraduzione.Properties.LookUpData.ListFields("TabellaGlobale").Visible = False
        LookUpTraduzione.Properties.LookUpData.ListFields("Codice").Visible = False

        ' Lookups and parameters use the global connection, while the balance headers in
        ' CaricaDatiTesteBil are read through the local one.
        Me.Connection = AppEnv.EnvConnGlobal.Conn
        ' Runs before CaricaDatiTesteBil, which filters on AppEnv.EnvPeriodi.PeriodoID.
        AppEnv.EnvPeriodi.GetPeriodo()

        ' Must run before DataSource is assigned and before RecordCount and Item are read further
        ' down, because it creates prvTesteBilancio.
        CaricaDatiTesteBil()

        prvContatore = New Contatore(AppEnv.EnvConnGlobal.Conn, "Contatori")
        prvContatore.GetCounter(6)

        ' Appends to the WhereString built by the constructor, so only the current company's
        ' default parameter row (Predefinito = 'T') is read.
        prvParametriBilancio = New AppDBBaseClass.ParametriBilancio(AppEnv.EnvConnGlobal.Conn, "ParametriBilancio", AppEnv.EnvAziende.AziendaCorrente)
        prvParametriBilancio.WhereString = prvParametriBilancio.WhereString & " AND APB.Predefinito = 'T'"
        prvParametriBilancio.GetTable()

        ' With no default parameters, the structure, first-currency and rounding editors are
        ' cleared to DBNull and the first-currency decimal spinners reset to 0.
        If prvParametriBilancio.NoMoreRows Then
            LookUpStrBilancio.EditValue = DBNull.Value
            LookUpArrotondaPD.EditValue = DBNull.Value
            LookUpPrimaDivisa.EditValue = DBNull.Value
            LookUpSecondaDivisa.EditValue = DBNull.Value
            SpinDecContoPD.EditValue = 0
            SpinDecSottocontoPD.EditValue = 0
        End If

        ' Code 1 means first currency and 2 means second currency, as the reference for
        ' percentages stored in DivisaPercRif.
        ElencoDivisa.Add(New ValueDescriptionItem(CType(1, Short), ResourceMgr.GetObject("ElencoDivisa_PD")))
        ElencoDivisa.Add(New ValueDescriptionItem(CType(2, Short), ResourceMgr.GetObject("ElencoDivisa_SD")))

        LookUpEdit1.Properties.LookUpData.DataSource = ElencoDivisa
        LookUpEdit1.Properties.PopulateColumns()
        LookUpEdit1.Properties.LookUpData.DisplayField = "Description"
        LookUpEdit1.Properties.LookUpData.KeyField = "StoreValue"
        LookUpEdit1.Properties.LookUpData.ListFields("StoreValue").Visible = False
        LookUpEdit1.Properties.LookUpData.ListFields("Description").Caption = ResourceMgr.GetObject("LookUpEdit1Cap")

        ' Assigned only after every lookup has its data, so bound editors can resolve their stored
        ' codes.
        DataSource = prvTesteBilancio

        ' Hides every technical column, leaving the grid to the columns sized by ColumnWidthList
        ' below.
        HideListGridColumnList("Codice,CodStruttura,TipoCE,CodTradDef,Tipo,Periodo," & _
        "CodPrimaDivisa,ArrotondaPD,DecimaliContoPD,DecimaliSottocontoPD," & _
        "CodSecondaDivisa,ArrotondaSD,DecimaliContoSD,DecimaliSottocontoSD," & _
        "DivisaPercRif,DecimaliPerc,Intercompany,SommaIntercompany,Origine,CodHolding," & _
        "Ambito,PerConsolidare,RiclassificaBilSrc,ScalaImporti,BloccaBilancio,TipoStruttura,CodRiclassifica")

        ' The optional True argument marks StoreNullValues, so clearing that editor writes a null
        ' into the column.
        BindComponent(ButtonEditDesc, "Text", "DescBilancio")
        BindComponent(LookUpStrBilancio, "EditValue", "CodStruttura", True)
        'StoreNullValues=TRUE
        BindComponent(LookUpTraduzione, "EditValue", "CodTradDef")
        BindComponent(LookUpTipoBilancio, "EditValue", "Tipo")
        BindComponent(LookUpPrimaDivisa, "EditValue", "CodPrimaDivisa", True)
        BindComponent(LookUpArrotondaPD, "EditValue", "ArrotondaPD", True)
        BindComponent(SpinDecContoPD, "EditValue", "DecimaliContoPD", True)
        BindComponent(SpinDecSottocontoPD, "EditValue", "DecimaliSottocontoPD", True)
        BindComponent(LookUpSecondaDivisa, "EditValue", "CodSecondaDivisa", True)
        BindComponent(LookUpArrotondaSD, "EditValue", "ArrotondaSD", True)
        BindComponent(SpinDecContoSD, "EditValue", "DecimaliContoSD", True)
        BindComponent(SpinDecSottocontoSD, "EditValue", "DecimaliSottocontoSD", True)
        BindComponent(LookUpEdit1, "EditValue", "DivisaPercRif")
        BindComponent(SpinEdit1, "EditValue", "DecimaliPerc")
        BindComponent(chkIntercompany, "EditValue", "Intercompany")
        BindComponent(chkSommaIntercompany, "EditValue", "SommaIntercompany")
        BindComponent(chkPredefinito, "EditValue", "Predefinito")

        ' Only user group 0 binds BloccaBilancio without null storing; every other group binds it
        ' with StoreNullValues.
        If AppEnv.EnvUser.UserGroup = 0 Then
            BindComponent(chkBloccaBilancio, "EditValue", "BloccaBilancio")
        Else
            BindComponent(chkBloccaBilancio, "EditValue", "BloccaBilancio", True)
        End If

        BindComponent(LookUpStrRiclassifica, "EditValue", "CodRiclassifica", True)
        'StoreNullValues=TRUE

        chkSommaIntercompany.Properties.Caption = " " & ResourceMgr.GetObject("ChkSommaIntercompany")
        ' The leading space separates the caption text from the check box.
        chkPredefinito.Properties.Caption = " " & ResourceMgr.GetObject("chkPredefinito")
        chkBloccaBilancio.Properties.Caption = " " & ResourceMgr.GetObject("chkBloccaBilancio")

        'Attribuzione grandezza della colonna.
        ListGrid.Width = 380
        ' Two widths, 300 + 80 = 380, match the grid width set just above.
        ListGrid.ColumnWidthList = "300,80"


        ListGrid.ColumnCaptionList = ResourceMgr.GetObject("ColumnCaptionList")


        ' The grid check box is display-only and maps the column's "T"/"F" strings; a null shows
        ' as unchecked rather than grayed.
        ListGrid.RepositoryItemCheckEdit1.Properties.ReadOnly = True

        ListGrid.RepositoryItemCheckEdit1.Properties.ValueChecked = "T"
        ListGrid.RepositoryItemCheckEdit1.Properties.ValueUnchecked = "F"
        ListGrid.RepositoryItemCheckEdit1.Properties.AllowGrayed = False
        ListGrid.RepositoryItemCheckEdit1.Properties.CheckStyle = DorleMex.XtraEditors.Controls.CheckStyles.Standard
        ListGrid.RepositoryItemCheckEdit1.Properties.NullStyle = DorleMex.XtraEditors.Controls.StyleIndeterminate.Unchecked

        ' Only the Predefinito column uses this check-box editor.
        ListGrid.GridView2.Columns("Predefinito").ColumnEdit = ListGrid.RepositoryItemCheckEdit1

        ' Calls the menu click handler once with placeholder arguments to apply its starting
        ' state, so that handler must not rely on sender or e.
        Call MIFalgBil_Click(New Object, New System.EventArgs)

        ' Keeps the list grid's view in wView for use elsewhere in the class.
        wView = ListGrid.GridView2

        ' Hides the first three buttons of the command toolbar.
        CmdToolBar.Buttons(0).Visible = False
        CmdToolBar.Buttons(1).Visible = False
        CmdToolBar.Buttons(2).Visible = False

        ' With no headers for the period, only Nuovo stays usable and the export, edit, structure
        ' update, delete and XBRL items are disabled. Otherwise XBRL availability and toolbar
        ' state come from the current record's Origine.
        If prvTesteBilancio.RecordCount = 0 Then
            btnNuovo.Enabled = True
            MIEsporta.Enabled = False
            MIModifica.Enabled = False
            MIAggiornaStruttura.Enabled = False
            MIElimina.Enabled = False
            MIBilancioXBRL.Enabled = False
        Else
            MIBilancioXBRL.Enabled = IsBilancioXBRL()
            SetToolBar(prvTesteBilancio.Item("Origine"))
        End If

        ' The reclassified-balance flag item is hidden when the application runs as a single
        ' company.
        If AppEnv.TipoApplicazione = EnvTypeApp.Azienda Then
            MIFlagBilRicl.Visible = False
        End If

        ' These separator and adjustment items are hidden in every case.
        MISep3.Visible = False
        MIRettificheI.Visible = False
        MIRettificheICO.Visible = False
        MIRI.Visible = False

    End Sub

    ''' <summary>
    ''' Overridable so a derived form can change how headers are loaded. Each call replaces
    ''' prvTesteBilancio with a new BilanciTeste on the local connection for the current period, so
    ''' anything holding the previous object, such as DataSource, must be reassigned.
    ''' </summary>
    Protected Overridable Sub CaricaDatiTesteBil()

        'Modificato riferimento a AppEnv.EnvPeriodi.PeriodoID
        prvTesteBilancio = New BilanciTeste(AppEnv.EnvConnLocal.Conn, "BilanciTeste", AppEnv.EnvPeriodi.PeriodoID)
        ' Ambito is set before GetTable so the load uses the form's current scope.
        prvTesteBilancio.Ambito = CurrAmbito
        prvTesteBilancio.GetTable()

    End Sub

End Class
End Namespace
