' A selection form that shows a four-level master-detail grid of companies, periods, statements
' and the tables or notes inside each statement, and hands the chosen item to the caller through
' an event. Load reads companies from the global connection and periods and statements from the
' local one, then chains the levels with AppBindingManager relations on shared key fields. A
' statement or note level is filled only when its master row is first expanded. If the shared
' table has no rows for that key yet, the company's "Merger" database is opened, read into a
' staging table and imported into the shared table. The public fields are read by Load, so they
' must be set before the form is shown.
#Region " Imports "

Option Explicit On 

Imports Microsoft.VisualBasic
Imports System
Imports System.IO
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms
Imports System.Windows.Forms.ComponentModel.Com2Interop
Imports System.Runtime.InteropServices

Imports AppObject
Imports AppDb
Imports AppDBBaseClass
Imports AppComponents
Imports AppWindows
Imports ImpExpData
Imports DorleMex.Utils
Imports DorleMex.XtraBars
Imports DorleMex.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DorleMex.XtraEditors.Repository


#End Region

Namespace AppBase
Partial Public Class SelezionaTabelleNota

#Region " Private ENV Variables "

    ''' <summary>
    ''' A single connection is reopened by name for each company's Merger database during lazy
    ''' loading, and its Conn is what both double-click handlers pass to the caller.
    ''' </summary>
    Private EnvLocalTmp As EnvConn

#End Region

#Region " Private Control variables "

    Private prvAziende As AppDBBaseClass.Aziende
    Private prvPeriodiTmp As DETabellePeriodi
    ''' <summary>
    ''' Collects the statements of every company expanded so far; wview_MasterRowExpanding counts
    ''' rows here to decide whether a company still needs loading.
    ''' </summary>
    Private prvTesteBilanci As DETabelleBilanci
    ''' <summary>
    ''' Staging table read from one company's Merger connection and then imported into
    ''' prvTesteBilanci.
    ''' </summary>
    Private prvTesteBilanciTemp As DETabelleBilanci
    ''' <summary>
    ''' Collects tables and notes per statement, filled the same way through prvNotaTemp; it is set
    ''' to Nothing when UseTabelleView is True.
    ''' </summary>
    Private prvNota As DETabelleNota
    Private prvNotaTemp As DETabelleNota

    ''' <summary>
    ''' One binding manager per grid level: companies, periods, statements and tables.
    ''' </summary>
    Private VistaDatiMgr As AppBindingManager
    Private VistaDatimgr1 As AppBindingManager
    Private WithEvents wview As GridView


    Private VistaDatimgr2 As AppBindingManager
    Private VistaDatimgr3 As AppBindingManager
    Private WithEvents TabelleView As GridView
    Private WithEvents BilanciView As GridView

#End Region

#Region " Public Properties "

    Public AppEnv As AppEnv
    Public CodEntitaColl As Integer
    ''' <summary>
    ''' -1 selects the constructors keyed on Natura; any other value, including the default 0,
    ''' filters statements and notes by this structure code, and statements also by Ambito.
    ''' </summary>
    Public CodiceStruttura As Integer = 0
    ''' <summary>
    ''' The enum's default value means no nature was chosen, so the constructors without a Natura
    ''' argument are used.
    ''' </summary>
    Public Natura As TabelleTeste.NaturaTabella = CType(Nothing, TabelleTeste.NaturaTabella)
    Public Ambito As Integer = 0
    ''' <summary>
    ''' Controls whether Panel1 is visible when the form loads.
    ''' </summary>
    Public LinkTabella As Boolean = False

    ''' <summary>
    ''' When True, the tables level is never bound, so the statement-level expansion handler returns
    ''' at once and choosing goes through BilanciView_DoubleClick instead.
    ''' </summary>
    Public UseTabelleView As Boolean = False

    Public IsNotaXBRL As Boolean = False
    ''' <summary>
    ''' Descrizione_Periodo and Descrizione_Bilancio are filled by TabelleView_DoubleClick just
    ''' before SelectedRow is raised, so event handlers can read them.
    ''' </summary>
    Public Descrizione_Periodo As String
    Public Descrizione_Bilancio As String
#End Region

