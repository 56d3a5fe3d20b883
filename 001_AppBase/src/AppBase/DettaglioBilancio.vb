' Shows one balance as an editable grid of accounts (master) with their subaccounts (detail),
' joined on Conto through the relation "Conti_Sottoconti", and opens the related tools from the
' toolbar and menus. The caller sets the public fields before the form loads, because the Load
' handler builds the two data objects from them and binds the grid. The toolbar buttons it adds
' are routed through one CustomButtonClick handler, which passes the form's fields and the same
' RigheConti/RigheSottoConti objects on to the child windows and calculators. Overridable hooks
' let derived forms change the layout dialog, the aggregated detail and intercompany handling.
Option Strict Off
Option Explicit On
Imports System.Globalization
Imports AppDb
Imports AppObject
Imports AppDBBaseClass
Imports AppComponents
Imports AppWindows
Imports DorleMex.Utils

Namespace AppBase
    Partial Public Class DettaglioBilancio
        Inherits AppWindows.MultiplePageForm

        Sub New(ByRef Language As String)
            MyBase.New(Language)
            If Language IsNot Nothing Then
                Try
                    ' The culture is set before InitializeComponent, so the resources loaded by
                    ' the designer code and ResourceMgr use the chosen UI language.
                    System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(Language)
                Catch
                    ' An unknown culture name makes CultureInfo throw; the thread keeps its
                    ' current UI culture and only this message is shown.
                    MessageBox.Show("The language you have selected is not avaiable!" & vbCrLf & "The application will use the default language", "Application message", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call

        End Sub

        ''' <summary>
        ''' Master rows (accounts); this object is built with RigheSottoConti passed in, so the
        ''' subaccount object has to exist first.
        ''' </summary>
        Protected RigheConti As DEBilanciConti
        ''' <summary>
        ''' Detail rows (subaccounts) for the same BilancioID and CodiceTraduzione.
        ''' </summary>
        Protected RigheSottoConti As DEBilanciSottoconti
        Private Stili As AppDBBaseClass.Stili
        ''' <summary>
        ''' Declared WithEvents so ValidatingEditor is handled; MyDetailView reassigns it on each
        ''' expand, which moves the handler to the most recently expanded detail view.
        ''' </summary>
        Private WithEvents wGridView As DevExpress.XtraGrid.Views.Grid.GridView
        ''' <summary>
        ''' Set once in Load to the master view so its ValidatingEditor is handled.
        ''' </summary>
        Private WithEvents wMasterView As DevExpress.XtraGrid.Views.Grid.GridView
        ''' <summary>
        ''' Only used as the loop variable over the style rows in Load.
        ''' </summary>
        Private wrow As DataRow
        ''' <summary>
        ''' Set by RowChanged; chooses whether the aggregated detail reads the account row or the
        ''' subaccount row.
        ''' </summary>
        Private IsConto As Boolean
        ''' <summary>
        ''' Kept so a second click reuses the open window while it has not been disposed.
        ''' </summary>
        Private frmIntercompany As Intercompany
        ''' <summary>
        ''' WithEvents so the preview's AnteprimaButtonClick reaches this form; a new instance is
        ''' created on each aggregated-detail click.
        ''' </summary>
        Private WithEvents frmPreview As AppWindows.PreviewForm
        ''' <summary>
        ''' Kept after the preview is built because the report button reads its data table.
        ''' </summary>
        Private Dettaglio As DettaglioAggregato
        Private frmDettaglioCambioStorico As DettaglioCambioStorico
        ''' <summary>
        ''' Built in the aggregated-detail branch; used as the preview title and as the DescConto
        ''' report parameter.
        ''' </summary>
        Private strConto As String
        Protected btnQuadratura As ToolBarButton
        Protected btnPercentuale As ToolBarButton
        ''' <summary>
        ''' Stays Nothing unless OrigineBilancio is 1.
        ''' </summary>
        Protected btnDettaglioAggregato As ToolBarButton
        Protected btnIntercompany As ToolBarButton
        ''' <summary>
        ''' Stays Nothing unless Ambito is 0.
        ''' </summary>
        Protected btnCambioStorico As ToolBarButton
        Protected btnStampe As System.Windows.Forms.ToolBarButton
        ''' <summary>
        ''' Public fields must be filled before Load runs, since Load reads AppEnv, BilancioID and
        ''' CodiceTraduzione to open the data.
        ''' </summary>
        Public AppEnv As AppObject.AppEnv
        Public PeriodoID As Integer
        Public BilancioID As Integer
        Public CodiceTraduzione As Integer
        Public OrigineBilancio As Integer
        Public StrutturaBilancioID As Integer
        Public Ambito As Integer

        ''' <summary>
        ''' The currency settings below are not used by this form itself; they are forwarded
        ''' unchanged to Quadratura before GeneraSD.
        ''' </summary>
        Public CodPrimaDivisa As String
        Public TipoArrotondamentoPD As TipoArrotondamento
        Public CifreDecimaliCPD As Integer = 0
        Public CifreDecimaliSCPD As Integer = 0
        Public CodSecondaDivisa As String
        Public TipoArrotondamentoSD As TipoArrotondamento
        Public CifreDecimaliCSD As Integer = 0
        Public CifreDecimaliSCSD As Integer = 0

        ''' <summary>
        ''' Number of optional decimals in the Percentuale format; for example 2 gives "#.##", so
        ''' 12.5 shows as "12.5".
        ''' </summary>
        Public DecimaliPerc As Integer = 0
        ''' <summary>
        ''' Preselected in the percentage dialog as the amount type.
        ''' </summary>
        Public DivisaPercRif As Analizzatore.TipiImporto
        ''' <summary>
        ''' Only passed on to the balancing layout dialog; the percentage calculation uses BILANCIO
        ''' directly.
        ''' </summary>
        Public CategoriaBilancio As AppObject.CategoriaBilancio = AppObject.CategoriaBilancio.BILANCIO
        ''' <summary>
        ''' When True, toolbar button 1 is disabled, and the flag is passed to the Intercompany
        ''' window.
        ''' </summary>
        Public BloccaBilancio As Boolean = False

        ''' <summary>
        ''' Printed in the parameters report under the "RagioneSociale" parameter slot.
        ''' </summary>
        Public DescBilancio As String
        ''' <summary>
        ''' Resource lookups follow the thread UI culture set in the constructor.
        ''' </summary>
        Dim ResourceMgr As New System.Resources.ResourceManager("AppBase._DettaglioBilancio", System.Reflection.Assembly.GetExecutingAssembly)

        Private Sub DettaglioBilancio_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Dim fm As DevExpress.XtraGrid.StyleFormatCondition

            CmdToolBar.Buttons(0).Visible = False ' First
            CmdToolBar.Buttons(2).Visible = False  ' Last
            ' Buttons appear in the order they are added, so the detail button, when present,
            ' comes before the separator.
            If OrigineBilancio = 1 Then btnDettaglioAggregato = AddToolBarButton(ToolBarButtonStyle.PushButton, "Dettaglio", ImageList3.Images(3))
            AddToolBarButton(ToolBarButtonStyle.Separator, "", Nothing)
            btnQuadratura = AddToolBarButton(ToolBarButtonStyle.PushButton, ResourceMgr.GetObject("btnQuadratura"), ImageList3.Images(0))
            btnPercentuale = AddToolBarButton(ToolBarButtonStyle.PushButton, ResourceMgr.GetObject("btnPercentuale"), ImageList3.Images(1))
            btnIntercompany = AddToolBarButton(ToolBarButtonStyle.PushButton, ResourceMgr.GetObject("btnIntercompany"), ImageList3.Images(2))
            ' The button is created and handled but not shown.
            btnIntercompany.Visible = False
            ' With Ambito 0, button 1 becomes a drop-down that opens ContextMenu1 and the
            ' historical-rate button is added; otherwise button 1 stays a plain push button.
            If Ambito = 0 Then
                btnCambioStorico = AddToolBarButton(ToolBarButtonStyle.PushButton, "Cambio Storico", ImageList3.Images(3))
                CmdToolBar.Buttons(1).Style = ToolBarButtonStyle.DropDownButton
                CmdToolBar.Buttons(1).DropDownMenu = Me.ContextMenu1
            Else
                CmdToolBar.Buttons(1).Style = ToolBarButtonStyle.PushButton
            End If
            ' The print button has no branch in CustomButtonClick; it only opens CMStampe.
            btnStampe = AddToolBarButton(ToolBarButtonStyle.DropDownButton, "Stampe", Me.ImageList2.Images(5))
            btnStampe.DropDownMenu = Me.CMStampe

            ' The designer runs Load without AppEnv, so the database setup is skipped in design
            ' mode.
            If Me.DesignMode Then
            Else
                RigheSottoConti = New DEBilanciSottoconti(AppEnv.EnvConnLocal.Conn, "SottoConti", BilancioID, CodiceTraduzione)
                RigheConti = New DEBilanciConti(AppEnv.EnvConnLocal.Conn, "Conti", BilancioID, CodiceTraduzione, RigheSottoConti)

                ' Styles come from the global connection, while the balance rows come from the
                ' local one.
                Stili = New AppDBBaseClass.Stili(AppEnv.EnvConnGlobal.Conn, "Stili")
                ' The table must be loaded before LoadStyles and before the format-condition loop
                ' read its rows.
                Stili.GetTable()
                ListGrid.LoadStyles(Stili)
                ' The binding steps below are repeated in the balancing branch after the tables
                ' are reloaded, and both copies must stay in step.
                DataSource = RigheConti
                HideListGridColumnList("BilancioID,Sottoconto,TipoConto,Parametro,Cambio,Decimali,DecimaliSD,Escludi,Rettifiche,Somma,CodStile,ContoEsterno,ColonnaStampa,GruppoStampa,CodTraduzione,Formula,ThereIsTrad,ThereIsFor,AppImporto,Scarto,RettificaImporto,RettificaImportoSD")
                MasterFieldsList = "Conto"
                DetailFieldsList = "Conto"
                DetailDataSource("Conti_Sottoconti", 1) = RigheSottoConti
                HideDetailListGridColumnList("BilancioID,Conto,TipoConto,Parametro,Decimali,DecimaliSD,Percentuale,Escludi,Rettifiche,Somma,CodStile,ContoEsterno,ColonnaStampa,GruppoStampa,CodTraduzione,Formula,ThereIsTrad,ThereIsFor,AppImporto,Scarto,RettificaImporto,RettificaImportoSD")
                ' The account code and the two amount columns of the master are locked; in the
                ' detail only Sottoconto is locked.
                LockGridColumnList = "Conto,Importo,ImportoSD"
                LockDetailGridColumnList = "Sottoconto"
                ListGrid.ColumnWidthList = "80,320,90,90,90"
                ' The second width list is for the detail level of the relation.
                ListGrid.ColumnWidthList(RelationName) = "80,320,80,80,80"
                ' Account totals are off in read mode; they are switched on when a modify
                ' operation starts and off again when the form returns to read mode.
                RigheConti.AttivaTotaleSuConto(False)

                ' Assigning the WithEvents field hooks wMasterView_ValidatingEditor to the master
                ' view.
                wMasterView = ListGrid.MasterView
                ListGrid.MasterView.Columns("Importo").FormatType = DevExpress.XtraGrid.Columns.FormatTypeEnum.Numeric
                ListGrid.MasterView.Columns("Importo").FormatString = AppEnv.FormatoValuta
                ListGrid.MasterView.Columns("ImportoSD").FormatType = DevExpress.XtraGrid.Columns.FormatTypeEnum.Numeric
                ListGrid.MasterView.Columns("ImportoSD").FormatString = AppEnv.FormatoValuta

                ListGrid.MasterView.Columns("Percentuale").FormatType = DevExpress.XtraGrid.Columns.FormatTypeEnum.Numeric
                ListGrid.MasterView.Columns("Percentuale").FormatString = "#." & "".PadRight(DecimaliPerc, "#")

                ListGrid.AutoRowHeight = True
                ListGrid.AutoRowHeight("MasterDetail") = True

                ' One format condition per style row: a row whose CodStile equals the style's
                ' Codice gets the appearance named by that code, applied to the whole row because
                ' the last argument is True.
                For Each wrow In Stili.GetDataTable.Rows
                    fm = New DevExpress.XtraGrid.StyleFormatCondition(DevExpress.XtraGrid.FormatConditionEnum.Equal, Nothing, wrow("Codice").ToString, wrow("Codice"), 0, CType(ListGrid.MainView, DevExpress.XtraGrid.Views.Grid.GridView).Columns("CodStile"), True)
                    ListGrid.GridView2.FormatConditions.Add(fm)
                Next

                ' MyDetailView sets captions and formats on each detail view when it is expanded.
                AddHandler ListGrid.ExpandingDetailView, AddressOf Me.MyDetailView

                'Altrimenti l'evento ExpandingDetailView non viene scatenato!
                'InUnaDataGridDiDettaglio non viene data per scontata la visualizzazione completa della testata!

                Me.Height = Me.Height + 1
                Me.Height = Me.Height - 1

                ' Captions are set after the column lists so that they cover the visible columns.
                ListGrid.ColumnCaptionList = ResourceMgr.GetObject("ColumnCaptionList")
                ' Button 1 is enabled only while the balance is not blocked.
                CmdToolBar.Buttons(1).Enabled = BloccaBilancio = False
            End If
        End Sub

        ''' <summary>
        ''' Runs on every detail expansion, so captions and formats are applied to each new detail
        ''' view; the caption keys carry the Caption_L1_ prefix for level 1.
        ''' </summary>
        Public Sub MyDetailView(ByVal e As DevExpress.XtraGrid.ViewOperationEventArgs)
            wGridView = CType(e.View, DevExpress.XtraGrid.Views.Grid.GridView)

            wGridView.Columns("Sottoconto").Caption = ResourceMgr.GetObject("Caption_L1_Sottoconto")
            wGridView.Columns("Descrizione").Caption = ResourceMgr.GetObject("Caption_L1_Descrizione")
            wGridView.Columns("Importo").Caption = ResourceMgr.GetObject("Caption_L1_Importo")
            wGridView.Columns("ImportoSD").Caption = ResourceMgr.GetObject("Caption_L1_ImportoSD")
            wGridView.Columns("Cambio").Caption = ResourceMgr.GetObject("Caption_L1_Cambio")

            wGridView.Columns("Importo").FormatType = DevExpress.XtraGrid.Columns.FormatTypeEnum.Numeric
            wGridView.Columns("Importo").FormatString = AppEnv.FormatoValuta
            wGridView.Columns("ImportoSD").FormatType = DevExpress.XtraGrid.Columns.FormatTypeEnum.Numeric
            wGridView.Columns("ImportoSD").FormatString = AppEnv.FormatoValuta

            wGridView.Columns("Percentuale").FormatType = DevExpress.XtraGrid.Columns.FormatTypeEnum.Numeric
            wGridView.Columns("Percentuale").FormatString = "#." & "".PadRight(DecimaliPerc, "#")

            wGridView.Columns("Cambio").FormatType = DevExpress.XtraGrid.Columns.FormatTypeEnum.Numeric
            ' Exchange rates show up to nine decimals with no padding zeros.
            wGridView.Columns("Cambio").FormatString = "#." & "".PadRight(9, "#")

        End Sub

        ''' <summary>
        ''' Before saving, a missing CodTraduzione on the current account and subaccount record is
        ''' filled with this form's CodiceTraduzione.
        ''' </summary>
        Private Sub DettaglioBilancio_BeforeUpdate(ByRef Cancel As Boolean) Handles Me.BeforeUpdate
            If RigheConti("CodTraduzione") Is DBNull.Value Then RigheConti("CodTraduzione") = CodiceTraduzione
            If RigheSottoConti("CodTraduzione") Is DBNull.Value Then RigheSottoConti("CodTraduzione") = CodiceTraduzione
        End Sub

        ''' <summary>
        ''' Checks two different properties: the grid is unlocked when the current status is modify,
        ''' and totals are enabled when the chosen operation is modify.
        ''' </summary>
        Private Sub DettaglioBilancio_BeforeExecDataEntryCommand() Handles Me.BeforeExecDataEntryCommand
            If DataEntryStatus = AppWindows.MultiplePageForm.Operation.MODIFY_RECORD Then UnlockGrid()
            If OperationSelected = AppWindows.MultiplePageForm.Operation.MODIFY_RECORD Then
                RigheConti.AttivaTotaleSuConto(True)
            End If
        End Sub
        ''' <summary>
        ''' Back in read mode, the grid is locked again and totals are turned off, undoing the steps
        ''' in BeforeExecDataEntryCommand.
        ''' </summary>
        Private Sub DettaglioBilancio_AfterExecDataEntryCommand() Handles Me.AfterExecDataEntryCommand
            If DataEntryStatus = AppWindows.MultiplePageForm.Operation.READ_RECORD Then
                LockGrid()

                RigheConti.AttivaTotaleSuConto(False)
            End If
        End Sub

        ''' <summary>
        ''' Finds the clicked button by reference; buttons that were never created are Nothing and
        ''' never match.
        ''' </summary>
        Protected Overridable Sub DettaglioBilancio_CustomButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles Me.CustomButtonClick
            If e.Button.Equals(btnIntercompany) Then
                ' Detail level 1 means a subaccount row has focus; the intercompany window needs
                ' its Conto and SottoConto.
                If ListGrid.FocusedView.DetailLevel = 1 Then
                    ' An open window is reused, but all properties below are set again from the
                    ' current subaccount row before Show.
                    If frmIntercompany Is Nothing OrElse frmIntercompany.IsDisposed Then frmIntercompany = New Intercompany Else frmIntercompany.Activate()
                    frmIntercompany.AppEnv = AppEnv
                    frmIntercompany.BilancioID = BilancioID
                    frmIntercompany.Conto = RigheSottoConti("Conto")
                    frmIntercompany.SottoConto = RigheSottoConti("SottoConto")
                    frmIntercompany.TipoConto = RigheSottoConti("TipoConto")
                    frmIntercompany.Escludi = RigheSottoConti("Escludi")
                    frmIntercompany.TotaleConto = RigheSottoConti("Importo")
                    frmIntercompany.TipoIntercompany = 0
                    frmIntercompany.BloccaBilancio = BloccaBilancio
                    frmIntercompany.MdiParent = Me.ParentForm
                    frmIntercompany.Show()
                Else
                    MsgBox(CStr(ResourceMgr.GetObject("ErrorMsg1")), MsgBoxStyle.Critical, "Application error")
                End If

            ElseIf e.Button.Equals(btnQuadratura) Then
                ' The same row-parameter object is given both to the balancing object and to the
                ' layout dialog.
                Dim oParametriRigheBilancio As ParametriRigheBilancio = New ParametriRigheBilancio(AppEnv.EnvConnLocal.Conn, "BilanciRighe_Paramatro", BilancioID)
                Dim oQuadratura As Quadratura = New Quadratura
                oQuadratura.AppEnv = AppEnv
                oQuadratura.PeriodoID = PeriodoID
                oQuadratura.BilancioID = BilancioID
                oQuadratura.CodTraduzione = CodiceTraduzione
                oQuadratura.StrutturaBilancioID = StrutturaBilancioID
                oQuadratura.RigheConti = RigheConti
                oQuadratura.RigheSottoConti = RigheSottoConti
                oQuadratura.ParametriRigheBilancio = oParametriRigheBilancio

                oQuadratura.CodPrimaDivisa = CodPrimaDivisa
                oQuadratura.TipoArrotondamentoPD = TipoArrotondamentoPD
                oQuadratura.CifreDecimaliCPD = CifreDecimaliCPD
                oQuadratura.CifreDecimaliSCPD = CifreDecimaliSCPD
                oQuadratura.CodSecondaDivisa = CodSecondaDivisa
                oQuadratura.TipoArrotondamentoSD = TipoArrotondamentoSD
                oQuadratura.CifreDecimaliCSD = CifreDecimaliCSD
                oQuadratura.CifreDecimaliSCSD = CifreDecimaliSCSD

                ' GeneraSD runs first, then the IntercompanySD hook, and only then is
                ' EsitoGeneraSD checked, so a derived form can act on the result before the grid
                ' is reloaded.
                oQuadratura.GeneraSD()

                Call Me.IntercompanySD(oQuadratura)

                ' When EsitoGeneraSD is 0, both tables are cleared and reloaded and the grid is
                ' bound again.
                If oQuadratura.EsitoGeneraSD = 0 Then
                    RigheSottoConti.GetDataTable.Reset()
                    ' The detail level defaults are removed so that DetailDataSource can register
                    ' "Conti_Sottoconti" again without a duplicate.
                    ListGrid.ListDataGrid.LevelDefaults.Remove("Conti_Sottoconti")

                    RigheConti.GetDataTable.Reset()
                    ' Accounts are reloaded before subaccounts, the same order in which the
                    ' objects were built.
                    RigheConti.GetTable()
                    RigheSottoConti.GetTable()

                    DataSource = RigheConti
                    HideListGridColumnList("BilancioID,Sottoconto,TipoConto,Parametro,Cambio,Decimali,DecimaliSD,Escludi,Rettifiche,Somma,CodStile,ContoEsterno,ColonnaStampa,GruppoStampa,CodTraduzione,Formula,ThereIsTrad,ThereIsFor,AppImporto,Scarto,RettificaImporto,RettificaImportoSD")
                    MasterFieldsList = "Conto"
                    DetailFieldsList = "Conto"
                    DetailDataSource("Conti_Sottoconti", 1) = RigheSottoConti
                    HideDetailListGridColumnList("BilancioID,Conto,TipoConto,Parametro,Decimali,DecimaliSD,Percentuale,Escludi,Rettifiche,Somma,CodStile,ContoEsterno,ColonnaStampa,GruppoStampa,CodTraduzione,Formula,ThereIsTrad,ThereIsFor,AppImporto,Scarto,RettificaImporto,RettificaImportoSD")
                    LockGridColumnList = "Conto,Importo,ImportoSD"
                    LockDetailGridColumnList = "Sottoconto"
                    ListGrid.ColumnWidthList = "80,320,90,90,90"
                    ListGrid.ColumnWidthList(RelationName) = "80,320,80,80,80"
                    CmdToolBar.Buttons(1).Enabled = BloccaBilancio = False
                End If

                ' The layout dialog starts from the first account.
                RigheConti.MoveToFirst()

                ' Overridable factory, so a derived form can supply its own layout dialog.
                Dim frm As QuadraturaLayout = CreateFormQuadraturaLayout()

                frm.RigheConti = RigheConti
                frm.RigheSottoConti = RigheSottoConti
                frm.ParametriRigheBilancio = oParametriRigheBilancio

                frm.CifreDecimaliCPD = CifreDecimaliCPD
                frm.CifreDecimaliCSD = CifreDecimaliCSD
                frm.CategoriaBilancio = CategoriaBilancio

                frm.ShowDialog()

                'DataTable Conti e SottoConti cambia la formattazione!
                ListGrid.GridView2.Columns("Importo").FormatType = DevExpress.XtraGrid.Columns.FormatTypeEnum.Numeric
                ListGrid.GridView2.Columns("Importo").FormatString = AppEnv.FormatoValuta
                ListGrid.GridView2.Columns("ImportoSD").FormatType = DevExpress.XtraGrid.Columns.FormatTypeEnum.Numeric
                ListGrid.GridView2.Columns("ImportoSD").FormatString = AppEnv.FormatoValuta

                ListGrid.GridView2.Columns("Percentuale").FormatType = DevExpress.XtraGrid.Columns.FormatTypeEnum.Numeric
                ListGrid.GridView2.Columns("Percentuale").FormatString = "#." & "".PadRight(DecimaliPerc, "#")

            ElseIf e.Button.Equals(btnPercentuale) Then

                ' The dialog is preset with the form's current decimals and amount type.
                Dim frm As ParametriPercentuale = New ParametriPercentuale(AppEnv.EnvLanguage)
                frm.Decimali = DecimaliPerc
                frm.TipoImporto = DivisaPercRif

                If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    ' The chosen values are used only for this calculation; DecimaliPerc and
                    ' DivisaPercRif keep their values, so the column format does not change.
                    Dim bp As BilancioPercentuale = New BilancioPercentuale(BilancioID, AppObject.CategoriaBilancio.BILANCIO, frm.TipoImporto, frm.Decimali, AppEnv)
                    bp.RigheConti = RigheConti
                    bp.CalcolaPercentuale()
                End If

            ElseIf e.Button.Equals(btnDettaglioAggregato) Then
                frmPreview = New AppWindows.PreviewForm
                Dettaglio = New DettaglioAggregato(AppEnv, BilancioID)
                ' An account row is shown with subaccount "000"; for example Conto "100" with
                ' Descrizione "Cash" gives the title "Conto 100 000 Cash".
                If IsConto Then
                    Dettaglio.Conto = RigheConti("Conto")
                    Dettaglio.Sottoconto = "000"
                    strConto = Microsoft.VisualBasic.Trim(RigheConti("Conto")) & " 000 " & Microsoft.VisualBasic.Trim(RigheConti("Descrizione"))
                Else
                    Dettaglio.Conto = RigheSottoConti("Conto")
                    Dettaglio.Sottoconto = RigheSottoConti("SottoConto")
                    strConto = Microsoft.VisualBasic.Trim(RigheSottoConti("Conto")) & " " & Microsoft.VisualBasic.Trim(RigheSottoConti("SottoConto")) & " " & Microsoft.VisualBasic.Trim(RigheSottoConti("Descrizione"))
                End If

                ' The hook runs before ViewDef reads Dettaglio.Dettaglio, so its settings decide
                ' the data that is shown.
                SetDettaglioAggregato(Dettaglio)

                frmPreview.ViewDef(Dettaglio.Dettaglio)
                frmPreview.SetTitolo = "Dettaglio"
                frmPreview.Text = "Conto " & strConto
                ' Button2 is hidden and the preview button takes its place, anchored bottom-right
                ' so it stays there when the form is resized.
                frmPreview.Button2.Visible = False
                frmPreview.AnteprimaButton.Left = frmPreview.Button2.Left
                frmPreview.AnteprimaButton.Anchor = AnchorStyles.Right Or AnchorStyles.Bottom
                frmPreview.AnteprimaButton.Visible = True

                frmPreview.Width = 700
                frmPreview.Height = 500
                ' Runs after the size is set and before the column settings below, which expect
                ' the "Escluso", "Fattore", "DescBilancio" and "DescPeriodo" columns to exist.
                SetDettaglioAggregatoForm(frmPreview)

                ' The Escluso column is edited as an editable two-state checkbox holding
                ' True/False, and null values show as unchecked.
                frmPreview.ZoomGrid.RepositoryItemCheckEdit1.Properties.ReadOnly = False
                frmPreview.ZoomGrid.RepositoryItemCheckEdit1.Properties.ValueChecked = True
                frmPreview.ZoomGrid.RepositoryItemCheckEdit1.Properties.ValueUnchecked = False
                frmPreview.ZoomGrid.RepositoryItemCheckEdit1.Properties.AllowGrayed = False
                frmPreview.ZoomGrid.RepositoryItemCheckEdit1.Properties.CheckStyle = DorleMex.XtraEditors.Controls.CheckStyles.Standard
                frmPreview.ZoomGrid.RepositoryItemCheckEdit1.Properties.NullStyle = DorleMex.XtraEditors.Controls.StyleIndeterminate.Unchecked

                frmPreview.ZoomGrid.GridView2.Columns("Escluso").ColumnEdit = frmPreview.ZoomGrid.RepositoryItemCheckEdit1

                frmPreview.ZoomGrid.GridView2.Columns("Importo").FormatType = DevExpress.XtraGrid.Columns.FormatTypeEnum.Numeric
                frmPreview.ZoomGrid.GridView2.Columns("Importo").FormatString = AppEnv.FormatoValuta
                frmPreview.ZoomGrid.GridView2.Columns("Fattore").FormatType = DevExpress.XtraGrid.Columns.FormatTypeEnum.Numeric
                frmPreview.ZoomGrid.GridView2.Columns("Fattore").FormatString = "#,##0.###"

                frmPreview.ZoomGrid.GridView2.Columns("DescBilancio").Caption = "Descrizione"
                frmPreview.ZoomGrid.GridView2.Columns("DescPeriodo").Caption = "Periodo"
                frmPreview.ZoomGrid.GridView2.Columns("Escluso").Caption = "Filtro"

                frmPreview.ZoomGrid.GridView2.Columns("DescBilancio").Width = 120
                frmPreview.ZoomGrid.GridView2.Columns("DescPeriodo").Width = 90
                frmPreview.ZoomGrid.GridView2.Columns("Importo").Width = 70
                frmPreview.ZoomGrid.GridView2.Columns("Fattore").Width = 70
                frmPreview.ZoomGrid.GridView2.Columns("Escluso").Width = 50

                frmPreview.ShowDialog()

            ElseIf e.Button.Equals(btnCambioStorico) Then
                ' Reused while open, like the intercompany window; PeriodoID, structure,
                ' translation and both currency codes are set again on each click.
                If frmDettaglioCambioStorico Is Nothing OrElse frmDettaglioCambioStorico.IsDisposed Then frmDettaglioCambioStorico = New DettaglioCambioStorico Else frmDettaglioCambioStorico.Activate()
                frmDettaglioCambioStorico.AppEnv = AppEnv
                frmDettaglioCambioStorico.PeriodoID = PeriodoID
                frmDettaglioCambioStorico.CodStruttura = StrutturaBilancioID
                frmDettaglioCambioStorico.CodTraduzione = CodiceTraduzione
                frmDettaglioCambioStorico.CodPrimaDivisa = CodPrimaDivisa
                frmDettaglioCambioStorico.CodSecondaDivisa = CodSecondaDivisa
                frmDettaglioCambioStorico.RigheSottoConti = RigheSottoConti
                frmDettaglioCambioStorico.MdiParent = Me.ParentForm
                frmDettaglioCambioStorico.Show()
            End If

        End Sub
        ''' <summary>
        ''' Empty in this class; called between GeneraSD and the EsitoGeneraSD check.
        ''' </summary>
        Protected Overridable Sub IntercompanySD(ByRef Quadratura As Quadratura)

        End Sub
        Protected Overridable Function CreateFormQuadraturaLayout() As QuadraturaLayout
            Return New QuadraturaLayout
        End Function
        ''' <summary>
        ''' Base behavior calls SetDettaglio(False, False); the caller ignores the return value.
        ''' </summary>
        Protected Overridable Function SetDettaglioAggregato(ByRef Dettaglio As DettaglioAggregato)
            Dettaglio.SetDettaglio(False, False)
        End Function
        ''' <summary>
        ''' Base list of visible preview columns; a derived form can change it.
        ''' </summary>
        Protected Overridable Sub SetDettaglioAggregatoForm(ByRef Form As AppWindows.PreviewForm)
            Form.VisibleColumnList = "DescBilancio,DescPeriodo,Importo,Fattore,Escluso"
        End Sub

        ''' <summary>
        ''' The value is later read by the aggregated-detail branch to decide between the account
        ''' row and the subaccount row.
        ''' </summary>
        Private Sub DettaglioBilancio_RowChanged(ByRef sender As Object, ByVal rowtype As AppWindows.MultiplePageForm.RowType) Handles Me.RowChanged
            ' Any row type other than CHILD counts as an account. Before the first RowChanged,
            ' IsConto is False.
            IsConto = rowtype <> AppWindows.MultiplePageForm.RowType.CHILD
        End Sub

        ''' <summary>
        ''' Prints the aggregated detail shown in the last preview, with the company name and
        ''' strConto as report parameters; the report file is read from the Report folder under the
        ''' startup path.
        ''' </summary>
        Private Sub frmPreview_AnteprimaButtonClick() Handles frmPreview.AnteprimaButtonClick
            Dim arFormulaDESC As ArrayList = New ArrayList
            arFormulaDESC.Add(New ValueDescriptionItem(AppEnv.EnvAziende.RagioneSociale, "RagioneSociale"))
            arFormulaDESC.Add(New ValueDescriptionItem(strConto, "DescConto"))
            Dim rpt As frmReportView = New frmReportView
            rpt.rptPath = Application.StartupPath & "\Report"
            rpt.rptName = "rptDettaglioConto.rpt"
            rpt.rptTable = Dettaglio.GetDataTable
            rpt.rptParameters = arFormulaDESC
            rpt.ShowDialog()
        End Sub
        ''' <summary>
        ''' In a detail view, an empty or null entry in Cambio, Importo or ImportoSD is replaced
        ''' with "0" before validation; concatenating with "" turns a null into an empty string.
        ''' </summary>
        Private Sub wGridView_ValidatingEditor(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.ValidatingEditorEventArgs) Handles wGridView.ValidatingEditor
            Dim gridColumn As DevExpress.XtraGrid.Columns.GridColumn
            gridColumn = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView).FocusedColumn

            If e.Value & "" = "" And (gridColumn.FieldName = "Cambio" Or gridColumn.FieldName = "Importo" Or gridColumn.FieldName = "ImportoSD") Then
                e.Value = "0"
            End If

        End Sub

        ''' <summary>
        ''' In the master view only Percentuale gets the same empty-to-"0" replacement.
        ''' </summary>
        Private Sub wMasterView_ValidatingEditor(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.ValidatingEditorEventArgs) Handles wMasterView.ValidatingEditor
            Dim gridColumn As DevExpress.XtraGrid.Columns.GridColumn
            gridColumn = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView).FocusedColumn

            If e.Value & "" = "" And gridColumn.FieldName = "Percentuale" Then
                e.Value = "0"
            End If

        End Sub

        ''' <summary>
        ''' Opens a new account-changes window each time, for the current account with its code
        ''' trimmed.
        ''' </summary>
        Private Sub MenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
            Dim OVariazioniConto As VariazioniConto
            OVariazioniConto = New VariazioniConto
            OVariazioniConto.AppEnv = AppEnv
            OVariazioniConto.BilancioID = BilancioID
            OVariazioniConto.CodTraduzione = CodiceTraduzione
            OVariazioniConto.Conto = Microsoft.VisualBasic.Trim(RigheConti("Conto"))
            OVariazioniConto.MdiParent = Me.ParentForm
            OVariazioniConto.Show()
        End Sub

        Private Sub MenuItem2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
            'Stampa dei parametri del bilancio
            'Visualizzazione report

            Dim arFormulaDESC As New ArrayList
            ' The report's "RagioneSociale" parameter receives the balance description, not the
            ' company name.
            arFormulaDESC.Add(New ValueDescriptionItem("Bilancio: " & DescBilancio, "RagioneSociale"))

            ' The wait cursor covers only the data load and is reset before the report window
            ' opens.
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Dim DESParametriVociContoBilancio As ParametriVociContoBilancio = New ParametriVociContoBilancio(AppEnv.EnvConnGlobal.Conn, AppEnv.EnvConnLocal.Conn, "rptParametriVociContoBilancio", BilancioID, CodiceTraduzione, False)
            DESParametriVociContoBilancio.GetTable()
            System.Windows.Forms.Cursor.Current = Cursors.Default

            Dim rpt As frmReportView = New frmReportView
            rpt.rptPath = Application.StartupPath & "\Report"
            rpt.rptName = "rptParametriVociContoBilancio.rpt"
            ' The report is fed from GetIntTable, not from GetDataTable.
            rpt.rptTable = DESParametriVociContoBilancio.GetIntTable
            rpt.rptParameters = arFormulaDESC
            rpt.ShowDialog()

        End Sub

    End Class

End Namespace
