' Configures and drives an editor for the rows of a single structure, split into a master list of
' accounts (rows whose Sottoconto is '000') and a detail list of sub-accounts linked to them by
' Conto. The Load handler must run first: it sets the XBRL flag, builds the two row sources and
' the lookup tables, binds the edit controls of both pages and applies grid, style and permission
' settings. Later handlers read that state. BeforeNewRecord checks the XBRL flag. BeforeUpdate
' checks the account type and fills missing key fields. BeforeExecDataEntryCommand can copy the
' current rows into defaults for the next insert. The Categoria close-up handler refills the
' balancing list using the parameterised filter prepared in Load.
Imports AppComponents.AppGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DorleMex.XtraEditors
Imports DorleMex.XtraEditors.Controls
Imports DevExpress.XtraGrid.Columns

Namespace AppBase
Partial Public Class StruttureRighe
    Inherits AppWindows.MultiplePageForm

#Region " New record "

    ''' <summary>
    ''' Blocks every insert when the structure is XBRL. The flag is only set in Load, so a new
    ''' record cannot be started before the form has loaded.
    ''' </summary>
    Private Sub StruttureRighe_BeforeNewRecord(ByRef Cancel As Boolean) Handles Me.BeforeNewRecord
        If flXBRL Then
            MsgBox("Nelle strutture XBRL non è possibile inserire conti o sottoconti.", MsgBoxStyle.Critical)
            Cancel = True
        End If
    End Sub

#End Region

