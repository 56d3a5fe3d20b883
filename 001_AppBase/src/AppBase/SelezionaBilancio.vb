' Load reads the companies and the periods from the global database and binds them to one grid as
' a master-detail chain: companies, then their periods through CodAzienda, then balances through
' period and company. The balances table is filled only as companies are expanded. Each expansion
' reads that company's database, finds its periods and imports its balances. The filter fields
' must be set before the form loads, since FiltraAziendaCorrente is read at Load and the others at
' each expansion. One extra connection, EnvLocalTmp, serves every company other than the current
' one.
Namespace AppBase
    ''' <summary>
    ''' Picks a balance of any company the user manages: companies, their periods and, under each
    ''' period, the balances read from the company's database (MergerNNN) when the company is first
    ''' expanded. A double click on a balance raises SelectedRow with the row and the connection to
    ''' that company's database.
    ''' </summary>
    Public Class SelezionaBilancio

        Public AppEnv As AppObject.AppEnv
        ''' <summary>Balance of the current company that the caller works on.</summary>
        Public CodiceBilancio As Integer = -1
        ''' <summary>Structure the balances must have when FiltraBilanci is set.</summary>
        Public CodiceStruttura As Integer = -1
        ''' <summary>Scope the balances must have when FiltraPerAmbito is set.</summary>
        Public Ambito As Integer = -1
        Public FiltraBilanci As Boolean = True
        ''' <summary>
        ''' Excludes CodiceBilancio only from the current company's list; a balance with the same
        ''' code in another company stays listed.
        ''' </summary>
        Public EscludiBilancioCorrente As Boolean = False
        ''' <summary>
        ''' Read only at Load: when True, the company list holds just the current company.
        ''' </summary>
        Public FiltraAziendaCorrente As Boolean = False
        Public FiltraPerAmbito As Boolean = False
        ''' <summary>
        ''' When False the window stays open after a pick, so several balances can be chosen in a
        ''' row.
        ''' </summary>
        Public CloseAfterSelect As Boolean = False

        Public Event SelectedRow(ByRef Row As DataRow, ByRef Conn As AppDb.AppDbConnection)

        Private EnvLocalTmp As AppObject.EnvConn
        Private prvAziende As AppDBBaseClass.Aziende
        Private prvPeriodi As DETabellePeriodi
        Private prvBilanci As DEBilanciTeste
        Private prvStrutture As AppDBBaseClass.StruttureTeste
        Private VistaAziende As AppDb.AppBindingManager
        Private VistaPeriodi As AppDb.AppBindingManager
        Private VistaBilanci As AppDb.AppBindingManager
        Private WithEvents wview As DevExpress.XtraGrid.Views.Grid.GridView
        Private WithEvents BilanciView As DevExpress.XtraGrid.Views.Grid.GridView

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Private Sub SelezionaBilancio_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' One connection object for the other companies' databases, reopened by name for each
            ' expansion and each pick.
            EnvLocalTmp = New AppObject.EnvConn(AppEnv.CodiceApplicazione)

            prvAziende = New AppDBBaseClass.Aziende(AppEnv.EnvConnGlobal.Conn, "Aziende")
            prvAziende.FieldsNameList = "Codice,CodAzienda,RagioneSociale"
            If FiltraAziendaCorrente Then
                prvAziende.WhereString = "Codice = ?"
                prvAziende.Param(0) = AppEnv.EnvAziende.AziendaCorrente
            End If
            prvAziende.OrderFieldsList = "RagioneSociale"
            prvAziende.GetTable()

            ' Balances are added to this table by ImportFrom at each expansion.
            prvBilanci = New DEBilanciTeste(AppEnv.EnvConnLocal.Conn, "SelezionaBilanci", AppEnv.EnvAziende.AziendaCorrente)
            prvPeriodi = New DETabellePeriodi(AppEnv.EnvConnGlobal.Conn, "SelezionaPeriodi", Nothing)
            prvPeriodi.GetTable()

            prvStrutture = New AppDBBaseClass.StruttureTeste(AppEnv.EnvConnGlobal.Conn, "SelezionaStrutture")
            prvStrutture.GetTable()
            LookUpEdit.Properties.LookUpData.DataSource = prvStrutture.GetDataTable
            LookUpEdit.Properties.PopulateColumns()
            LookUpEdit.Properties.LookUpData.KeyField = "Codice"
            LookUpEdit.Properties.LookUpData.DisplayField = "DescStruttura"

            VistaAziende = New AppDb.AppBindingManager(Me.BindingContext, prvAziende)
            VistaAziende.BindToComponent(AppGrid1)
            wview = AppGrid1.GridView2

            VistaPeriodi = New AppDb.AppBindingManager(BindingContext, prvPeriodi, prvAziende, "AziendePeriodi")
            VistaPeriodi.MasterFields = Split("Codice", ",")
            VistaPeriodi.ChildFields = Split("CodAzienda", ",")
            VistaPeriodi.BindToComponent(AppGrid1, True)

            VistaBilanci = New AppDb.AppBindingManager(BindingContext, prvBilanci, prvPeriodi, "PeriodiBilanci")
            ' Balances hang under a period by both keys: Periodo matches the period's Codice and
            ' CodAzienda matches CodAzienda.
            VistaBilanci.MasterFields = Split("Codice,CodAzienda", ",")
            VistaBilanci.ChildFields = Split("Periodo,CodAzienda", ",")
            VistaBilanci.BindToComponent(AppGrid1, True)

            VistaAziende.SuspendValidation()
            VistaPeriodi.SuspendValidation()
            VistaBilanci.SuspendValidation()

            AppGrid1.ColumnVisible("Codice") = False
            AppGrid1.ColumnVisibleList("AziendePeriodi") = "Codice,CodAzienda,DataFine"
            AppGrid1.ColumnVisibleList("PeriodiBilanci") = "Codice,Periodo,CodAzienda"
            ' Creates the shared style that SetColumnStyle gives to columns without a style of
            ' their own.
            AppGrid1.ListDataGrid.Styles.Add("HAlignmentNear", "")
            wview.Columns("CodAzienda").Caption = "Codice"
            wview.Columns("RagioneSociale").Caption = "Società"
            BilanciView = AppGrid1.ChildView("PeriodiBilanci")
        End Sub

        ''' <summary>Sets up the balances' view; a subclass hides or changes its columns.</summary>
        Protected Overridable Sub CustomPeriodiBilanciGrid(ByRef View As DevExpress.XtraGrid.Views.Grid.GridView)
            View.Columns("DescBilancio").Caption = "Bilancio"
            View.Columns("CodStruttura").ColumnEdit = LookUpEdit
            View.Columns("CodStruttura").Caption = "Struttura"
            SetColumnStyle(View, View.Columns("CodStruttura"))
        End Sub

        Protected Sub SetColumnStyle(ByVal GW As DevExpress.XtraGrid.Views.Grid.GridView, ByVal c As DevExpress.XtraGrid.Columns.GridColumn)
            Dim newstyle As DorleMex.Utils.ViewStyle

            ' A column without a style gets the shared HAlignmentNear style, while one that has a
            ' style keeps it. In both cases its alignment is then set to near.
            If (c.Style Is Nothing) Then
                newstyle = Me.AppGrid1.ListDataGrid.Styles("HAlignmentNear")
                newstyle.Options = DorleMex.Utils.StyleOptions.UseHorzAlignment
                c.StyleName = newstyle.StyleName
            End If
            c.Style.HAlignment = DorleMex.Utils.HorzAlignment.Near
            GW.LayoutChanged()
        End Sub

        Private Sub wview_MasterRowEmpty(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.MasterRowEmptyEventArgs) Handles wview.MasterRowEmpty
            ' Every company row is reported as having details, since its periods exist only once
            ' the expansion below has read them.
            If e.IsEmpty Then
                e.IsEmpty = False
            End If
        End Sub

        ''' <summary>
        ''' On the first expansion of a company, reads its balances from its own database with the
        ''' filters set by the caller, and the periods they belong to.
        ''' </summary>
        Private Sub wview_MasterRowExpanding(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.MasterRowCanExpandEventArgs) Handles wview.MasterRowExpanding
            Dim CodAzienda As Integer
            Dim Bilanci As DEBilanciTeste
            Dim Filtro As String = ""
            Dim NumParam As Integer = 0

            CodAzienda = CInt(wview.GetRowCellValue(e.RowHandle, wview.Columns("Codice")))
            ' Period rows for this company mean it was read already, so its database is opened
            ' once. If a read added no periods, the next expansion reads it again.
            If prvPeriodi.GetDataTable.Select("CodAzienda = " & CodAzienda.ToString).Length > 0 Then Exit Sub

            ' The database name is Merger plus the company key padded to three digits: company 7
            ' gives Merger007, and 1234 gives Merger1234.
            EnvLocalTmp.EnvConnOpen("Merger" & CodAzienda.ToString.PadLeft(3, "0"c))
            ' With no connection the handler ends and no balances are read for that company.
            If EnvLocalTmp.Conn Is Nothing Then Exit Sub

            Bilanci = New DEBilanciTeste(EnvLocalTmp.Conn, "SelezionaBilanciTemp", CodAzienda)
            ' Placeholders are numbered in the order they are added. With structure 5 and the
            ' current balance excluded, the filter is CodStruttura = ? AND Codice <> ?, with
            ' Param(0)=5 and Param(1)=CodiceBilancio.
            If FiltraBilanci AndAlso CodiceStruttura <> -1 Then
                Filtro = "CodStruttura = ?"
                Bilanci.Param(NumParam) = CodiceStruttura
                NumParam += 1
            End If
            If FiltraPerAmbito AndAlso Ambito <> -1 Then
                Filtro &= IIf(Filtro = "", "", " AND ") & "Ambito = ?"
                Bilanci.Param(NumParam) = Ambito
                NumParam += 1
            End If
            If EscludiBilancioCorrente AndAlso CodAzienda = AppEnv.EnvAziende.AziendaCorrente Then
                Filtro &= IIf(Filtro = "", "", " AND ") & "Codice <> ?"
                Bilanci.Param(NumParam) = CodiceBilancio
                NumParam += 1
            End If
            If Filtro <> "" Then Bilanci.WhereString = Filtro
            Bilanci.GetTable()

            ' The company's periods are found for the balances just read, then those balances join
            ' the shared table so the grid shows them under their periods.
            prvPeriodi.TrovaPeriodiBilanci(CodAzienda, Bilanci.GetDataTable)
            prvBilanci.ImportFrom(Bilanci)
        End Sub

        Private Sub AppGrid1_ExpandingDetailView(ByVal e As DevExpress.XtraGrid.ViewOperationEventArgs) Handles AppGrid1.ExpandingDetailView
            ' Runs each time a balances view opens, so a subclass override of
            ' CustomPeriodiBilanciGrid applies to every company's level.
            If e.View.LevelName = "PeriodiBilanci" Then
                CustomPeriodiBilanciGrid(CType(e.View, DevExpress.XtraGrid.Views.Grid.GridView))
            End If
        End Sub

        Private Sub BilanciView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BilanciView.DoubleClick
            ' The sender is used rather than BilanciView, since the click comes from whichever
            ' period's balances view was opened.
            Dim View As DevExpress.XtraGrid.Views.Grid.GridView = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)
            Dim Riga As DataRow = View.GetDataRow(View.FocusedRowHandle)
            Dim Conn As AppDb.AppDbConnection

            If Riga Is Nothing Then Exit Sub
            ' Balances of the current company use its open connection. Others reopen EnvLocalTmp
            ' on their own database, named as at expansion.
            If CInt(Riga("CodAzienda")) = AppEnv.EnvAziende.AziendaCorrente Then
                Conn = AppEnv.EnvConnLocal.Conn
            Else
                EnvLocalTmp.EnvConnOpen("Merger" & Riga("CodAzienda").ToString.PadLeft(3, "0"c))
                Conn = EnvLocalTmp.Conn
            End If
            RaiseEvent SelectedRow(Riga, Conn)
            If CloseAfterSelect Then
                Me.Close()
            End If
        End Sub

    End Class
End Namespace
