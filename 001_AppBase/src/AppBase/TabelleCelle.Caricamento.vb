' Sets up the table-cell editing form on load. It picks the global or local connection from the
' table kind, adds toolbar buttons, and loads the cells, column labels, header, styles and a grid
' view built from them. The cell set prvCelle is both the form's data source and an input of the
' view, so the property panel and the grid preview work on the same rows. Handlers for the
' currency options, automatic calculation and focus start position are attached only at the end,
' after the editors hold their initial values, so setup does not fire them. A read-only property
' returns the current cell's content kind.
Imports Microsoft.Office.Interop

Imports AppObject
Imports AppDBBaseClass
Imports AppDb

Imports System.Resources
Imports DevExpress.XtraGrid.Columns

Namespace AppBase
    Partial Public Class TabelleCelle
        Inherits AppWindows.MultiplePageForm


        ''' <summary>
        ''' Order matters here: prvCelle must exist before VistaTabella is built from it, and the
        ''' view's GetTable must run before grid columns, editors and focus positions can be read.
        ''' </summary>
        Protected Overridable Sub TabelleCelle_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load


            ' In the designer the VisibleChanged handler is unhooked and loading stops, so no
            ' connection or resource is touched.
            If Me.DesignMode Then
                RemoveHandler VistaTabella.VisibleChanged, AddressOf VistaTabella_VisibleChanged
                Exit Sub
            End If

            ' Fills the panel below the grid's top offset, e.g. a 400-high panel with the grid at
            ' Top 30 gives a grid 370 high.
            VistaTabGrid.Width = VistaTabella.Width
            VistaTabGrid.Height = (VistaTabella.Height - VistaTabGrid.Top)
            AddToolBarButton(System.Windows.Forms.ToolBarButtonStyle.Separator)
            btnRighe = AddToolBarButton(ToolBarButtonStyle.PushButton, ResourceMgr.GetObject("btnRighe"), ImageList2.Images(0))
            btnColonne = AddToolBarButton(ToolBarButtonStyle.PushButton, ResourceMgr.GetObject("btnColonne"), ImageList2.Images(0))
            AddToolBarButton(ToolBarButtonStyle.Separator)
            btnUnioneCelle = AddToolBarButton(ToolBarButtonStyle.PushButton, ResourceMgr.GetObject("btnUnioneCelle"), ImageList2.Images(2))

            PrimaDivisa.Properties.Caption = ResourceMgr.GetObject("PrimaDivisaCap")
            SecondaDivisa.Properties.Caption = ResourceMgr.GetObject("SecondaDivisaCap")

            CalcoloAutomatico.Properties.Caption = ResourceMgr.GetObject("CalcoloAutomaticoCap")
            ' Kinds -1, -2 and -3 work on the global connection and hide automatic calculation and
            ' cell highlighting; every other kind uses the local connection and gets the Valorizza
            ' drop-down after a separator.
            If TipoTabella = -2 Or TipoTabella = -1 Or TipoTabella = -3 Then
                prvConn = AppEnv.EnvConnGlobal.Conn
                CalcoloAutomatico.Visible = False
                lEvidenziaCelle.Visible = False
                lueEvidenziaCelle.Visible = False
            Else
                prvConn = AppEnv.EnvConnLocal.Conn
                AddToolBarButton(ToolBarButtonStyle.Separator)
                ' btnValorizza is assigned only in this branch, so for kinds -1 to -3 it is not
                ' set by this method.
                btnValorizza = AddDropDownButton((ResourceMgr.GetObject("btnValorizza")), ImageList2.Images(1), ContextMenu1)
                btnValorizza.DropDownMenu = ContextMenu1
            End If
            ' Visualizzazione Bottoni: 
            Dim TipoProsp As String = XBRLTassonomieRigheNI.GetTipoProspetto(AppEnv.EnvConnGlobal.Conn, TestaTabella("CodInterno"))
            ' A TLine prospect still lets XBRL tables insert and delete columns, while row
            ' insertion and deletion stay disabled for every XBRL table.
            Dim isTLine As Boolean = TipoProsp = "TLine"
            ' MenuItem7 and MenuItem8 are hidden in all cases; their Enabled state still follows
            ' the XBRL nature.
            MenuItem7.Visible = False
            MenuItem8.Visible = False
            MenuItem7.Enabled = NaturaTabella = TabelleTeste.NaturaTabella.XBRL
            MenuItem8.Enabled = NaturaTabella = TabelleTeste.NaturaTabella.XBRL
            MIInsertRowBelow.Enabled = NaturaTabella <> TabelleTeste.NaturaTabella.XBRL
            MIInsertRowAbove.Enabled = NaturaTabella <> TabelleTeste.NaturaTabella.XBRL
            MIInsertColLeft.Enabled = NaturaTabella <> TabelleTeste.NaturaTabella.XBRL Or isTLine
            MIInsertColRight.Enabled = NaturaTabella <> TabelleTeste.NaturaTabella.XBRL Or isTLine
            MIDeleteRow.Enabled = NaturaTabella <> TabelleTeste.NaturaTabella.XBRL
            MIDeleteColumn.Enabled = NaturaTabella <> TabelleTeste.NaturaTabella.XBRL Or isTLine

            ' Cells are filtered by the table code through a bound parameter and become the form's
            ' data source, which the bound editors and the list grid follow.
            prvCelle = New DETabellaCelle(prvConn, "TabelleCelle", CodTraduzione)
            prvCelle.WhereString = "TC.Codice=?"
            prvCelle.Param(0) = CodiceTabella
            DataSource = prvCelle

            ' The label table is read first, then CreaEtichette fills it for this table code.
            prvTabelleCelleEtichette = New TabelleCelleEtichette(prvConn, "TabelleCelleEtichette", CodiceTabella)
            prvTabelleCelleEtichette.GetTable()
            prvTabelleCelleEtichette.CreaEtichette(CodiceTabella) ' Crea le etichette per le colonne sulla tabella temporanea.

            prvTesteTab = New TabelleTeste(prvConn, "TesteTab")
            ' These row and column sets are replaced below by the ones the view owns.
            prvRighe = New AppDBBaseClass.TabelleRigheCol(prvConn, "RigheTab", AppDBBaseClass.TabelleRigheCol.Tipo.Riga)
            prvCol = New AppDBBaseClass.TabelleRigheCol(prvConn, "ColonneTab", AppDBBaseClass.TabelleRigheCol.Tipo.Colonna)
            prvTesteTab.WhereString = "Codice=?"
            prvTesteTab.Param(0) = CodiceTabella
            prvTesteTab.GetTable()
            ' Copies EtichettaMax from the freshly read header into TestaTabella.
            TestaTabella.Item("EtichettaMax") = prvTesteTab.Item("EtichettaMax")

            prvVistaTab = New VistaTabella(AppEnv, prvTesteTab, prvCelle, InfoEntitaColl)

            ' Starts on the first currency, matching PrimaDivisa being checked further down.
            prvVistaTab.TipoImporto = Analizzatore.TipiImporto.PRIMA_DIVISA

            ' From here the form and the view share the same row and column sets, so changes
            ' through either are seen by both.
            prvCol = prvVistaTab.prvTabelleCol
            prvRighe = prvVistaTab.prvTabelleRighe

            VistaTabGrid.DataSource = prvVistaTab.GetTable()
            VistaTabGrid.ContextMenu = Me.ContextMenu2
            prvVistaTabView = VistaTabGrid.GridView2
            ' The filter Codice>0 leaves out code 0, so a local row (0, not-defined text) is added
            ' afterwards; its two values follow the FieldsNameList order Codice,Nome and give the
            ' Stile lookup a caption for code 0.
            prvStili = New AppDBBaseClass.Stili(AppEnv.EnvConnGlobal.Conn, "TabelleStili")
            prvStili.FieldsNameList = "Codice,Nome"
            prvStili.WhereString = "Codice>0"
            prvStili.GetTable()
            prvStili.GetDataTable().Rows.Add(New Object() {0, CStr(ResourceMgr.GetObject("NonDefinito"))})

            BindPanel(ResourceMgr.GetObject("panelProprieta"), TabellaCelle)
            BindPanel(ResourceMgr.GetObject("panelVista"), VistaTabella)
            PanelAccessStatus(TabellaCelle, True)
            PanelAccessStatus(VistaTabella, True)

            ' Each editor's EditValue is bound to the field of the same name in the current cell
            ' row, except Stile, which maps to CodStile.
            BindComponent(PosRiga, "EditValue", "PosRiga")
            BindComponent(PosCol, "EditValue", "PosCol")
            BindComponent(Me.TipoContenuto, "EditValue", "TipoContenuto")
            BindComponent(Me.Contenuto, "EditValue", "Contenuto")
            BindComponent(Me.Valore1, "EditValue", "Valore1")
            BindComponent(Me.Valore2, "EditValue", "Valore2")
            BindComponent(Me.Formula, "EditValue", "Formula")
            BindComponent(Me.FormulaControllo, "EditValue", "FormulaControllo")
            BindComponent(Me.FormulaCambio, "EditValue", "FormulaCambio")
            BindComponent(Me.DescCol, "EditValue", "DescCol")
            BindComponent(Me.AppCambioRidDec, "EditValue", "AppCambioRidDec")
            BindComponent(Me.Allineamento, "EditValue", "Allineamento")
            BindComponent(Me.NumeroDecimali, "EditValue", "NumeroDecimali")
            BindComponent(Me.Stile, "EditValue", "CodStile")
            BindComponent(Me.Bordo, "EditValue", "Bordo")

            ' Content kinds are stored as Short 1, 2 and 3; the default for new cells set later
            ' (1S) is the first entry.
            ElencoTipoContenuto.Add(New ValueDescriptionItem(1S, ResourceMgr.GetObject("ElencoTipoCont_Testo")))
            ElencoTipoContenuto.Add(New ValueDescriptionItem(2S, ResourceMgr.GetObject("ElencoTipoCont_Numerico")))
            ElencoTipoContenuto.Add(New ValueDescriptionItem(3S, ResourceMgr.GetObject("ElencoTipoCont_Valuta")))
            TipoContenuto.Properties.LookUpData.DataSource = ElencoTipoContenuto
            TipoContenuto.Properties.PopulateColumns()
            TipoContenuto.Properties.LookUpData.DisplayField = "Description"
            TipoContenuto.Properties.LookUpData.KeyField = "StoreValue"
            TipoContenuto.Properties.LookUpData.ListFields.Item("StoreValue").Visible = False

            ' The not-defined entry stores DBNull, so choosing it clears the field; the stored
            ' codes are left 1, centre 3, right 2, not in list order.
            ElencoAllineamento.Add(New ValueDescriptionItem(DBNull.Value, ResourceMgr.GetObject("NonDefinito")))
            ElencoAllineamento.Add(New ValueDescriptionItem(1S, ResourceMgr.GetObject("ElencoAllin_Sinistra")))
            ElencoAllineamento.Add(New ValueDescriptionItem(3S, ResourceMgr.GetObject("ElencoAllin_Centro")))
            ElencoAllineamento.Add(New ValueDescriptionItem(2S, ResourceMgr.GetObject("ElencoAllin_Destra")))
            Allineamento.Properties.LookUpData.DataSource = ElencoAllineamento
            Allineamento.Properties.PopulateColumns()
            Allineamento.Properties.LookUpData.DisplayField = "Description"
            Allineamento.Properties.LookUpData.KeyField = "StoreValue"
            Allineamento.Properties.LookUpData.ListFields.Item("StoreValue").Visible = False
            Allineamento.Properties.NullString = ResourceMgr.GetObject("NonDefinito")

            ' AutoCalc reaches the checkbox and the view before AggiornaVista, so the first
            ' refresh already uses it; the checkbox handler is attached later and does not fire
            ' here.
            CalcoloAutomatico.EditValue() = AutoCalc
            prvVistaTab.AutoCalc = AutoCalc
            prvVistaTab.AggiornaVista(prvCelle)

            ' FocusedColumnChanged gets two handlers on this view, this one and
            ' VistaTabView_FocusedColumnChanged further down; both run on each change.
            AddHandler prvVistaTabView.FocusedColumnChanged, AddressOf Me.RedrawHeaderAfterFocusedColumnChanged

            ' questo serve per permettere il redraw dell'header in vista grid:
            ListGrid.GridView2.BehaviorOptions = ListGrid.GridView2.BehaviorOptions And Not 131072

            ' Options are changed as bit masks: Or sets the given bits, And Not clears them,
            ' leaving the other flags as they were.
            VistaTabGrid.GridView2.ViewOptions = VistaTabGrid.GridView2.ViewOptions Or 256
            VistaTabGrid.GridView2.BehaviorOptions = VistaTabGrid.GridView2.BehaviorOptions And Not 131072
            VistaTabGrid.GridView2.ViewOptions = VistaTabGrid.GridView2.ViewOptions And Not 128 And Not 2048
            ' Focused and hidden-selection rows reuse the normal row style, so moving focus does
            ' not recolour a row.
            VistaTabGrid.GridView2.ViewStyles("FocusedRow") = VistaTabGrid.GridView2.ViewStyles("Row")
            VistaTabGrid.GridView2.ViewStyles("HideSelectionRow") = VistaTabGrid.GridView2.ViewStyles("Row")
            VistaTabGrid.GridView2.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
            VistaTabGrid.GridView2.HorzScrollVisibility = 1

            ' One memo editor creates a separate repository item for each visible column, by
            ' position 0 to VisibleColumnCount - 1, so long cell text wraps in the preview.
            Dim pm As New DorleMex.XtraEditors.Persistent.PersistentMemoEdit

            pm.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.NoBorder
            pm.WordWrap = True
            pm.Style.WordWrap = True

            For i As Integer = 0 To VistaTabGrid.GridView2.VisibleColumnCount - 1
                VistaTabGrid.GridView2.Columns(i).ColumnEdit = pm.CreateRepositoryItem()
            Next


            prvVistaTabView = VistaTabGrid.GridView2
            prvVistaTabView.BehaviorOptions = prvVistaTabView.BehaviorOptions Or 8388608
            prvVistaTabView.IndicatorWidth = 30
            prvVistaTabView.Invalidate()
            ' Default sorting is applied on the first binding level.
            LevelBindManager(0).ApplyDefaultSort = True
            AddHandler prvVistaTabView.FocusedColumnChanged, AddressOf VistaTabView_FocusedColumnChanged
            AddHandler prvVistaTabView.FocusedRowChanged, AddressOf VistaTabView_FocusedRowChanged
            ' New cells get this table's code, the translation code and text content (1) unless
            ' the user sets otherwise.
            prvCelle.LoadDefaultValue = True
            prvCelle.DefaultValues("Codice") = CodiceTabella
            prvCelle.DefaultValues("CodTraduzione") = CodTraduzione
            prvCelle.DefaultValues("TipoContenuto") = 1S
            ' The Stile lookup uses the style table including the added code-0 row, showing Nome
            ' and keeping Codice as the stored key.
            Stile.Properties.LookUpData.DataSource = prvStili.GetDataTable
            Stile.Properties.PopulateColumns()
            Stile.Properties.LookUpData.DisplayField = "Nome"
            Stile.Properties.LookUpData.KeyField = "Codice"
            Stile.Properties.LookUpData.ListFields.Item("Codice").Visible = False
            Stile.Properties.LookUpData.ListFields.Item("Nome").Caption = ResourceMgr.GetObject("StileCap_Nome")
            Stile.Properties.NullString = ResourceMgr.GetObject("NonDefinito")
            BordoLatoUp.Properties.Caption = ResourceMgr.GetObject("BordoLatoUpCap")
            BordoLatoDw.Properties.Caption = ResourceMgr.GetObject("BordoLatoDwCap")
            BordoLatoSx.Properties.Caption = ResourceMgr.GetObject("BordoLatoSxCap")
            BordoLatoDx.Properties.Caption = ResourceMgr.GetObject("BordoLatoDxCap")
            Me.LocCmdToolBar.BringToFront()
            PrimaDivisa.EditValue() = True
            prvGriglia = ListGrid.GridView2

            ListGrid.GridView2.Columns("DescCol").VisibleIndex = 3
            ' Columns in this comma-separated list are hidden in the cell list.
            HideListGridColumnList("Codice,PosRiga,PosCol,DescCol,ThereIsForm,ThereIsFormC,ThereIsFormCa,ThereIsUnion,PrevTipoCont,NumeroDecimali,CodTraduzione,TipoContenuto,Lunghezza,Larghezza,ThereIsTrad,ThereIsNum,Bordo,Allineamento,CodStile")

            ' The cell list is sorted by Cella ascending.
            ListGrid.GridView2.Columns("Cella").SortIndex = 0
            ListGrid.GridView2.Columns("Cella").SortOrder = DevExpress.XtraGrid.ColumnSortOrder.Ascending
            AddHandler Me.prvVistaTabView.HiddenEditor, AddressOf prvVistaTabView_HiddenEditor
            ' Cell info is read only now, after AggiornaVista has filled the view.
            VistaCellInfo = prvVistaTab.LeggiInfoCella()
            prvVistaTabView.ScrollStyle = prvVistaTabView.ScrollStyle Or 2
            SetPanel(VistaTabella)
            VistaTabella.Tag.value = True
            ' The caption joins the header's code and description, e.g. "T1" and "Assets" give "T1
            ' - Assets".
            Me.Text = prvTesteTab.Item("CodInterno") & " - " & prvTesteTab.Item("Descrizione")

            MostraCampoPerTipo()
            ListGrid.ColumnCaptionList = ResourceMgr.GetObject("ColumnCaptionList")

            ' FocusedColumn is read directly, so the view must have a focused column by now; these
            ' positions are the starting point for later focus changes.
            prvPosCol = prvVistaTabView.FocusedColumn.ColumnHandle ' valorizzo  con le posizioni attuali dall nuovo record nella tabella in edit
            prvPosRiga = prvVistaTabView.FocusedRowHandle
            ' Attached last so the values set above do not trigger these handlers.
            AddHandler PrimaDivisa.ValueChanged, AddressOf PrimaDivisa_ValueChanged
            AddHandler SecondaDivisa.ValueChanged, AddressOf SecondaDivisa_ValueChanged
            AddHandler CalcoloAutomatico.ValueChanged, AddressOf CalcoloAutomatico_ValueChanged
            ' Taxonomy links are read on the local connection, for the cells kept there only (the
            ' structure kinds hide the highlight, and need no company open). When NotaId is zero or
            ' negative, they are filtered by this table's CodInterno and the linked entity code.
            If prvConn Is AppEnv.EnvConnLocal.Conn Then
                ' The link set is given both connections, the note id and the table's CodInterno.
                TabelleCelleTassonomie = New TabelleCelleTassonomie(AppEnv.EnvConnLocal.Conn, "TabelleCelleTassonomie", AppEnv.EnvConnGlobal.Conn, NotaId, TestaTabella("CodInterno"))
                ' With CodInterno "T1" and entity code 5 the filter reads
                ' XBRLTabelleCelle.CodInterno = 'T1' AND BilanciTeste.Codice = 5.
                If NotaId <= 0 Then TabelleCelleTassonomie.WhereString = "XBRLTabelleCelle.CodInterno = '" + TestaTabella("CodInterno") + "'" + " AND BilanciTeste.Codice = " + CodiceEntitaColl.ToString()
                TabelleCelleTassonomie.GetTable()
            End If
            ' With XBRL management the highlight list has three choices, the third being
            ' balance-sheet taxonomies; otherwise only not-defined and formulas.
            If AppEnv.GestioneXBRL Then
                ElencoEvidenziaCelle.Add(New ValueDescriptionItem(DBNull.Value, ResourceMgr.GetObject("NonDefinito")))
                ElencoEvidenziaCelle.Add(New ValueDescriptionItem(1S, "Formule"))
                ElencoEvidenziaCelle.Add(New ValueDescriptionItem(2S, "Tassonomie di bilancio"))
            Else
                ElencoEvidenziaCelle.Add(New ValueDescriptionItem(DBNull.Value, ResourceMgr.GetObject("NonDefinito")))
                ElencoEvidenziaCelle.Add(New ValueDescriptionItem(1S, "Formule"))
            End If
            lueEvidenziaCelle.Properties.LookUpData.DataSource = ElencoEvidenziaCelle
            lueEvidenziaCelle.Properties.PopulateColumns()
            lueEvidenziaCelle.Properties.LookUpData.DisplayField = "Description"
            lueEvidenziaCelle.Properties.LookUpData.KeyField = "StoreValue"
            lueEvidenziaCelle.Properties.LookUpData.ListFields.Item("StoreValue").Visible = False
            lueEvidenziaCelle.Properties.NullString = ResourceMgr.GetObject("NonDefinito")
        End Sub

        ''' <summary>
        ''' Content kind of the current cell row; 1 when no cell set has been created yet.
        ''' </summary>
        Public ReadOnly Property LeggiTipoContenuto() As Integer
            Get
                If prvCelle IsNot Nothing Then
                    ' The field value is converted implicitly to Integer.
                    Return prvCelle.Item("TipoContenuto")
                Else
                    Return 1

                End If

            End Get
        End Property

    End Class
End Namespace