#Region " Form appearence "

    ''' <summary>
    ''' Builds all data and UI wiring in a fixed order: sources before bindings, list tables before
    ''' lookups, and styles loaded before the grid format conditions that use them.
    ''' </summary>
    Private Sub StruttureRighe_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'attiva in Internazionale
        If AppEnv.CodiceApplicazione = AppObject.EnvCodApp.APP_CONSOLIDATO Then
            ' The consolidated-view fields for both accounts and sub-accounts are shown only when
            ' the application code is the consolidated one; otherwise they keep their designer
            ' visibility.
            Label4.Visible = True
            VediInConsolid.Visible = True
            Label5.Visible = True
            SVediInConsolid.Visible = True
        End If

        ' Must run before the SContoEsterno binding further down, which receives flXBRL as an
        ' argument.
        If TipoStruttura = 1 Then flXBRL = True

        AddToolBarButton(Windows.Forms.ToolBarButtonStyle.Separator, "") 'aggiunge un separatore
        ' The returned buttons are kept in fields so that other code can react to them; the print
        ' button opens the CMStampe menu as a drop-down.
        BtnTemplate = AddToolBarButton(Windows.Forms.ToolBarButtonStyle.PushButton, ResourceMgr.GetObject("btnTemplate"), ImageList2.Images(1))


        btnStampe = AddToolBarButton(Windows.Forms.ToolBarButtonStyle.DropDownButton, ResourceMgr.GetObject("btnStampe"), ImageList2.Images(5))
        btnStampe.DropDownMenu = CMStampe


        ' The search panel and the sub-account panel take the account panel's size, so all pages
        ' share one layout size.
        BottonPanel.Width = Me.Width
        RicercaPanel.Size = DatiConto.Size
        DatiSottoConto.Size = DatiConto.Size

        Connection = AppEnv.EnvConnGlobal.Conn

        'struttura di appoggio per la tabella Conti
        StruttConti = New DEStruttureRighe(AppEnv.EnvConnGlobal.Conn, "Conti", CodTraduzione)
        ' Accounts are the rows whose sub-account code is '000' within the current structure; for
        ' CodiceStruttura = 5 the filter is "SR.Sottoconto='000' AND SR.Codice=5".
        StruttConti.WhereString = "SR.Sottoconto='000' AND SR.Codice=" & CodiceStruttura.ToString
        'struttura di appoggio per la tabella Sotto-Conti
        StruttSottoConti = New DEStruttureRighe(AppEnv.EnvConnGlobal.Conn, "SottoConti", CodTraduzione)
        ' The complementary filter selects every non-'000' row of the same structure, so each row
        ' appears in exactly one of the two sources.
        StruttSottoConti.WhereString = "SR.Sottoconto<>'" & "000" & "' AND SR.Codice=" & CodiceStruttura.ToString
        StruttSottoConti.ContiDataTable = False
        'tabella degli elenchi dei parametri per Conti
        ParamVociConto = New AppDBBaseClass.ParametriVociConto(AppEnv.EnvConnGlobal.Conn, "ParamVociConto")
        ElencoQuadratura = New AppDBBaseClass.ParametriVociConto(AppEnv.EnvConnGlobal.Conn, "ParamVociConto_Quad")
        'tabella degli elenchi dei parametri per SottoConti
        ParamVociSottoConto = New AppDBBaseClass.ParametriVociConto(AppEnv.EnvConnGlobal.Conn, "ParamVociSottoConto")
        ElencoSQuadratura = New AppDBBaseClass.ParametriVociConto(AppEnv.EnvConnGlobal.Conn, "ParamVociConto_SQuad")
        'tabella degli stili di visualizzazione
        Stili = New AppDBBaseClass.Stili(AppEnv.EnvConnGlobal.Conn, "Stili")
        ' The style table is read here once; the style lookups and the per-row format conditions
        ' further down read it again with GetDataTable.
        Stili.GetTable()
        ListGrid.LoadStyles(Stili)

        DataSource = StruttConti
        ' nasconde in griglia i Campi che non servono
        HideListGridColumnList("Codice,NaturaConto,TipoConto,Sottoconto,Parametro,Escludi,Rettifiche,Somma,CodStile,ContoEsterno,Decimali,DecimaliSD,CodTraduzione,Formula,FormulaPer,GruppoStampa,ColonnaStampa,VediInConsolid,Categoria,ThereIsTrad,ThereIsFor,ThereIsForP,DecimaliSD")

        ' Master and detail are related through Conto, so the sub-account list shows only the
        ' children of the selected account.
        MasterFieldsList = "Conto"
        DetailFieldsList = "Conto"
        DetailDataSource = StruttSottoConti
        ' nasconde in griglia i Campi che non servono
        HideDetailListGridColumnList("Codice,NaturaConto,TipoConto,Conto,Parametro,Escludi,Rettifiche,Somma,CodStile,ContoEsterno,Decimali,DecimaliSD,CodTraduzione,Formula,FormulaPer,GruppoStampa,ColonnaStampa,VediInConsolid,Categoria,ThereIsTrad,ThereIsFor,ThereIsForP,DecimaliSD")

        ' Page 0 is the accounts page and page 1 is the sub-accounts page; the same indices are
        ' used by DefaultGridOrderList, SetDropDownButton and DisableCommandBar.
        BindPanel(ResourceMgr.GetObject("PanelConti"), DatiConto, 0)
        BindPanel(ResourceMgr.GetObject("PanelSottoconti"), DatiSottoConto, 1)

        ' collega i campi dati di StruttConti con i Controlli
        BindComponent(Conto, "Text", "Conto")
        BindComponent(SottoConto, "Text", "SottoConto")
        BindComponent(Descrizione, "Text", "Descrizione")
        BindComponent(TipoConto, "EditValue", "TipoConto")
        BindComponent(Quadratura, "EditValue", "Parametro")
        BindComponent(Categoria, "EditValue", "Categoria")
        BindComponent(CodStile, "EditValue", "CodStile")
        BindComponent(Decimali, "EditValue", "Decimali")
        BindComponent(DecimaliSD, "EditValue", "DecimaliSD")
        BindComponent(ColonnaStampa, "EditValue", "ColonnaStampa")
        BindComponent(Formula, "EditValue", "Formula")
        BindComponent(FormulaPer, "EditValue", "FormulaPer")
        BindComponent(VediInConsolid, "EditValue", "VediInConsolid")
        BindComponent(NaturaConto, "EditValue", "NaturaConto")


        ' collega i campi dati di StruttSottoConti con i Controlli
        BindDetailComponent(SConto, "Text", "Conto")
        BindDetailComponent(SSottoConto, "Text", "SottoConto")
        BindDetailComponent(SDescrizione, "Text", "Descrizione")
        BindDetailComponent(STipoConto, "EditValue", "TipoConto")
        BindDetailComponent(SQuadratura, "EditValue", "Parametro")
        BindDetailComponent(SCategoria, "EditValue", "Categoria")
        BindDetailComponent(SCodStile, "EditValue", "CodStile")
        BindDetailComponent(SContoEsterno, "Text", "ContoEsterno", 1, flXBRL)
        BindDetailComponent(SDecimali, "EditValue", "Decimali")
        BindDetailComponent(SDecimaliSD, "EditValue", "DecimaliSD")
        BindDetailComponent(SColonnaStampa, "EditValue", "ColonnaStampa")
        BindDetailComponent(Somma, "EditValue", "Somma")
        BindDetailComponent(Rettifiche, "EditValue", "Rettifiche")
        BindDetailComponent(Escludi, "EditValue", "Escludi")
        BindDetailComponent(SVediInConsolid, "EditValue", "VediInConsolid")

        ' Popola le tabelle per le combo
        ElencoTipoConto.Add(New AppObject.ValueDescriptionItem("A", ResourceMgr.GetObject("ElencoTipoContoA")))
        ElencoTipoConto.Add(New AppObject.ValueDescriptionItem("P", ResourceMgr.GetObject("ElencoTipoContoP")))
        ElencoTipoConto.Add(TipoContoN)
        ElencoTipoConto.Add(New AppObject.ValueDescriptionItem("C", ResourceMgr.GetObject("ElencoTipoContoC")))
        ElencoTipoConto.Add(New AppObject.ValueDescriptionItem("R", ResourceMgr.GetObject("ElencoTipoContoR")))
        ElencoTipoConto.Add(TipoContoO)

        ElencoNatura.Add(New AppObject.ValueDescriptionItem("C", ResourceMgr.GetObject("ElencoNaturaC")))
        ElencoNatura.Add(New AppObject.ValueDescriptionItem("D", ResourceMgr.GetObject("ElencoNaturaD")))
        ElencoNatura.Add(New AppObject.ValueDescriptionItem("O", ResourceMgr.GetObject("ElencoNaturaO")))

        ' The print-column keys are Short literals (0 to 3), so the stored key values are Int16
        ' rather than Integer.
        ElencoColStampa.Add(New AppObject.ValueDescriptionItem(0S, ResourceMgr.GetObject("ElencoColStampaNo")))
        ElencoColStampa.Add(New AppObject.ValueDescriptionItem(1S, ResourceMgr.GetObject("ElencoColStampaPrima")))
        ElencoColStampa.Add(New AppObject.ValueDescriptionItem(2S, ResourceMgr.GetObject("ElencoColStampaSeconda")))
        ElencoColStampa.Add(New AppObject.ValueDescriptionItem(3S, ResourceMgr.GetObject("ElencoColStampaTerza")))

        ElencoSomma.Add(New AppObject.ValueDescriptionItem("+", ResourceMgr.GetObject("ElencoSommaPiu")))
        ElencoSomma.Add(New AppObject.ValueDescriptionItem("-", ResourceMgr.GetObject("ElencoSommaMeno")))
        ElencoSomma.Add(New AppObject.ValueDescriptionItem("N", ResourceMgr.GetObject("ElencoSommaNo")))

        ' collega Dropdown per i conti
        With TipoConto
            ' PopulateColumns builds the list columns from the item properties, so DisplayField,
            ' KeyField and hidden columns can only be set after it runs. The StoreValue is saved
            ' in the row while Description is displayed. The same pattern repeats for every lookup
            ' below.
            .Properties.LookUpData.DataSource = ElencoTipoConto
            .Properties.PopulateColumns()
            .Properties.LookUpData.DisplayField = "Description"
            .Properties.LookUpData.KeyField = "StoreValue"
            .Properties.LookUpData.ListFields("StoreValue").Visible = False
        End With
        With ColonnaStampa
            .Properties.LookUpData.DataSource = ElencoColStampa
            .Properties.PopulateColumns()
            .Properties.LookUpData.DisplayField = "Description"
            .Properties.LookUpData.KeyField = "StoreValue"
            .Properties.LookUpData.ListFields("StoreValue").Visible = False
        End With

        ' collega Dropdown per i sotto-conti
        With STipoConto
            .Properties.LookUpData.DataSource = ElencoTipoConto
            .Properties.PopulateColumns()
            .Properties.LookUpData.DisplayField = "Description"
            .Properties.LookUpData.KeyField = "StoreValue"
            .Properties.LookUpData.ListFields("StoreValue").Visible = False
        End With
        With SColonnaStampa
            .Properties.LookUpData.DataSource = ElencoColStampa
            .Properties.PopulateColumns()
            .Properties.LookUpData.DisplayField = "Description"
            .Properties.LookUpData.KeyField = "StoreValue"
            .Properties.LookUpData.ListFields("StoreValue").Visible = False
        End With
        With Somma
            .Properties.LookUpData.DataSource = ElencoSomma
            .Properties.PopulateColumns()
            .Properties.LookUpData.DisplayField = "Description"
            .Properties.LookUpData.KeyField = "StoreValue"
            .Properties.LookUpData.ListFields("StoreValue").Visible = False
        End With
        'collega il dropdown per la natura del conto
        With NaturaConto
            .Properties.LookUpData.DataSource = ElencoNatura
            .Properties.PopulateColumns()
            .Properties.LookUpData.DisplayField = "Description"
            .Properties.LookUpData.KeyField = "StoreValue"
            .Properties.LookUpData.ListFields("StoreValue").Visible = False
        End With

        ' Restricts the balancing lists to these three columns; the Tipo and CodiceDb columns
        ' hidden in the Quadratura lookup depend on this list.
        ElencoQuadratura.FieldsNameList = "Tipo,CodiceDb,Descrizione"
        ElencoSQuadratura.FieldsNameList = "Tipo,CodiceDb,Descrizione"

        With Categoria
            ' Accounts and sub-accounts get separate category lists, read for the Conti and
            ' SottoConti voice types respectively.
            .Properties.LookUpData.DataSource = ParamVociConto.LeggiCategorieParam(AppDBBaseClass.ParametriVociConto.TipoVoceConto.Conti)
            .Properties.PopulateColumns()
            .Properties.LookUpData.DisplayField = "Descrizione"
            .Properties.LookUpData.KeyField = "CodiceDb"
            .Properties.LookUpData.ListFields("Tipo").Visible = False
            .Properties.LookUpData.ListFields("CodiceDb").Visible = False
        End With
        With SCategoria
            .Properties.LookUpData.DataSource = ParamVociSottoConto.LeggiCategorieParam(AppDBBaseClass.ParametriVociConto.TipoVoceConto.SottoConti)
            .Properties.PopulateColumns()
            .Properties.LookUpData.DisplayField = "Descrizione"
            .Properties.LookUpData.KeyField = "CodiceDb"
            .Properties.LookUpData.ListFields("Tipo").Visible = False
            .Properties.LookUpData.ListFields("CodiceDb").Visible = False
        End With

        'Popola Stile
        With CodStile
            ' Both style lookups store the style Codice and display its Nome, so a row's CodStile
            ' refers to a Stili row.
            .Properties.LookUpData.DataSource = Stili.GetDataTable
            .Properties.PopulateColumns()
            .Properties.LookUpData.DisplayField = "Nome"
            .Properties.LookUpData.KeyField = "Codice"
        End With
        With SCodStile
            .Properties.LookUpData.DataSource = Stili.GetDataTable
            .Properties.PopulateColumns()
            .Properties.LookUpData.DisplayField = "Nome"
            .Properties.LookUpData.KeyField = "Codice"
        End With


        ' blocco insert-update-delete nella griglia
        LockGridColumnList = "Conto"
        LockDetailGridColumnList = "Sottoconto"

        'aggiorna il filtro sulla quadratura
        ElencoQuadratura.WhereString = "TIPO=1 AND USAINCONTO='T' AND CATEGORIA=? AND (TIPOCE IS NULL OR TIPOCE=" & TipoCE.ToString & ")"
        ElencoSQuadratura.WhereString = "TIPO=1 AND USAINSOTTOCONTO='T' AND CATEGORIA=? AND (TIPOCE IS NULL OR TIPOCE=" & TipoCE.ToString & ")"

        ' Sets the initial balancing lists before any category has been picked; the account list
        ' is reloaded whenever the category drop-down closes.
        Quadratura.Properties.LookUpData.DataSource = ElencoQuadratura.GetIntTable
        SQuadratura.Properties.LookUpData.DataSource = ElencoSQuadratura.GetIntTable

        ' predispone colonne e chiave per lettura da tabella

        ListGrid.ColumnWidthList = "100,300"
        ' Gives the detail relation the same column widths as the master list.
        ListGrid.ColumnWidthList(RelationName) = "100,300"
        'aggiunge il bottone per la griglia
        SetDropDownButton(0, ContextMenu2)
        'specifica l'ordinamento della griglia
        DefaultGridOrderList(0) = "Conto"
        DefaultGridOrderList(1) = "Sottoconto"
        ListGrid.AutoRowHeight = True
        ListGrid.AutoRowHeight("MasterDetail") = True

        For Each drigaStile As DataRow In Stili.GetDataTable.Rows
            ' Adds one condition per style: when a row's CodStile equals that style's Codice, the
            ' whole row takes the appearance named after that Codice, which LoadStyles registered
            ' earlier.
            Dim styleFormex As New DevExpress.XtraGrid.StyleFormatCondition(DevExpress.XtraGrid.FormatConditionEnum.Equal, Nothing, drigaStile.Item("Codice").ToString, drigaStile.Item("Codice"), 0, DirectCast(ListGrid.MainView, GridView).Columns("CodStile"), True)
            ListGrid.GridView2.FormatConditions.Add(styleFormex)
        Next

        ' Viewer users lose the modify command on the accounts page.
        If AppEnv.EnvUser.UserGroup = AppObject.UserGroup.ViewerUtente Then
            DisableCommandBar(0, AppWindows.MultiplePageForm.BarCommand.BtModifica)
        End If
        ' The modify command is also removed in the consolidated application when the application
        ' type differs and the entity is not local.
        If AppEnv.CodiceApplicazione = AppObject.EnvCodApp.APP_CONSOLIDATO AndAlso AppEnv.TipoApplicazione <> AppObject.EnvTypeApp.APP_CONSOLIDATO AndAlso Not EntitaLocale Then
            DisableCommandBar(0, AppWindows.MultiplePageForm.BarCommand.BtModifica)
        End If

        'imposta le intestazioni delle colonne della griglia
        ListGrid.ColumnCaptionList = ResourceMgr.GetObject("ColCaption")

        ' aggiunge il menu contestuale alla griglia
        ListGrid.ViewContextMenu = ContextMenu1

        ' Growing the height by one pixel and shrinking it back makes the form lay out and redraw
        ' its controls.
        Me.Height += 1 'forza correzione grafica
        Me.Height -= 1
    End Sub