#Region " Private Events "
    ''' <summary>
    ''' The two Boolean arguments carry the states of CheckBox1 and CheckBox2.
    ''' </summary>
    Public Event SelectedRow(ByRef Row As DataRow, ByRef SrcConn As EnvConn, ByVal OrientamentoStampa As Boolean, ByVal AutoFitWindow As Boolean)
    Public Event SelectedRows(ByRef Rows As List(Of DataRow), ByRef SrcConn As AppDbConnection)
#End Region

#Region " Costructors and destructors "
    ''' <summary>
    ''' Costruttore della classe form
    ''' </summary>
    ''' <remarks>Alla creazione del form inizializza tutte le variabili e i parametri</remarks>
    Public Sub New()
        MyBase.New()

        '
        ' Required for Windows Form Designer support
        '
        InitializeComponent()
    End Sub
#End Region

#Region " Private Methods "
    ''' <summary>
    ''' Carica il form inizializzando tutte le variabili
    ''' </summary>
    ''' <param name="sender">Form chiamante</param>
    ''' <param name="e">Argomenti dell'evento</param>
    ''' <remarks>Alla creazione del form <newpara></newpara>
    ''' Inizializza le variabili relative alle tabelle di database<newpara></newpara>
    ''' Inizializza il controllo DataGrid collegadolo alle relative tabelle di database</remarks>
    Private Sub SelezionaNotaTabelle_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The period table is copied before PeriodiTemp is read below, so the period level sees
        ' it.
        If AppEnv.EnvTabManager.chkLoadTab(TabManager.TabID.Periodi) Then
            AppEnv.EnvTabManager.CopyTab(TabManager.TabID.Periodi)
        End If
        EnvLocalTmp = New EnvConn(AppEnv.CodiceApplicazione)
        ' Administrators get every company; other users get the overload that also takes their
        ' UserID.
        If AppEnv.EnvUser.UserGroup = Global.AppObject.UserGroup.Administrators Then
            prvAziende = New AppDBBaseClass.Aziende(AppEnv.EnvConnGlobal.Conn, "Aziende")
        Else
            prvAziende = New AppDBBaseClass.Aziende(AppEnv.EnvConnGlobal.Conn, "Aziende", AppEnv.EnvUser.UserID)
        End If
        prvAziende.FieldsNameList = "Codice,CodAzienda,RagioneSociale,CodiceEsterno"
        prvAziende.OrderFieldsList = "RagioneSociale"

        prvAziende.GetTable()
        prvPeriodiTmp = New DETabellePeriodi(AppEnv.EnvConnLocal.Conn, "PeriodiTemp", prvTesteBilanci)

        prvPeriodiTmp.GetTable()

        ' Statements and notes use the same three-way constructor choice that the lazy loaders
        ' repeat for each company, so the shared and staging tables are filtered alike.
        If CodiceStruttura = -1 Then
            If Natura = CType(Nothing, TabelleTeste.NaturaTabella) Then
                prvTesteBilanci = New DETabelleBilanci(AppEnv.EnvConnLocal.Conn, "BilanciTemp", AppEnv.EnvAziende.AziendaCorrente)
                prvNota = New DETabelleNota(AppEnv.EnvConnLocal.Conn, "SelezionaNota", AppEnv.EnvAziende.AziendaCorrente, CodEntitaColl)
            Else
                '6.21.10 In caso di tabelle XBRL aggiunto parametro che le esclude dal caricamento
                If IsNotaXBRL Then
                    prvTesteBilanci = New DETabelleBilanci("BilanciTemp", AppEnv.EnvConnLocal.Conn, AppEnv.EnvAziende.AziendaCorrente)
                Else
                    prvTesteBilanci = New DETabelleBilanci(AppEnv.EnvConnLocal.Conn, "BilanciTemp", AppEnv.EnvAziende.AziendaCorrente, Natura)
                End If
                prvNota = New DETabelleNota(AppEnv.EnvConnLocal.Conn, "SelezionaNota", AppEnv.EnvAziende.AziendaCorrente, CodEntitaColl, Natura)
            End If

        Else
            prvTesteBilanci = New DETabelleBilanci(AppEnv.EnvConnLocal.Conn, "BilanciTemp", AppEnv.EnvAziende.AziendaCorrente, CodiceStruttura, Ambito)
            prvNota = New DETabelleNota(AppEnv.EnvConnLocal.Conn, "SelezionaNota", AppEnv.EnvAziende.AziendaCorrente, CodiceStruttura, CodEntitaColl)
        End If

        ' The relations chain the levels: Aziende.Codice to PeriodiTemp.CodAzienda; PeriodiTemp
        ' (Codice, CodAzienda) to statements (Periodo, CodAzienda); statements (Codice, Periodo,
        ' CodAzienda) to notes (BilancioID, Periodo, CodAzienda). The relation names are also the
        ' level names used later.
        VistaDatiMgr = New AppBindingManager(Me.BindingContext, prvAziende)
        VistaDatiMgr.BindToComponent(AppGrid1)

        wview = AppGrid1.GridView2
        ' Two flags are cleared with a bitwise mask, and every other view option is kept.
        wview.ViewOptions = wview.ViewOptions And Not ViewOptionsFlags.AutoCalcPreviewLineFlags And Not ViewOptionsFlags.BeyondEndShowsFocusedRow

        VistaDatimgr1 = New AppBindingManager(BindingContext, prvPeriodiTmp, prvAziende, "AziendePeriodi")
        VistaDatimgr1.MasterFields = Split("Codice", ",")
        VistaDatimgr1.ChildFields = Split("CodAzienda", ",")
        VistaDatimgr1.BindToComponent(AppGrid1, True)

        VistaDatimgr2 = New AppBindingManager(BindingContext, prvTesteBilanci, prvPeriodiTmp, "PeriodiBilanci")
        VistaDatimgr2.MasterFields = Split("Codice,CodAzienda", ",")
        VistaDatimgr2.ChildFields = Split("Periodo,CodAzienda", ",")
        VistaDatimgr2.BindToComponent(AppGrid1, True)

        If UseTabelleView Then
            prvNota = Nothing
        Else
            VistaDatimgr3 = New AppBindingManager(BindingContext, prvNota, prvTesteBilanci, "BilanciTabelle")
            VistaDatimgr3.MasterFields = Split("Codice,Periodo,CodAzienda", ",")
            VistaDatimgr3.ChildFields = Split("BilancioID,Periodo,CodAzienda", ",")
            VistaDatimgr3.BindToComponent(AppGrid1, True)
        End If
        ' Validation is suspended on the three upper levels only.
        VistaDatiMgr.SuspendValidation()

        VistaDatimgr1.SuspendValidation()

        VistaDatimgr2.SuspendValidation()

        AppGrid1.ColumnVisible("Codice") = False
        AppGrid1.ColumnVisible("CodiceEsterno") = False

        ' Column lists are keyed by the same relation names given to the binding managers.
        AppGrid1.ColumnVisibleList("AziendePeriodi") = "Codice,CodAzienda"
        AppGrid1.ColumnVisibleList("PeriodiBilanci") = "Codice,CodStruttura,Periodo,CodAzienda"
        AppGrid1.ColumnVisibleList("BilanciTabelle") = "Codice,CodEntitaColl,Tipo,Natura,NumRighe,NumColonne,Larghezza,Stile,RiduzioneCifre,TraduzioneDefault,CodEsterno,TracciatoID,Sequenza,TipoVisibilita,TipoBilRif,AltezzaRighe,RuotaInStampa,EtichettaMax,Periodo,CodAzienda,BilancioID"

        ' The lookup stores StoreValue in the Mese column, shows its Description, and shows
        ' "(Nessuno)" for null. It is attached to Mese in AppGrid1_ExpandingDetailView.
        AppGrid1.LookUpEdit_Interno.Properties.LookUpData.DataSource = AppEnv.EnvPeriodi.NomeMesi(AppEnv.EnvLanguage)
        AppGrid1.LookUpEdit_Interno.Properties.PopulateColumns()
        AppGrid1.LookUpEdit_Interno.Properties.LookUpData.DisplayField = "Description"
        AppGrid1.LookUpEdit_Interno.Properties.LookUpData.KeyField = "StoreValue"
        AppGrid1.LookUpEdit_Interno.Properties.NullString = "(Nessuno)"


        ' The named style added here is the one SetColumnStyle later assigns to columns that have
        ' no style.
        AppGrid1.ListDataGrid.Styles.Add("HAlignmentNear", "")

        wview.Columns("CodAzienda").Width = 120
        wview.Columns("CodAzienda").Caption = "Codice"
        wview.Columns("RagioneSociale").Caption = "Società"
        ' The detail views are fetched by level name into WithEvents fields, so their double-click
        ' and expansion handlers are wired.
        BilanciView = AppGrid1.ChildView("PeriodiBilanci")
        TabelleView = AppGrid1.ChildView("BilanciTabelle")

        Panel1.Visible = LinkTabella

    End Sub

    ''' <summary>
    ''' Gestisce l'espansione delle colonne master
    ''' </summary>
    ''' <param name="sender">Datagrid, origine dell'evento</param>
    ''' <param name="e">Argomenti dell'evento</param>
    ''' <remarks>Ogni colonna deve essere espansa sempre; nell'esplorazione vengono esplorate, apreDB,
    ''' tutte le aziende disponibili per fare il join dei file. Per non esplorare inutilmente
    ''' gestiamo ogni colonna separatamente in modo da espanderla solo quando è utile.</remarks>
    Private Sub wview_MasterRowEmpty(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.MasterRowEmptyEventArgs) Handles wview.MasterRowEmpty
        If e.IsEmpty Then
            ' Because every company row reports children, the expand button always shows and
            ' MasterRowExpanding fires, which is where the missing data gets loaded.
            e.IsEmpty = False ' Obbliga il sistema di controllo ad esplorare sempre le sottocolonne, DoExpanding finirà per aprire solo i livelli utili
        End If

    End Sub

    ''' <summary>
    ''' Controlla se il primo livello master deve esapndersi o no
    ''' </summary>
    ''' <param name="sender">Datagrid, origine dell'evento</param>
    ''' <param name="e">Argomenti dell'evento</param>
    ''' <remarks>Se non esiste alcun bilancio caricato per l'azienda considerata
    ''' apriamo il DB Merger dell'azienda e ne importiamo i bilanci</remarks>
    Private Sub wview_MasterRowExpanding(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.MasterRowCanExpandEventArgs) Handles wview.MasterRowExpanding
        Dim totalRows As Object
        ' The statement count for the company is computed with a DataTable expression. For company
        ' Codice 7 the filter is "CodAzienda=7"; with no rows, the database "Merger007" is opened,
        ' its code padded to three digits.
        totalRows = prvTesteBilanci.GetDataTable.Compute("COUNT(CodAzienda)", "CodAzienda=" & wview.GetRowCellValue(e.RowHandle, wview.Columns("Codice")).ToString)

        If totalRows Is DBNull.Value Then
            totalRows = 0
        End If

        ' The comparison relies on late binding, since totalRows is an Object.
        If totalRows <= 0 Then
            EnvLocalTmp.EnvConnOpen("Merger" & wview.GetRowCellValue(e.RowHandle, wview.Columns("Codice")).ToString.PadLeft(3, "0"c))

            ' If the Merger connection could not be opened, nothing is imported and the company
            ' expands with whatever is already loaded.
            If EnvLocalTmp.EnvConnState <> ConnectionState.Closed Then

                If CodiceStruttura = -1 Then
                    If Natura = CType(Nothing, TabelleTeste.NaturaTabella) Then
                        prvTesteBilanciTemp = New DETabelleBilanci(EnvLocalTmp.Conn, "SelezionaNotaTemp", wview.GetRowCellValue(e.RowHandle, wview.Columns("Codice")))
                    Else
                        If IsNotaXBRL Then
                            prvTesteBilanciTemp = New DETabelleBilanci("SelezionaNotaTemp", EnvLocalTmp.Conn, wview.GetRowCellValue(e.RowHandle, wview.Columns("Codice")))
                        Else
                            prvTesteBilanciTemp = New DETabelleBilanci(EnvLocalTmp.Conn, "SelezionaNotaTemp", wview.GetRowCellValue(e.RowHandle, wview.Columns("Codice")), Natura)
                        End If
                    End If
                Else
                    prvTesteBilanciTemp = New DETabelleBilanci(EnvLocalTmp.Conn, "SelezionaNotaTemp", wview.GetRowCellValue(e.RowHandle, wview.Columns("Codice")), CodiceStruttura, Ambito)
                End If

                prvTesteBilanciTemp.GetTable()

                ' The company code and the staging statements are passed to the periods table
                ' before they are merged into prvTesteBilanci.
                prvPeriodiTmp.TrovaPeriodiBilanci(wview.GetRowCellValue(e.RowHandle, wview.Columns("Codice")), prvTesteBilanciTemp)
                prvTesteBilanci.ImportFrom(prvTesteBilanciTemp)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Apre la lista delle tabelle contenute in un bilancio
    ''' </summary>
    ''' <param name="sender">Datagrid, origine dell'evento</param>
    ''' <param name="e">Argomenti dell'evento</param>
    ''' <remarks>Visualizza la lista delle Tabelle contenute in un bilancio</remarks>
    Private Sub BilanciView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BilanciView.DoubleClick

        Dim TbView As GridView
        Dim w As New ElencoTabelle
        ' The sender is the statement-level view, so the focused row's Codice becomes the list's
        ' CodEntitaColl.
        TbView = CType(sender, GridView)

        w.AppEnv = AppEnv
        w.Natura = Natura
        w.CodEntitaColl = TbView.GetRowCellValue(TbView.FocusedRowHandle, TbView.Columns("Codice"))
        w.Conn = EnvLocalTmp.Conn
        w.CodAzienda = TbView.GetRowCellValue(TbView.FocusedRowHandle, TbView.Columns("CodAzienda"))

        ' The list is modal; on OK the form hides, passes the chosen rows and the last opened
        ' Merger connection, then closes. On any other result it stays open.
        w.ShowDialog()

        If w.DialogResult = DialogResult.OK Then
            Visible = False
            RaiseEvent SelectedRows(w.Rows, EnvLocalTmp.Conn)
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Apre il controllo di visualizzazione della tabella/nota selezionata
    ''' </summary>
    ''' <param name="sender">Datagrid, origine dell'evento</param>
    ''' <param name="e">Argomenti dell'evento</param>
    ''' <remarks>Lancia l'evento <c>SelectedRow</c></remarks>
    Private Sub TabelleView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabelleView.DoubleClick
        Dim GV As GridView = CType(sender, GridView)
        ' A null row, for example from a double-click away from a data row, raises no event, but
        ' the form still closes below.
        Dim r As DataRow = GV.GetDataRow(GV.FocusedRowHandle)
        If r IsNot Nothing Then
            ' The statement is looked up by its code and company among those of every company
            ' expanded so far.
            Descrizione_Bilancio = prvTesteBilanci.SelectRow("Codice = '" & r("BilancioID") & "' AND CodAzienda = " & r("CodAzienda"))(0)("DescBilancio")
            ' The period is matched on Codice alone and the first match is taken; its Mese and
            ' Esercizio are joined with a slash.
            Dim new_periodo As DataRow = prvPeriodiTmp.SelectRow("Codice = '" & r("Periodo") & "'")(0)
            Descrizione_Periodo = new_periodo("Mese").ToString & "/" & new_periodo("Esercizio").ToString
            ' CType turns CheckState into Boolean: Unchecked (0) becomes False, while Checked and
            ' Indeterminate become True.
            RaiseEvent SelectedRow(r, EnvLocalTmp, CType(CheckBox1.CheckState, Boolean), CType(CheckBox2.CheckState, Boolean))
        End If
        Me.Close()

    End Sub

    ''' <summary>
    ''' Gestisce la chiusura del form
    ''' </summary>
    ''' <param name="sender">Form</param>
    ''' <param name="e">Argomenti dell'evento</param>
    Private Sub SelezionaBilancio_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing


    End Sub

#End Region

#Region " Public Methods "

#End Region

    ''' <summary>
    ''' Each detail view is created when first expanded, so its captions, widths and editors are set
    ''' here by level name rather than in Load.
    ''' </summary>
    Private Sub AppGrid1_ExpandingDetailView(ByVal e As DevExpress.XtraGrid.ViewOperationEventArgs) Handles AppGrid1.ExpandingDetailView

        If e.View.LevelName = "AziendePeriodi" Then
            CType(e.View, GridView).Columns("Mese").Width = 300
            CType(e.View, GridView).Columns("Mese").ColumnEdit = AppGrid1.LookUpEdit_Interno

            ' Both Esercizio and Mese sort descending, so the latest periods come first, and both
            ' are left-aligned.
            CType(e.View, GridView).Columns("Esercizio").SortOrder = ColumnSortOrder.Descending
            CType(e.View, GridView).Columns("Mese").SortOrder = ColumnSortOrder.Descending
            SetColumnStyle(CType(e.View, GridView), CType(e.View, GridView).Columns("Esercizio"))
            SetColumnStyle(CType(e.View, GridView), CType(e.View, GridView).Columns("Mese"))
        End If

        If e.View.LevelName = "PeriodiBilanci" Then
            CType(e.View, GridView).Columns("DescBilancio").Caption = "Bilancio"
        End If

        If e.View.LevelName = "BilanciTabelle" Then
            CType(e.View, GridView).Columns("Descrizione").Width = 300
            CType(e.View, GridView).Columns("CodInterno").Caption = "Codice"
            CType(e.View, GridView).Columns("Descrizione").Caption = "Tabella"
        End If
    End Sub

    ''' <summary>
    ''' A column with no style gets the shared "HAlignmentNear" style, with its horizontal-alignment
    ''' option enabled, by name. Every column styled here therefore shares one style object, and
    ''' LayoutChanged redraws the view with it.
    ''' </summary>
    Private Sub SetColumnStyle(ByVal GW As GridView, ByVal c As GridColumn)
        Dim newstyle As ViewStyle

        If (c.Style Is Nothing) Then
            newstyle = Me.AppGrid1.ListDataGrid.Styles("HAlignmentNear")
            newstyle.Options = StyleOptions.UseHorzAlignment
            c.StyleName = newstyle.StyleName
        End If

        c.Style.HAlignment = HorzAlignment.Near

        GW.LayoutChanged()
    End Sub

    ''' <summary>
    ''' Notes load per statement in the same way companies load statements: they are counted in
    ''' prvNota and read from the Merger database only when none are present.
    ''' </summary>
    Private Sub BilanciView_MasterRowExpanding(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.MasterRowCanExpandEventArgs) Handles BilanciView.MasterRowExpanding
        If UseTabelleView Then
            Exit Sub
        End If

        ' sender is late-bound, and And does not short-circuit, so both conditions are always
        ' evaluated.
        If sender.LevelName = "PeriodiBilanci" And sender.GetRowCellValue(e.RowHandle, sender.Columns("Codice")) IsNot Nothing Then

            If prvNota Is Nothing Then
                Exit Sub
            End If

            Dim totalRows As Object
            ' For company 7 and statement 12 the filter is "CodAzienda=7 And BilancioID=12".
            totalRows = prvNota.GetDataTable.Compute("COUNT(CodAzienda)", "CodAzienda=" _
                                                           & sender.GetRowCellValue(e.RowHandle, sender.Columns("CodAzienda")).ToString _
                                                           & " And BilancioID=" _
                                                           & sender.GetRowCellValue(e.RowHandle, sender.Columns("Codice")).ToString)


            If totalRows Is DBNull.Value Then
                totalRows = 0
            End If

            If totalRows <= 0 Then
                EnvLocalTmp.EnvConnOpen("Merger" & sender.GetRowCellValue(e.RowHandle, sender.Columns("CodAzienda")).ToString.PadLeft(3, "0"c))

                ' The constructor choice mirrors Load: company and statement codes alone, then
                ' with Natura, or with the structure code placed between them.
                If Me.CodiceStruttura = -1 Then
                    If Natura = CType(Nothing, TabelleTeste.NaturaTabella) Then
                        prvNotaTemp = New DETabelleNota(EnvLocalTmp.Conn, "SelezionaNotaTemp", sender.GetRowCellValue(e.RowHandle, sender.Columns("CodAzienda")), sender.GetRowCellValue(e.RowHandle, sender.Columns("Codice")))
                    Else
                        prvNotaTemp = New DETabelleNota(EnvLocalTmp.Conn, "SelezionaNotaTemp", CInt(sender.GetRowCellValue(e.RowHandle, sender.Columns("CodAzienda"))), CInt(sender.GetRowCellValue(e.RowHandle, sender.Columns("Codice"))), Natura)
                    End If
                Else
                    prvNotaTemp = New DETabelleNota(EnvLocalTmp.Conn, "SelezionaNotaTemp", CInt(sender.GetRowCellValue(e.RowHandle, sender.Columns("CodAzienda"))), Me.CodiceStruttura, CInt(sender.GetRowCellValue(e.RowHandle, sender.Columns("Codice"))))
                End If

                prvNotaTemp.GetTable()
                ' The staging notes are merged into prvNota, the table bound to the tables level,
                ' so the expanding row then shows them.
                prvNota.ImportFrom(prvNotaTemp)
            End If
        End If
    End Sub

End Class
End Namespace
