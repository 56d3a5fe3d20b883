' Shows an adjusted balance sheet as a master/detail grid, with account rows from RigheConti as
' the master and sub-account rows from RigheSottoConti as the detail, linked on the "Conto" field.
' Callers set the public fields before the form loads, because the Load handler reads AppEnv,
' BilancioID, CodiceTraduzione, Ambito and DecimaliPerc to build the toolbar, the data objects,
' the styles and the column layout. As the user moves between rows, CheckRowType records in
' Dettaglio whether the focused row is at the detail level. The toolbar handler reads that flag to
' choose which data source's current row filters the adjustments list. The overridable members let
' subclasses add intercompany handling and supply their own balancing form, while the print menu
' opens a report built from the same balance and translation code.
Imports AppComponents
Imports AppDb
Imports AppDBBaseClass
Imports System.Windows.Forms
Imports DorleMex.XtraEditors

Namespace AppBase
Public Class DettaglioRettificato
    Inherits AppWindows.MultiplePageForm

    ''' <summary>
    ''' Master data source, built in Load. Its current row's "Conto" filters the adjustments list
    ''' when a master row is focused, and the percentage calculation and the balancing form receive
    ''' it as a whole.
    ''' </summary>
    Protected RigheConti As DEBilanciRigheRettificate
    ''' <summary>
    ''' Detail data source. Its current row supplies Conto, Sottoconto and the other values to the
    ''' intercompany form and the adjustments filter, and the historical exchange form receives the
    ''' whole object.
    ''' </summary>
    Protected RigheSottoConti As DEBilanciRigheRettificate
    ''' <summary>
    ''' CheckRowType sets this on every row change. True means the focused row belongs to a detail
    ''' view, so the adjustments query filters on account plus sub-account instead of account only.
    ''' </summary>
    Protected Dettaglio As Boolean = False
    ''' <summary>
    ''' Kept between clicks so one window is reused. A new one is built only when none exists yet or
    ''' the previous one has been disposed.
    ''' </summary>
    Private frmDettaglioCambioStorico As DettaglioCambioStorico

    Private Stili As AppDBBaseClass.Stili

    ''' <summary>
    ''' Points to the most recent adjustments window. Each click on the adjustments button replaces
    ''' it with a new, non-modal instance.
    ''' </summary>
    Private WithEvents currZoom As AppWindows.ZoomForm
    ''' <summary>
    ''' Built once in Load. Its CreateRepositoryItem result is used as the editor of the BilancioID1
    ''' column in the master view and in every expanded detail view.
    ''' </summary>
    Private pi As DorleMex.XtraEditors.Persistent.PersistentPickImage
    ''' <summary>
    ''' Rebuilt on each adjustments click and then copied into that zoom grid's group summary.
    ''' </summary>
    Private gsiDisplaySummary As DevExpress.XtraGrid.GridSummaryItems

#Region " Proprieta' Esposte "
    ''' <summary>
    ''' The caller sets these values before the form is shown. The ones Load reads shape the grid
    ''' only once, while the button handlers read the others at click time.
    ''' </summary>
    Public CodPrimaDivisa As String
    Public TipoArrotondamentoPD As AppObject.TipoArrotondamento
    Public CifreDecimaliCPD As Integer = 0
    Public CifreDecimaliSCPD As Integer = 0
    ''' <summary>
    ''' Number of optional decimal digits in the Percentuale column format: 2 gives "#.##" and 0
    ''' gives "#.".
    ''' </summary>
    Public DecimaliPerc As Integer = 0
    Public CodSecondaDivisa As String
    Public TipoArrotondamentoSD As AppObject.TipoArrotondamento
    Public CifreDecimaliCSD As Integer = 0
    Public CifreDecimaliSCSD As Integer = 0
    Public AppEnv As AppObject.AppEnv
    Public PeriodoID As Integer
    Public BilancioID As Integer
    Public CodiceTraduzione As Integer
    Public CifreDecimaliP As Integer = 0
    Public DivisaPercRif As AppObject.Analizzatore.TipiImporto
    ''' <summary>
    ''' Passed only to the balancing form; the percentage calculation always uses
    ''' BILANCIO_RETTIFICATO, whatever this field holds.
    ''' </summary>
    Public CategoriaBilancio As AppObject.CategoriaBilancio = AppObject.CategoriaBilancio.BILANCIO_RETTIFICATO
    ''' <summary>
    ''' Forwarded to the intercompany form.
    ''' </summary>
    Public BloccaBilancio As Boolean = False