#End Region


#Region " Fields functionality "

    ''' <summary>
    ''' Validates the account type and fills the key fields of a new row before saving. Setting
    ''' Cancel does not end the method, so the key filling below still runs.
    ''' </summary>
    Private Sub StruttureRighe_BeforeUpdate(ByRef Cancel As Boolean) Handles Me.BeforeUpdate
        ' *** AGGIUNTO PER IL FATTO CHE ...
        Dim intTmp As Integer

        ' ... SE L'UTENTE CAMBIA IL TIPO DI CONTO ...
        If Not DatiSottoConto.Visible OrElse TipoConto.Text = STipoConto.Text Then intTmp = 0 Else intTmp = 1
        ' ... VIENE INTERROTTO IL SALVATAGGIO DEL CONTO
        If intTmp Then
            MsgBox("Attenzione, tipo conto diverso da quello del conto.", MsgBoxStyle.Critical)
            Cancel = True
        End If

        ' *** AGGIUNTO PER IL FATTO CHE ...
        If DatiConto.Visible AndAlso StruttConti("Codice") Is DBNull.Value Then intTmp = 1 Else intTmp = 0
        ' ...CONTO AGGIUNGE CONTO, SEMBRA PERO' CHE PUO' ARRIVARE LE VALORIZZAZIONI PER LE PK,NULL, PER CUI SE VALORIZZATI NON FA NIENTE.
        If intTmp Then
            StruttConti.Item("Codice") = CodiceStruttura
            StruttConti.Item("SottoConto") = "000"
            StruttConti.Item("CodTraduzione") = CodTraduzione
        End If

        ' *** AGGIUNTO PER IL FATTO CHE ...
        If DatiSottoConto.Visible AndAlso StruttSottoConti("Codice") Is DBNull.Value Then intTmp = 1 Else intTmp = 0
        ' ...CONTO AGGIUNGE SOTTO-CONTO, SEMBRA PERO' CHE PUO' ARRIVARE GIA' VALORIZZATO PER LE PK ADIRITTURA COL NULLLA SU CONTO, 
        ' CHIAMO CODICE E CODTRADUZ E FACCIO SEGUITO, GIUNTI A CONTO CHIAMO ANCHE QUELLO...
        If intTmp Then
            StruttSottoConti.Item("Codice") = CodiceStruttura
            StruttSottoConti.Item("Conto") = StruttConti.Item("Conto")
            StruttSottoConti.Item("CodTraduzione") = CodTraduzione
        End If

    End Sub