#End Region

#Region " Friend Properties "
    ''' <summary>
    ''' Passed as CodStruttura to the historical exchange form.
    ''' </summary>
    Public StrutturaBilancioID As Integer
    ''' <summary>
    ''' The "Cambio Storico" button is created only when this is 0. Otherwise btnCambioStorico stays
    ''' Nothing and that branch of the click handler never matches.
    ''' </summary>
    Public Ambito As Integer
    ''' <summary>
    ''' Printed in the report header as "Bilancio: " followed by this text.
    ''' </summary>
    Public DescBilancio As String
#End Region

#Region " Componenti grafici Aggiunti "
    ''' <summary>
    ''' Created in Load and compared by reference in CustomButtonClick to tell which button was
    ''' pressed.
    ''' </summary>
    Protected btnRettifiche As ToolBarButton
    Protected btnPercentuale As ToolBarButton
    Protected btnQuadratura As ToolBarButton
    Protected btnIntercompany As ToolBarButton
    Protected btnCambioStorico As ToolBarButton
    Protected btnStampe As System.Windows.Forms.ToolBarButton
#End Region

    ''' <summary>
    ''' Loop variable reused by Load while it walks the style rows.
    ''' </summary>
    Private wrow As System.Data.DataRow
    ''' <summary>
    ''' Localized captions and button texts are read from here, so they follow the UI culture the
    ''' constructor sets.
    ''' </summary>
    Private ResourceMgr As System.Resources.ResourceManager = New System.Resources.ResourceManager("AppBase._DettaglioRettificato", System.Reflection.Assembly.GetExecutingAssembly())

    ''' <summary>
    ''' The culture is switched before InitializeComponent so that designer resources load in the
    ''' chosen language. If the culture name is not recognized, the code shows a message and keeps
    ''' the default culture.
    ''' </summary>
    Public Sub New(ByRef Language As String)

        MyBase.New(Language)

        If Not Language Is Nothing Then
            Try
                System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(Language)
            Catch ex As Exception
                MessageBox.Show("The language you have selected is not avaiable!" & vbCrLf & "The application will use the default language", "Application message", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            End Try
        End If

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

    End Sub

    Private Sub DettaglioRettificato_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Hides the first three buttons of the base toolbar. This runs before the design-mode
        ' exit, so they stay hidden in the designer as well.
        Me.CmdToolBar.Buttons(0).Visible = False
        Me.CmdToolBar.Buttons(1).Visible = False
        Me.CmdToolBar.Buttons(2).Visible = False

        If Me.DesignMode Then Exit Sub

        ' Button order here sets their order on the toolbar. Rettifiche and Intercompany share
        ' image index 2, and the intercompany button is hidden right after it is created.
        btnQuadratura = Me.AddToolBarButton(ToolBarButtonStyle.PushButton, ResourceMgr.GetObject("btnQuadratura"), ImageList3.Images(0))
        btnPercentuale = Me.AddToolBarButton(ToolBarButtonStyle.PushButton, ResourceMgr.GetObject("btnPercentuale"), ImageList3.Images(1))
        btnRettifiche = Me.AddToolBarButton(ToolBarButtonStyle.PushButton, ResourceMgr.GetObject("btnRettifiche"), ImageList3.Images(2))
        btnIntercompany = Me.AddToolBarButton(ToolBarButtonStyle.PushButton, ResourceMgr.GetObject("btnIntercompany"), ImageList3.Images(2))
        btnIntercompany.Visible = False
        If Ambito = 0 Then
            btnCambioStorico = Me.AddToolBarButton(ToolBarButtonStyle.PushButton, "Cambio Storico", ImageList3.Images(3))
        End If

        btnStampe = Me.AddToolBarButton(ToolBarButtonStyle.DropDownButton, "Stampe", ImageList4.Images(5))
        btnStampe.DropDownMenu = CMStampe

        ' Both row sets use the local connection with the same BilancioID and CodiceTraduzione and
        ' differ only in detail level, sub-account or account.
        RigheSottoConti = New DEBilanciRigheRettificate(AppEnv.EnvConnLocal.Conn, "SottoConti", BilancioID, CodiceTraduzione, DEBilanciRigheRettificate.TipoDettaglio.SottoConto)
        RigheConti = New DEBilanciRigheRettificate(AppEnv.EnvConnLocal.Conn, "Conti", BilancioID, CodiceTraduzione, DEBilanciRigheRettificate.TipoDettaglio.Conto)

        ' Carico gli stili
        Stili = New AppDBBaseClass.Stili(AppEnv.EnvConnGlobal.Conn, "Stili")
        ' Styles come from the global connection. The same table drives both the grid's style list
        ' and the per-row format conditions below.
        Stili.GetTable()
        ListGrid.LoadStyles(Stili)

        ' The master data source is bound before the column names below are hidden, locked or
        ' sized.
        DataSource = RigheConti

        ' Nascondo Colonne Non importanti
        HideListGridColumnList("BilancioID,Sottoconto,TipoConto,Parametro,Cambio,Decimali,DecimaliSD,Escludi,Rettifiche,Somma,CodStile,ContoEsterno,ColonnaStampa,GruppoStampa,CodTraduzione,RettificaImporto,RettificaImportoSD")

        ' Imposto Master|Detail
        MasterFieldsList = "Conto"
        ' The detail rows are linked to master rows by equal "Conto" values.
        DetailFieldsList = "Conto"

        ' Definisco DetailDataSource
        DetailDataSource = RigheSottoConti

        ' Definisco le colonne da nascondere
        HideDetailListGridColumnList("BilancioID,Conto,TipoConto,Parametro,Decimali,DecimaliSD,Escludi,Rettifiche,Somma,CodStile,ContoEsterno,ColonnaStampa,GruppoStampa,CodTraduzione")

        ' Definisco Bloccaggio Numeri Campo
        Me.LockGridColumnList = "Conto,Importo,ImportoSD"
        ' Locks the listed columns in the master and detail views.
        Me.LockDetailGridColumnList = "Sottoconto"

        ' Definizione ColumnWidth
        ListGrid.ColumnWidthList = "80,300,120,100,100,100"
        ' The detail level, addressed by RelationName, gets its own seven widths, separate from
        ' the master's six.
        ListGrid.ColumnWidthList(RelationName) = "75,300,70,70,70,100,100"

        ' Definisco le Immagni
        pi = New DorleMex.XtraEditors.Persistent.PersistentPickImage()
        ' A single picker item is built from this form's BilancioID with image index 1, drawn from
        ' ImageList2.
        pi.Items.Add(New DorleMex.XtraEditors.Controls.PickImageItem("", BilancioID, 1))
        pi.SmallImages = ImageList2
        ListGrid.ListDataGrid.EditorsRepository.Items.Add(pi.CreateRepositoryItem)
        ' Rimpiazza la colonna con la colonna con le immagine
        ListGrid.GridView2.Columns("BilancioID1").Caption = ""
        ListGrid.GridView2.Columns("BilancioID1").Width = 20
        ListGrid.GridView2.Columns("BilancioID1").ColumnEdit = pi.CreateRepositoryItem()
        ListGrid.GridView2.Columns("BilancioID1").VisibleIndex = 0

        ' Formattazione Colonna
        ListGrid.MasterView.Columns("Importo").FormatType = DevExpress.XtraGrid.Columns.FormatTypeEnum.Numeric
        ListGrid.MasterView.Columns("Importo").FormatString = AppEnv.FormatoValuta
        ListGrid.MasterView.Columns("ImportoSD").FormatType = DevExpress.XtraGrid.Columns.FormatTypeEnum.Numeric
        ListGrid.MasterView.Columns("ImportoSD").FormatString = AppEnv.FormatoValuta
        ListGrid.MasterView.Columns("Percentuale").FormatType = DevExpress.XtraGrid.Columns.FormatTypeEnum.Numeric
        ' Example: with DecimaliPerc = 3 the format is "#.###", so 12.3456 displays as 12.346.
        ListGrid.MasterView.Columns("Percentuale").FormatString = "#." & "".PadRight(DecimaliPerc, "#"c)

        ListGrid.AutoRowHeight = True
        ' Automatic row height is set both for the master and for the "MasterDetail" level.
        ListGrid.AutoRowHeight("MasterDetail") = True

        Dim ssFormatCondition As DevExpress.XtraGrid.StyleFormatCondition
        ' Adds one equality condition per style row. The condition tests the CodStile column of
        ' MainView against the style's Codice, names the style by that same code and applies to
        ' the whole row.
        For Each wrow In Stili.GetDataTable().Rows
            ssFormatCondition = New DevExpress.XtraGrid.StyleFormatCondition(DevExpress.XtraGrid.FormatConditionEnum.Equal, Nothing, wrow("Codice").ToString(), wrow("Codice"), 0, CType(ListGrid.MainView, DevExpress.XtraGrid.Views.Grid.GridView).Columns("CodStile"), True)
            ListGrid.GridView2.FormatConditions.Add(ssFormatCondition)
        Next
        ListGrid.ColumnCaptionList = ResourceMgr.GetObject("ColumnCaptionList")
        ' RowChanged keeps Dettaglio up to date. ExpandingDetailView repeats, on each detail view
        ' as it opens, the captions and formats set on the master above.
        AddHandler ListGrid.RowChanged, AddressOf CheckRowType
        AddHandler ListGrid.ExpandingDetailView, AddressOf SottoContoRettifica
    End Sub

    ''' <summary>
    ''' DetailLevel 0 is the master view, and any higher level counts as detail. The flag is only
    ''' read later, when the adjustments button is clicked.
    ''' </summary>
    Private Sub CheckRowType(ByVal sender As Object, ByRef CurrentRow As System.Data.DataRow)
        Dim GridView As DevExpress.XtraGrid.Views.Grid.GridView = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)
        If GridView.DetailLevel = 0 Then
            Dettaglio = False
        Else
            Dettaglio = True
        End If
    End Sub

    ''' <summary>
    ''' Runs for each detail view as it expands. It sets localized captions, the image column and
    ''' numeric formats. Cambio allows up to nine decimals, so 1.2345 displays as "1.2345".
    ''' </summary>
    Private Sub SottoContoRettifica(ByVal e As DevExpress.XtraGrid.ViewOperationEventArgs)
        CType(e.View, DevExpress.XtraGrid.Views.Grid.GridView).Columns("Sottoconto").Caption = ResourceMgr.GetObject("Caption_L1_Sottoconto")
        CType(e.View, DevExpress.XtraGrid.Views.Grid.GridView).Columns("Descrizione").Caption = ResourceMgr.GetObject("Caption_L1_Descrizione")
        CType(e.View, DevExpress.XtraGrid.Views.Grid.GridView).Columns("Importo").Caption = ResourceMgr.GetObject("Caption_L1_Importo")
        CType(e.View, DevExpress.XtraGrid.Views.Grid.GridView).Columns("Cambio").Caption = ResourceMgr.GetObject("Caption_L1_Cambio")
        CType(e.View, DevExpress.XtraGrid.Views.Grid.GridView).Columns("ImportoSD").Caption = ResourceMgr.GetObject("Caption_L1_ImportoSD")

        CType(e.View, DevExpress.XtraGrid.Views.Grid.GridView).Columns("BilancioID1").Caption = ""
        CType(e.View, DevExpress.XtraGrid.Views.Grid.GridView).Columns("BilancioID1").Width = 20
        CType(e.View, DevExpress.XtraGrid.Views.Grid.GridView).Columns("BilancioID1").ColumnEdit = pi.CreateRepositoryItem()
        CType(e.View, DevExpress.XtraGrid.Views.Grid.GridView).Columns("BilancioID1").VisibleIndex = 0

        ' Formattazione Colonna
        CType(e.View, DevExpress.XtraGrid.Views.Grid.GridView).Columns("Importo").FormatType = DevExpress.XtraGrid.Columns.FormatTypeEnum.Numeric
        CType(e.View, DevExpress.XtraGrid.Views.Grid.GridView).Columns("Importo").FormatString = AppEnv.FormatoValuta
        CType(e.View, DevExpress.XtraGrid.Views.Grid.GridView).Columns("ImportoSD").FormatType = DevExpress.XtraGrid.Columns.FormatTypeEnum.Numeric
        CType(e.View, DevExpress.XtraGrid.Views.Grid.GridView).Columns("ImportoSD").FormatString = AppEnv.FormatoValuta
        CType(e.View, DevExpress.XtraGrid.Views.Grid.GridView).Columns("Cambio").FormatType = DevExpress.XtraGrid.Columns.FormatTypeEnum.Numeric
        CType(e.View, DevExpress.XtraGrid.Views.Grid.GridView).Columns("Cambio").FormatString = "#." & "".PadRight(9, "#"c)

    End Sub

    ''' <summary>
    ''' Copies the current detail row and the lock flag into the given form and shows it modally.
    ''' TotaleConto receives the sub-account's Importo.
    ''' </summary>
    Protected Overridable Sub OpenFormIntercompany(ByRef frmIntercompany As Intercompany)

        frmIntercompany.AppEnv = AppEnv
        frmIntercompany.BilancioID = BilancioID
        frmIntercompany.Conto = RigheSottoConti("Conto")
        frmIntercompany.SottoConto = RigheSottoConti("SottoConto")
        frmIntercompany.TipoConto = RigheSottoConti("TipoConto")
        frmIntercompany.Escludi = RigheSottoConti("Escludi")
        frmIntercompany.TotaleConto = RigheSottoConti("Importo")
        frmIntercompany.BloccaBilancio = BloccaBilancio
        frmIntercompany.ShowDialog()

    End Sub

    ''' <summary>
    ''' Empty in this class. It is called just before the balancing form opens, so an override can
    ''' change the rows or the parameters that the form will receive.
    ''' </summary>
    Protected Overridable Sub IntercompanySD(ByRef RigheConti As DEBilanciRigheRettificate, ByRef RigheSottoConti As DEBilanciRigheRettificate, ByRef ParametriRigheBilancio As ParametriRigheBilancio)
    End Sub

    Protected Overridable Sub DettaglioRettificato_CustomButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles Me.CustomButtonClick
        Dim Quadratura As QuadraturaLayout
        Dim ParametriRigheBilancio As ParametriRigheBilancio

        If e.Button.Equals(btnQuadratura) Then

            ' Parameters are loaded from the local connection for this balance under the table
            ' name given.
            ParametriRigheBilancio = New ParametriRigheBilancio(AppEnv.EnvConnLocal.Conn, "BilanciRighe_Paramatro", BilancioID)
            IntercompanySD(RigheConti, RigheSottoConti, ParametriRigheBilancio)

            ' The overridable factory lets a subclass supply a derived balancing form. It receives
            ' the current row sets, the parameters, the decimal settings and the category, and it
            ' is shown modally.
            Quadratura = CreateFormQuadraturaLayout()
            Quadratura.RigheConti = RigheConti
            Quadratura.RigheSottoConti = RigheSottoConti
            Quadratura.ParametriRigheBilancio = ParametriRigheBilancio

            Quadratura.CifreDecimaliCPD = CifreDecimaliCPD
            Quadratura.CifreDecimaliCSD = CifreDecimaliCSD
            Quadratura.CategoriaBilancio = CategoriaBilancio

            Quadratura.ShowDialog()
        ElseIf e.Button.Equals(btnRettifiche) Then

            ' The command takes its provider type from the global connection but runs on the local
            ' connection.
            Dim wCmd As New AppDb.AppDbCommand(AppEnv.EnvConnGlobal.Conn.ProviderType)
            wCmd.Connection = AppEnv.EnvConnLocal.Conn
            ' Selects the line items of enabled adjustments (Abilita = 'T') for this balance,
            ' joining headers to lines on BilancioID and Numero.
            wCmd.CommandText = "SELECT RettificheTeste.BilancioID, RettificheTeste.Numero, RettificheTeste.Tipo, " & _
                        "RettificheTeste.Descrizione, RettificheRighe.Codice, RettificheRighe.Conto, " & _
                        "RettificheRighe.Sottoconto, RettificheRighe.Dare, RettificheRighe.Avere " & _
                        "FROM RettificheTeste INNER JOIN " & _
                        "RettificheRighe ON RettificheTeste.BilancioID = RettificheRighe.BilancioID AND " & _
                        "RettificheTeste.Numero = RettificheRighe.Numero " & _
                        "WHERE RettificheTeste.Abilita = 'T' AND " & _
                        "RettificheTeste.BilancioID = " & BilancioID.ToString

            ' Single quotes are doubled before the values are embedded, so a Conto of 10'A becomes
            ' '10''A' in the SQL text.
            If Dettaglio Then
                wCmd.CommandText = wCmd.CommandText & " AND RettificheRighe.Conto = '" & Convert.ToString(RigheSottoConti("Conto")).Replace("'", "''") & "' AND RettificheRighe.Sottoconto = '" & Convert.ToString(RigheSottoConti("Sottoconto")).Replace("'", "''") & "'"
            Else
                wCmd.CommandText = wCmd.CommandText & " AND RettificheRighe.Conto = '" & Convert.ToString(RigheConti("Conto")).Replace("'", "''") & "'"
            End If

            ' A new window is created for every click and shown non-modally, so earlier lists stay
            ' open while the field points to the newest.
            currZoom = New AppWindows.ZoomForm()
            currZoom.Text = "Elenco Rettifiche"
            currZoom.ViewDefExtCmd = wCmd
            If Dettaglio Then
                ' At detail level, Conto and Sottoconto are fixed by the filter and left out of
                ' the visible columns.
                currZoom.VisibleColumnList = "Numero,Descrizione,Dare,Avere"
            Else
                currZoom.VisibleColumnList = "Numero,Descrizione,Conto,Sottoconto,Dare,Avere"
            End If
            currZoom.ZoomGrid.GridView2.BehaviorOptions = currZoom.ZoomGrid.GridView2.BehaviorOptions Or _
                                                 DevExpress.XtraGrid.Views.Grid.BehaviorOptionsFlags.AutoExpandAllGroups Or _
                                                 DevExpress.XtraGrid.Views.Grid.BehaviorOptionsFlags.GroupCollapse
            currZoom.ZoomGrid.GridView2.ViewOptions = currZoom.ZoomGrid.GridView2.ViewOptions Or _
                                                 DevExpress.XtraGrid.Views.Grid.ViewOptionsFlags.GroupDrawMode
            ' Groups the rows by Tipo, and the lookup below shows each type's Descrizione instead
            ' of its code.
            currZoom.ZoomGrid.GridView2.Columns("Tipo").GroupIndex = 1

            Dim RetTipi As New AppDBBaseClass.RettificheTipi(AppEnv.EnvConnGlobal.Conn, "RettificheTipi")
            RetTipi.GetTable()

            Dim rpLookUpTipi As New DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit
            rpLookUpTipi.Properties.LookUpData.DataSource = RetTipi.GetDataTable()
            rpLookUpTipi.Properties.PopulateColumns()
            rpLookUpTipi.Properties.LookUpData.DisplayField = "Descrizione"
            rpLookUpTipi.Properties.LookUpData.KeyField = "Tipo"
            rpLookUpTipi.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.NoBorder
            currZoom.ZoomGrid.GridView2.Columns("Tipo").ColumnEdit = rpLookUpTipi

            ' The sums are added in the order Avere, then Dare, so indexes 0 and 1 in the
            ' SumItemFormat calls refer to those two items.
            gsiDisplaySummary = New DevExpress.XtraGrid.GridSummaryItems(Me)
            gsiDisplaySummary.Add(DevExpress.XtraGrid.SummaryItemType.Sum, "Avere", currZoom.ZoomGrid.GridView2.Columns("Avere"))
            SumItemFormat(gsiDisplaySummary(0), "Totale {0:n0}", DevExpress.XtraGrid.SummaryItemType.Sum)
            gsiDisplaySummary.Add(DevExpress.XtraGrid.SummaryItemType.Sum, "Dare", currZoom.ZoomGrid.GridView2.Columns("Dare"))
            SumItemFormat(gsiDisplaySummary(1), "Totale {0:n0}", DevExpress.XtraGrid.SummaryItemType.Sum)
            ' Replaces any existing group summaries with copies of the two sums.
            AssignSummaryItemsTo(gsiDisplaySummary, currZoom.ZoomGrid.GridView2.GroupSummary)

            ' Footer totals for Avere and Dare use the same "Totale {0:n0}" format as the group
            ' totals.
            currZoom.ZoomGrid.GridView2.Columns("Avere").SummaryItem.SummaryType = DevExpress.XtraGrid.SummaryItemType.Sum
            currZoom.ZoomGrid.GridView2.Columns("Avere").SummaryItem.DisplayFormat = "Totale {0:n0}"
            Dim str As String = currZoom.ZoomGrid.GridView2.Columns("Avere").SummaryItem.SummaryValue

            currZoom.ZoomGrid.GridView2.Columns("Dare").SummaryItem.SummaryType = DevExpress.XtraGrid.SummaryItemType.Sum
            currZoom.ZoomGrid.GridView2.Columns("Dare").SummaryItem.DisplayFormat = "Totale {0:n0}"
            str = currZoom.ZoomGrid.GridView2.Columns("Dare").SummaryItem.SummaryValue

            currZoom.ZoomGrid.GridView2.Columns("Avere").FormatType = DevExpress.XtraGrid.Columns.FormatTypeEnum.Numeric
            currZoom.ZoomGrid.GridView2.Columns("Avere").FormatString = AppEnv.FormatoValuta
            currZoom.ZoomGrid.GridView2.Columns("Dare").FormatType = DevExpress.XtraGrid.Columns.FormatTypeEnum.Numeric
            currZoom.ZoomGrid.GridView2.Columns("Dare").FormatString = AppEnv.FormatoValuta

            currZoom.Width = 600
            currZoom.Height = 450

            ' Sets the grid widths and expands every group before the window is shown.
            currZoom.ZoomGrid.ColumnWidthList = "80,260,130,130"
            currZoom.ZoomGrid.GridView2.ExpandAllGroups()
            currZoom.Show()

        ElseIf e.Button.Equals(btnPercentuale) Then

            ' The dialog starts from CifreDecimaliP and DivisaPercRif. Only on OK does it compute
            ' percentages on RigheConti with the type and decimals chosen in the dialog. The
            ' form's own fields are not updated.
            Dim P As New ParametriPercentuale(AppEnv.EnvLanguage)
            P.Decimali = CifreDecimaliP
            P.TipoImporto = DivisaPercRif
            If P.ShowDialog = DialogResult.OK Then
                Dim Percentuale As New BilancioPercentuale(BilancioID, AppObject.CategoriaBilancio.BILANCIO_RETTIFICATO, P.TipoImporto, P.Decimali, AppEnv)
                Percentuale.RigheContiRett = RigheConti
                Percentuale.CalcolaPercentuale()
            End If

        ElseIf e.Button.Equals(btnCambioStorico) Then

            ' Reuses a live window and brings it forward. The properties below are reassigned each
            ' time, so the window always shows the current values.
            If frmDettaglioCambioStorico Is Nothing OrElse frmDettaglioCambioStorico.IsDisposed = True Then
                frmDettaglioCambioStorico = New DettaglioCambioStorico
            Else
                frmDettaglioCambioStorico.Activate()
            End If

            Me.frmDettaglioCambioStorico.AppEnv = AppEnv
            Me.frmDettaglioCambioStorico.PeriodoID = PeriodoID
            Me.frmDettaglioCambioStorico.CodStruttura = StrutturaBilancioID
            Me.frmDettaglioCambioStorico.CodTraduzione = CodiceTraduzione
            Me.frmDettaglioCambioStorico.CodPrimaDivisa = CodPrimaDivisa
            Me.frmDettaglioCambioStorico.CodSecondaDivisa = CodSecondaDivisa
            Me.frmDettaglioCambioStorico.RigheSottoConti = RigheSottoConti
            ' The window opens as an MDI child of this form's ParentForm.
            Me.frmDettaglioCambioStorico.MdiParent = Me.ParentForm
            Me.frmDettaglioCambioStorico.Show()

        End If

    End Sub

    ''' <summary>
    ''' A Nothing item is ignored. A type of None keeps the item's current summary type, while the
    ''' display format is always replaced.
    ''' </summary>
    Private Sub SumItemFormat(ByVal i As DevExpress.XtraGrid.GridSummaryItem, ByVal s As String, ByVal type As DevExpress.XtraGrid.SummaryItemType)
        If Not i Is Nothing Then
            If type <> DevExpress.XtraGrid.SummaryItemType.None Then
                i.SummaryType = type
            End If
            i.DisplayFormat = s
        End If
    End Sub

    ''' <summary>
    ''' Returns without doing anything if either collection is Nothing. Because the target is
    ''' cleared first, index i in the target matches index i in the source, and the display format
    ''' can be copied by position.
    ''' </summary>
    Private Sub AssignSummaryItemsTo(ByVal fromGsi As DevExpress.XtraGrid.GridSummaryItems, ByVal toGsi As DevExpress.XtraGrid.GridSummaryItems)
        If toGsi Is Nothing Or fromGsi Is Nothing Then Return
        toGsi.Clear()

        Dim i As Integer
        Dim tgsi As DevExpress.XtraGrid.GridSummaryItem
        For i = 0 To fromGsi.Count - 1
            tgsi = fromGsi(i)
            toGsi.Add(tgsi.SummaryType, tgsi.FieldName, tgsi.ShowInColumn)
            toGsi(i).DisplayFormat = tgsi.DisplayFormat
        Next
    End Sub

    ''' <summary>
    ''' Override point that returns the balancing form used by the Quadratura button.
    ''' </summary>
    Protected Overridable Function CreateFormQuadraturaLayout() As QuadraturaLayout
        Return New QuadraturaLayout()
    End Function

    ''' <summary>
    ''' Prints the voice-parameter report for this balance and translation code. The data loads
    ''' under a wait cursor, and the report file is read from the Report folder under the startup
    ''' path.
    ''' </summary>
    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        Dim wAryListParameters As ArrayList = New ArrayList()
        Dim rptParametriVociContoBilancio As AppDBBaseClass.ParametriVociContoBilancio
        Dim rptMainForm As frmReportView

        wAryListParameters.Add(New AppObject.ValueDescriptionItem("Bilancio: " + Me.DescBilancio, "RagioneSociale"))

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        rptParametriVociContoBilancio = New AppDBBaseClass.ParametriVociContoBilancio(AppEnv.EnvConnGlobal.Conn, AppEnv.EnvConnLocal.Conn, "rptParametriVociContoBilancio", Me.BilancioID, Me.CodiceTraduzione, True)
        rptParametriVociContoBilancio.GetTable()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        rptMainForm = New frmReportView()
        rptMainForm.rptPath = Application.StartupPath & "\Report"
        rptMainForm.rptName = "rptParametriVociContoBilancio.rpt"
        rptMainForm.rptTable = rptParametriVociContoBilancio.GetIntTable
        rptMainForm.rptParameters = wAryListParameters
        rptMainForm.ShowDialog()
    End Sub
End Class
End Namespace