#End Region

#Region " Update to DB "
    ''' <summary>
    ''' Runs before a data-entry command is executed; in modify mode the list grid is released from
    ''' the lock set while editing.
    ''' </summary>
    Private Sub StruttureRighe_BeforeExecDataEntryCommand() Handles Me.BeforeExecDataEntryCommand
        If DataEntryStatus = AppWindows.MultiplePageForm.Operation.MODIFY_RECORD Then
            ' Libera dal lock il DataGrid
            UnlockGrid()      ' Libera la Lista dal lock
        End If
        ' With "use defaults" checked, a new record starts from the current account and
        ' sub-account. The field values of both current rows become the DefaultValues for the next
        ' insert, which needs both current rows. Codice and CodTraduzione are not copied because
        ' BeforeUpdate sets them.
        If OperationSelected = AppWindows.MultiplePageForm.Operation.NEW_RECORD And UsaPredef.Checked And Not StruttConti.GetCurrentRow Is Nothing And Not StruttSottoConti.GetCurrentRow Is Nothing Then
            StruttConti.DefaultValues("Conto") = StruttConti.Item("Conto")
            StruttConti.DefaultValues("Sottoconto") = StruttConti.Item("Sottoconto")
            StruttConti.DefaultValues("TipoConto") = StruttConti.Item("TipoConto")
            StruttConti.DefaultValues("Categoria") = StruttConti.Item("Categoria")
            StruttConti.DefaultValues("Parametro") = StruttConti.Item("Parametro")
            StruttConti.DefaultValues("Escludi") = StruttConti.Item("Escludi")
            StruttConti.DefaultValues("Rettifiche") = StruttConti.Item("Rettifiche")
            StruttConti.DefaultValues("Somma") = StruttConti.Item("Somma")
            StruttConti.DefaultValues("CodStile") = StruttConti.Item("CodStile")
            StruttConti.DefaultValues("ContoEsterno") = StruttConti.Item("ContoEsterno")
            StruttConti.DefaultValues("Decimali") = StruttConti.Item("Decimali")
            StruttConti.DefaultValues("DecimaliSD") = StruttConti.Item("DecimaliSD")
            StruttConti.DefaultValues("ColonnaStampa") = StruttConti.Item("ColonnaStampa")
            StruttConti.DefaultValues("GruppoStampa") = StruttConti.Item("GruppoStampa")
            StruttConti.DefaultValues("VediInConsolid") = StruttConti.Item("VediInConsolid")
            StruttSottoConti.DefaultValues("Conto") = StruttSottoConti.Item("Conto")
            StruttSottoConti.DefaultValues("Sottoconto") = StruttSottoConti.Item("Sottoconto")
            StruttSottoConti.DefaultValues("TipoConto") = StruttSottoConti.Item("TipoConto")
            StruttSottoConti.DefaultValues("Categoria") = StruttSottoConti.Item("Categoria")
            StruttSottoConti.DefaultValues("Parametro") = StruttSottoConti.Item("Parametro")
            StruttSottoConti.DefaultValues("Escludi") = StruttSottoConti.Item("Escludi")
            StruttSottoConti.DefaultValues("Rettifiche") = StruttSottoConti.Item("Rettifiche")
            StruttSottoConti.DefaultValues("Somma") = StruttSottoConti.Item("Somma")
            StruttSottoConti.DefaultValues("CodStile") = StruttSottoConti.Item("CodStile")
            StruttSottoConti.DefaultValues("ContoEsterno") = StruttSottoConti.Item("ContoEsterno")
            StruttSottoConti.DefaultValues("Decimali") = StruttSottoConti.Item("Decimali")
            StruttSottoConti.DefaultValues("DecimaliSD") = StruttSottoConti.Item("DecimaliSD")
            StruttSottoConti.DefaultValues("ColonnaStampa") = StruttSottoConti.Item("ColonnaStampa")
            StruttSottoConti.DefaultValues("GruppoStampa") = StruttSottoConti.Item("GruppoStampa")
            StruttSottoConti.DefaultValues("VediInConsolid") = StruttSottoConti.Item("VediInConsolid")
        End If
    End Sub

#End Region

#Region " Categoria Event handlers "

    ' Gestisce il cambio della Categoria
    ' Aggiorna la tendina delle Quadrature in corrispondenza della categoria scelta
    Private Sub Categoria_CloseUp(ByVal sender As Object, ByVal e As CloseUpEventArgs) Handles Categoria.CloseUp
        ' The chosen category fills the "?" in the filter, and GetTable reloads the balancing list
        ' for the account lookup only.
        ElencoQuadratura.Param(0) = Categoria.EditValue
        ElencoQuadratura.GetTable()
        ' Rebuilding the columns resets the lookup settings, so the display field (its name read
        ' from resources), the CodiceDb key and the hidden columns are applied again after it.
        Quadratura.Properties.PopulateColumns()
        Quadratura.Properties.LookUpData.DisplayField = ResourceMgr.GetObject("LckUp_Descrizione")
        Quadratura.Properties.LookUpData.KeyField = "CodiceDb"
        Quadratura.Properties.LookUpData.ListFields("Tipo").Visible = False
        Quadratura.Properties.LookUpData.ListFields("CodiceDb").Visible = False
    End Sub

#End Region

End Class
End Namespace
