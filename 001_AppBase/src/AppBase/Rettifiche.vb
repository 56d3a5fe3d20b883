' Manages the adjustment headers (RettificheTeste) and their account lines (RettificheRighe) of
' one balance sheet in a master-detail grid, linked on BilancioID and Numero. The rules change
' with GruppoRettifiche. Callers must set AppEnv, BilancioID, CodiceTraduzione, CodiceStruttura
' and GruppoRettifiche before the form loads, because the Load handler builds both data objects
' from them. The inherited data-entry cycle calls AfterExecDataEntryCommand, and the grid calls
' CheckRowType on every row change; together they use the fields Numero, DettaglioRettifica and
' the extra toolbar button to decide when lines of the open header may be edited. New lines come
' from the account picker SelCon, or are copied from another balance through SelezionaBilancio and
' then SelezionaRettifiche. After a delete, CalcoloTotali recomputes each header's EffettoSu
' values from its lines.
Imports AppComponents
Imports AppDb
Imports AppDBBaseClass
Imports AppObject
Imports AppWindows

Namespace AppBase
Public Class Rettifiche
	Inherits MultiplePageForm

#Region "Dichiarazioni"

	''' <summary>
	''' Header data object; Load assigns the line object to its RettificheRighe property, so the two
	''' stay linked.
	''' </summary>
	Private RettificheTeste As DERettificheTeste
	Private RettificheRighe As DERettificheRighe
	''' <summary>
	''' Supplies the Codice of every new line; Load loads counter 7 and each insert reads
	''' GetCounterValue(1).
	''' </summary>
	Private prvContatore As Contatore

	''' <summary>
	''' Adjustment types filtered to the current group; the same table feeds the grid's Tipo column
	''' and LookUpTipoRettifiche.
	''' </summary>
	Private ElencoTipiRettifiche As RettificheTipiGruppiTrad
	Private Stili As AppDBBaseClass.Stili
	''' <summary>
	''' True while the focused grid row is a line rather than a header. CheckRowType sets it, and so
	''' does answering Yes in the ambiguous-insert prompt; insert and delete handlers read it to
	''' decide what they act on.
	''' </summary>
	Private DettaglioRettifica As Boolean = False
	''' <summary>
	''' Numero of the header open for line editing. -1 means none, and every return to READ_RECORD
	''' resets it to -1.
	''' </summary>
	Private Numero As Integer = -1
	''' <summary>
	''' Header Numero captured just before a picker opens, so lines inserted from the picker's
	''' events attach to that header even if the grid focus changes meanwhile.
	''' </summary>
	Private bckNumero As Integer = -1
	''' <summary>
	''' Set only by the button in the Conto/Sottoconto cells, so the next SelCon selection
	''' overwrites the current line instead of appending one. The first selection clears it.
	''' </summary>
	Private ModificaSottoconto As Boolean = False
	''' <summary>
	''' Master row handle remembered when the user chooses to insert lines, so that row can be
	''' expanded once lines are added; -1 means nothing to expand.
	''' </summary>
	Private RowHandle As Integer = -1
	''' <summary>
	''' Selection mode, 1 or 2 depending on the menu item used, handed on to SelezionaRettifiche
	''' once a balance is chosen.
	''' </summary>
	Private TipoSelezioneBase As Integer = 0
	Protected WithEvents wGridView As DevExpress.XtraGrid.Views.Grid.GridView
	''' <summary>
	''' Company list for the CodAziendaA lookup; it is filled only for the two intercompany groups.
	''' </summary>
	Private ElencoAziende As AppDBBaseClass.Aziende

	''' <summary>
	''' Outputs of CalcoloTotali, read right after each call while headers are rewritten.
	''' </summary>
	Private prvEffettoSuPNTotale As Decimal = 0
	Private prvEffettoSuUTotale As Decimal = 0
	Private prvEffettoSuPN As Decimal = 0
	Private prvEffettoSuU As Decimal = 0

	''' <summary>
	''' Declared WithEvents so the SelectedRow and CopiaRettifica handlers below run when these
	''' dialogs raise them.
	''' </summary>
	Private WithEvents SelCon As SelezionaConto
	Private WithEvents SelBil As SelezionaBilancio
	Private WithEvents frmSelRettifiche As SelezionaRettifiche
	Private WithEvents prvGridView As DevExpress.XtraGrid.Views.Grid.GridView
	''' <summary>
	''' Single button editor shared by the Conto and Sottoconto line cells. Its text cannot be
	''' typed, so accounts change only through the picker.
	''' </summary>
	Private WithEvents beConto As DorleMex.XtraEditors.Repository.RepositoryItemButtonEdit

#End Region

#Region "Dichiarazioni Pubbliche"

	Public AppEnv As AppObject.AppEnv
	Public BilancioID As Integer
	Public CodiceStruttura As Integer
	Public CodiceTraduzione As Integer
	Public GruppoRettifiche As DERettificheTeste.GruppiRettifiche
	''' <summary>
	''' When True, Load disables the first three command toolbar buttons.
	''' </summary>
	Public BloccaBilancio As Boolean = False

#End Region

	Private ResourceMgr As System.Resources.ResourceManager
	Private btnSeparator1 As System.Windows.Forms.ToolBarButton
	Private btnRettifiche As System.Windows.Forms.ToolBarButton

#Region " Codice generato da Progettazione Windows Form "

	Public Sub New()
		Me.New(Nothing)
	End Sub

	Public Sub New(ByRef Language As String)
		MyBase.New(Language)

		' Every caption, message and column list in this form is read from this resource set.
		ResourceMgr = New Resources.ResourceManager("AppBase._Rettifiche", Reflection.Assembly.GetExecutingAssembly)
		' With no language, the thread keeps its current UI culture. An unknown culture name only
		' shows a message, and construction continues.
		If Not Language Is Nothing Then
			'Group the 2 characters into a CultureInfo to pass to the CurrentUICulture property
			Try
				Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(Language)
			Catch
				MessageBox.Show("The language you have selected is not avaiable!" + ControlChars.CrLf + "The application will use the default language", "Application message", MessageBoxButtons.OK, MessageBoxIcon.Error)
			End Try
		End If

		'Chiamata richiesta da Progettazione Windows Form.
		InitializeComponent()

	End Sub

#End Region

#Region "Gestione Eventi"

	Private Sub Rettifiche_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' All setup runs only at run time; in the designer the form stays as InitializeComponent
		' builds it.
		If Me.DesignMode Then
		Else
			Me.DatiRettifica.Size = Me.RicercaPanel.Size

			' The separator and drop-down button are built once here. They are added to
			' ConfToolBar only while a header is open for line editing, and removed otherwise;
			' clicking the button opens the account picker.
			Me.btnSeparator1 = New ToolBarButton
			Me.btnSeparator1.Style = ToolBarButtonStyle.Separator
			Me.btnRettifiche = New ToolBarButton
			Me.btnRettifiche.Style = ToolBarButtonStyle.DropDownButton
			Me.btnRettifiche.DropDownMenu = Me.ContextMenu1
			Me.btnRettifiche.Text = Me.ResourceMgr.GetObject("InserisciRiga")
			' The image is appended, so its index is the last one in ImageList1.
			Me.ImageList1.Images.Add(Me.ImageList2.Images.Item(0))
			Me.btnRettifiche.ImageIndex = Me.ImageList1.Images.Count - 1

			Me.ConfToolBar.ButtonSize = Nothing
			Me.SetDropDownButton(0, Me.ContextMenu2)
			Me.Connection = Me.AppEnv.EnvConnGlobal.Conn

			' Table 7 is copied to the local connection when chkLoadTab reports it, and both data
			' objects below read from EnvConnLocal.
			If Me.AppEnv.EnvTabManager.chkLoadTab(7) Then
				Me.AppEnv.EnvTabManager.CopyTab(7)
			End If

			RettificheRighe = New DERettificheRighe(Me.AppEnv.EnvConnLocal.Conn, "RettificheRighe", Me.BilancioID, Me.CodiceTraduzione, Me.GruppoRettifiche)
			RettificheTeste = New DERettificheTeste(Me.AppEnv.EnvConnLocal.Conn, "RettificheTeste", Me.BilancioID, Me.GruppoRettifiche)
			RettificheTeste.RettificheRighe = RettificheRighe

			' For these three groups, headers may be saved even when their lines do not balance.
			If GruppoRettifiche = DERettificheTeste.GruppiRettifiche.ContiOrdine Or _
				GruppoRettifiche = DERettificheTeste.GruppiRettifiche.Intercompany Or _
				GruppoRettifiche = DERettificheTeste.GruppiRettifiche.Intercompany_ContiOrdine Then
				'Permetto l'inserimento di rettifiche non quadrate
				RettificheTeste.SetQuadratura = False
			End If

			' The header object is the master, and the line object is registered as detail
			' relation "Rettifiche_Righe"; both are matched on BilancioID and Numero.
			Me.DataSource = RettificheTeste
			Me.HideListGridColumnList("BilancioID,TotaleAvere,TotaleDare,EffettoSuPN,EffettoSuU,EffettoSuPNTotale,EffettoSuUTotale,Abilita,Note,StileID")
			Me.MasterFieldsList = "BilancioID,Numero"
			Me.DetailFieldsList = "BilancioID,Numero"
			Me.DetailDataSource("Rettifiche_Righe", 1) = RettificheRighe

			' The two groups with ContiOrdine in their name hide Avere and Saldo. The two
			' intercompany groups keep CodAziendaA visible, and every group hides CodAziendaDa.
			Select Case GruppoRettifiche
				Case DERettificheTeste.GruppiRettifiche.ContiOrdine
					Me.HideDetailListGridColumnList("Codice,BilancioID,Numero,Avere,Saldo,Escludi,CodAziendaDa,CodAziendaA")
				Case DERettificheTeste.GruppiRettifiche.Intercompany
					Me.HideDetailListGridColumnList("Codice,BilancioID,Numero,Escludi,CodAziendaDa")
				Case DERettificheTeste.GruppiRettifiche.Intercompany_ContiOrdine
					Me.HideDetailListGridColumnList("Codice,BilancioID,Numero,Avere,Saldo,Escludi,CodAziendaDa")
				Case Else
					Me.HideDetailListGridColumnList("Codice,BilancioID,Numero,Escludi,CodAziendaDa,CodAziendaA")
			End Select

			Me.LockGridColumnList = "Numero,Tipo,Descrizione"
			' Line account columns stay locked in the grid; the beConto picker is the only way to
			' change them.
			Me.LockDetailGridColumnList = "Conto,Sottoconto,TipoConto"

			Me.ElencoTipiRettifiche = New RettificheTipiGruppiTrad(Me.AppEnv.EnvConnGlobal.Conn, "TipiGruppo", Me.AppEnv.EnvLanguageCode)
			' CInt turns the enum into its number, so the filter text keeps only types of the
			' current group.
			Me.ElencoTipiRettifiche.WhereString = "Gruppo = " & CInt(Me.GruppoRettifiche)
			Me.ElencoTipiRettifiche.GetTable()

			ListGrid.LookUpEdit_Interno.Properties.LookUpData.DataSource = Me.ElencoTipiRettifiche.GetDataTable
			ListGrid.LookUpEdit_Interno.Properties.PopulateColumns()
			ListGrid.LookUpEdit_Interno.Properties.LookUpData.DisplayField = "Descrizione"
			ListGrid.LookUpEdit_Interno.Properties.LookUpData.KeyField = "Tipo"
			ListGrid.LookUpEdit_Interno.Properties.NullString = "(Nessuno)"
			Me.ListGrid.MasterView.Columns("Tipo").ColumnEdit = Me.ListGrid.LookUpEdit_Interno

			Me.LookUpTipoRettifiche.Properties.LookUpData.DataSource = Me.ElencoTipiRettifiche.GetDataTable
			Me.LookUpTipoRettifiche.Properties.PopulateColumns()
			Me.LookUpTipoRettifiche.Properties.LookUpData.DisplayField = "Descrizione"
			Me.LookUpTipoRettifiche.Properties.LookUpData.KeyField = "Tipo"
			' Gruppo and Tipo are hidden in the drop-down list, so only Descrizione shows while
			' Tipo remains the stored key.
			Me.LookUpTipoRettifiche.Properties.LookUpData.ListFields.Item("Gruppo").Visible = False
			Me.LookUpTipoRettifiche.Properties.LookUpData.ListFields.Item("Tipo").Visible = False
			Me.LookUpTipoRettifiche.Properties.NullString = "(Nessuno)"
			Me.LookUpTipoRettifiche.Properties.LookUpData.ListFields.Item("Descrizione").Caption = "Tipo Rettifiche"

			BindPanel(Me.ResourceMgr.GetObject("pnlRettifiche"), Me.DatiRettifica, 0)
			Me.BindComponent(Me.txtNumero, "Text", "Numero", True)
			Me.BindComponent(Me.LookUpTipoRettifiche, "EditValue", "Tipo")
			Me.BindComponent(Me.txtDescrizione, "Text", "Descrizione")
			Me.BindComponent(Me.Note, "EditValue", "Note")
			Me.BindComponent(Me.EffettoSuPNTot, "Text", "EffettoSuPNTotale", True)
			Me.BindComponent(Me.EffettoSuUTot, "Text", "EffettoSuUTotale", True)
			Me.BindComponent(Me.EffettoSuPN, "Text", "EffettoSuPN", True)
			Me.BindComponent(Me.EffettoSuU, "Text", "EffettoSuU", True)

			' ExpandingDetailView configures each line view as it opens. RowChanged updates the
			' header/line state on every focus change.
			AddHandler ListGrid.ExpandingDetailView, AddressOf Me.MyDetailView
			AddHandler ListGrid.RowChanged, AddressOf Me.CheckRowType

			Me.prvContatore = New Contatore(Me.AppEnv.EnvConnGlobal.Conn, "Contatori")
			' Counter 7 must be loaded before any GetCounterValue call numbers a new line.
			Me.prvContatore.GetCounter(7)

			ListGrid.ColumnWidthList = "30,60,200"
			' Widths for the line relation; the previous line sets the header grid.
			ListGrid.ColumnWidthList(Me.RelationName) = "60,40,20,200,80,80"

			' SetFocusedRow clears the focus to -1 and returns the old handle. Assigning it back
			' is then a real change of focused row, so the focus handlers run for it.
			If Me.ListGrid.GridView2.RowCount > 0 Then
				Me.ListGrid.GridView2.FocusedRowHandle = Me.SetFocusedRow
			End If

			Select Case GruppoRettifiche
				Case DERettificheTeste.GruppiRettifiche.ContiOrdine	'Conto d'Ordine
					Me.Text = Me.ResourceMgr.GetObject("frmText02")
					Me.GroupBox1.Visible = False
				' Intercompany groups hide the amount boxes and enlarge Note. User group 0 loads
				' every company; other users load only companies tied to their UserID.
				Case DERettificheTeste.GruppiRettifiche.Intercompany, DERettificheTeste.GruppiRettifiche.Intercompany_ContiOrdine
					Me.Text = Me.ResourceMgr.GetObject("frmText01")
					Me.Label5.Visible = False
					Me.GroupBox1.Visible = False
					Me.GroupBox2.Visible = False
					Me.Note.Height = 256
					Me.Note.Anchor = AnchorStyles.Bottom + AnchorStyles.Left + AnchorStyles.Right + AnchorStyles.Top
					If Me.AppEnv.EnvUser.UserGroup = 0 Then
						Me.ElencoAziende = New AppDBBaseClass.Aziende(Me.AppEnv.EnvConnGlobal.Conn, "Aziende")
					Else
						Me.ElencoAziende = New AppDBBaseClass.Aziende(Me.AppEnv.EnvConnGlobal.Conn, "Aziende", Me.AppEnv.EnvUser.UserID)
					End If
					Me.ElencoAziende.FieldsNameList = "Codice,CodAzienda,CodiceEsterno,RagioneSociale"
					Me.ElencoAziende.OrderFieldsList = "RagioneSociale"
					Me.ElencoAziende.GetTable()

					Dim Codice() As Data.DataRow
					' The current company's row is deleted from the lookup table, so it is not
					' offered as CodAziendaA on a line.
					Codice = Me.ElencoAziende.GetDataTable.Select("Codice = " & Me.AppEnv.EnvAziende.AziendaCorrente)
					If Codice.Length > 0 Then Codice(0).Delete()
				Case Else
					' Among the remaining groups, only Società hides GroupBox1.
					Me.GroupBox1.Visible = IIf(GruppoRettifiche = DERettificheTeste.GruppiRettifiche.Società, False, True)
			End Select

			ListGrid.ListDataGrid.Styles.AddReplace("FocusedCell", New DorleMex.Utils.ViewStyle("FocusedCell", ""))

			Me.Stili = New AppDBBaseClass.Stili(Me.AppEnv.EnvConnGlobal.Conn, "Stili")
			' Only styles with a negative Codice are loaded. Each becomes a format condition that
			' applies the style named after its Codice to header rows whose StileID equals that
			' Codice.
			Me.Stili.WhereString = "Codice<0"
			Me.Stili.GetTable()
			ListGrid.LoadStyles(Me.Stili)

			ListGrid.ColumnCaptionList = Me.ResourceMgr.GetObject("ColumnCaptionList")

			Dim Riga As Data.DataRow
			For Each Riga In Me.Stili.GetDataTable.Rows
				Dim fcStile As New DevExpress.XtraGrid.StyleFormatCondition(DevExpress.XtraGrid.FormatConditionEnum.Equal, Nothing, Riga.Item("Codice").ToString, Riga.Item("Codice"), 0, CType(Me.ListGrid.MainView, DevExpress.XtraGrid.Views.Grid.GridView).Columns("StileID"), True)
				ListGrid.GridView2.FormatConditions.Add(fcStile)
			Next

			Me.beConto = New DorleMex.XtraEditors.Repository.RepositoryItemButtonEdit
			Me.beConto.Properties.AllowFocused = False
			Me.beConto.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.NoBorder
			Me.beConto.Properties.ButtonsBorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.HotFlat
			Me.beConto.Properties.TextEditStyle = DorleMex.XtraEditors.Controls.TextEditStyles.DisableTextEditor
			' A locked balance (BloccaBilancio) disables the first three command buttons; the rest
			' of the form still loads.
			Me.CmdToolBar.Buttons.Item(0).Enabled = Not Me.BloccaBilancio
			Me.CmdToolBar.Buttons.Item(1).Enabled = Not Me.BloccaBilancio
			Me.CmdToolBar.Buttons.Item(2).Enabled = Not Me.BloccaBilancio
		End If
	End Sub

	''' <summary>
	''' Returns the focused handle after moving the view's focus to -1; the caller then restores it.
	''' </summary>
	Private Function SetFocusedRow() As Integer
		Dim FocusedRowHandle As Integer
		FocusedRowHandle = Me.ListGrid.GridView2.FocusedRowHandle
		Me.ListGrid.GridView2.FocusedRowHandle = -1
		Return FocusedRowHandle
	End Function

	''' <summary>
	''' Runs each time a line view expands. It sets sums, currency format, captions and sorting, and
	''' for intercompany groups a company lookup on CodAziendaA. It stores the view in wGridView, so
	''' the ShownEditor and CellValueChanged handlers act on the most recently expanded view.
	''' </summary>
	Public Sub MyDetailView(ByVal e As DevExpress.XtraGrid.ViewOperationEventArgs)

		wGridView = e.View
		wGridView.BehaviorOptions = wGridView.BehaviorOptions Or DevExpress.XtraGrid.Views.Grid.BehaviorOptionsFlags.CopyToClipboardWithColumnHeaders Or DevExpress.XtraGrid.Views.Grid.BehaviorOptionsFlags.AllowFixedGroups Or DevExpress.XtraGrid.Views.Grid.BehaviorOptionsFlags.AllowIncrementalSearch
		wGridView.ViewOptions = wGridView.ViewOptions Or DevExpress.XtraGrid.Views.Grid.ViewOptionsFlags.FooterInFixedColumn Or DevExpress.XtraGrid.Views.Grid.ViewOptionsFlags.ShowIndicator

		wGridView.Columns("Avere").SummaryItem.SummaryType = DevExpress.XtraGrid.SummaryItemType.Sum
		wGridView.Columns("Avere").SummaryItem.DisplayFormat = ResourceMgr.GetObject("Totale") & " {0:#,##0.#####}"
		Dim prvStr As String = wGridView.Columns("Avere").SummaryItem.SummaryValue

		wGridView.Columns("Dare").SummaryItem.SummaryType = DevExpress.XtraGrid.SummaryItemType.Sum
		wGridView.Columns("Dare").SummaryItem.DisplayFormat = ResourceMgr.GetObject("Totale") & " {0:#,##0.#####}"
		prvStr = wGridView.Columns("Dare").SummaryItem.SummaryValue

		wGridView.Columns("Saldo").SummaryItem.SummaryType = DevExpress.XtraGrid.SummaryItemType.Sum
		wGridView.Columns("Saldo").SummaryItem.DisplayFormat = ResourceMgr.GetObject("Totale") & " {0:#,##0.#####}"
		prvStr = wGridView.Columns("Saldo").SummaryItem.SummaryValue

		' Amounts use the application currency format, while the footer sums use the pattern with
		' up to five decimals set above.
		wGridView.Columns("Avere").FormatType = DevExpress.XtraGrid.Columns.FormatTypeEnum.Numeric
		wGridView.Columns("Avere").FormatString = Me.AppEnv.FormatoValuta
		wGridView.Columns("Dare").FormatType = DevExpress.XtraGrid.Columns.FormatTypeEnum.Numeric
		wGridView.Columns("Dare").FormatString = Me.AppEnv.FormatoValuta
		wGridView.Columns("Saldo").FormatType = DevExpress.XtraGrid.Columns.FormatTypeEnum.Numeric
		wGridView.Columns("Saldo").FormatString = Me.AppEnv.FormatoValuta

		wGridView.Columns("Conto").Caption = ResourceMgr.GetObject("Caption_L1_Conto")
		wGridView.Columns("Sottoconto").Caption = ResourceMgr.GetObject("Caption_L1_Sottoconto")
		wGridView.Columns("TipoConto").Caption = ResourceMgr.GetObject("Caption_L1_Tipoconto")
		wGridView.Columns("Descrizione").Caption = ResourceMgr.GetObject("Caption_L1_Descrizione")
		wGridView.Columns("Dare").Caption = ResourceMgr.GetObject("Caption_L1_Dare")
		wGridView.Columns("Avere").Caption = ResourceMgr.GetObject("Caption_L1_Avere")
		wGridView.Columns("Saldo").Caption = ResourceMgr.GetObject("Caption_L1_Saldo")

		' Both cells share beConto, so its ButtonPressed handler serves either one.
		wGridView.Columns("Conto").ColumnEdit = beConto
		wGridView.Columns("Sottoconto").ColumnEdit = beConto

		' Groups that hide Avere show Dare under the amount caption instead.
		If GruppoRettifiche = DERettificheTeste.GruppiRettifiche.ContiOrdine Then
			wGridView.Columns("Dare").Caption = ResourceMgr.GetObject("Caption_L1_Importo")
		ElseIf (GruppoRettifiche = DERettificheTeste.GruppiRettifiche.Intercompany Or GruppoRettifiche = DERettificheTeste.GruppiRettifiche.Intercompany_ContiOrdine) Then
			If GruppoRettifiche = DERettificheTeste.GruppiRettifiche.Intercompany_ContiOrdine Then
				wGridView.Columns("Dare").Caption = ResourceMgr.GetObject("Caption_L1_Importo")
			End If
			' CodAziendaA becomes the first visible column; its lookup stores Codice and displays
			' CodAzienda.
			wGridView.Columns("CodAziendaA").VisibleIndex = 0
			Dim rilueAziende As New DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit
			rilueAziende.Properties.LookUpData.DataSource = Me.ElencoAziende.GetDataTable
			rilueAziende.Properties.PopulateColumns()
			rilueAziende.Properties.LookUpData.DisplayField = "CodAzienda"
			rilueAziende.Properties.LookUpData.KeyField = "Codice"
			rilueAziende.Properties.PopupWidth = 250
			rilueAziende.Properties.LookUpData.ListFields.Item("Codice").Visible = False
			rilueAziende.Properties.LookUpData.ListFields.Item("CodiceEsterno").Visible = False
			rilueAziende.Properties.LookUpData.ListFields.Item("CodAzienda").Caption = "Codice"
			rilueAziende.Properties.LookUpData.ListFields.Item("RagioneSociale").Caption = Me.ResourceMgr.GetObject("Caption_L1_Azienda")
			rilueAziende.Properties.NullString = "(Nessuna)"
			rilueAziende.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.NoBorder
			wGridView.Columns("CodAziendaA").ColumnEdit = rilueAziende
			' A column without a style gets a fresh "CodAziendaA" style, replacing any of that
			' name, so the alignment below has an object to set. The style only applies horizontal
			' alignment.
			If wGridView.Columns("CodAziendaA").Style Is Nothing Then
				ListGrid.ListDataGrid.Styles.Remove("CodAziendaA")
				Dim StyleAzienda As DorleMex.Utils.ViewStyle
				StyleAzienda = ListGrid.ListDataGrid.Styles.Add("CodAziendaA", "")
				StyleAzienda.Options = DorleMex.Utils.StyleOptions.UseHorzAlignment
				wGridView.Columns("CodAziendaA").StyleName = StyleAzienda.StyleName
			End If
			wGridView.Columns("CodAziendaA").Style.HAlignment = DorleMex.Utils.HorzAlignment.Near
			wGridView.Columns("CodAziendaA").Caption = Me.ResourceMgr.GetObject("Caption_L1_Azienda")
		End If

		' Lines are shown sorted by Codice ascending.
		wGridView.Columns("Codice").SortIndex = 1
		wGridView.Columns("Codice").SortOrder = DevExpress.XtraGrid.ColumnSortOrder.Ascending

		wGridView.BestFitColumns()
	End Sub

	''' <summary>
	''' Runs after every inherited data-entry command and checks DataEntryStatus three times in
	''' sequence. The NEW_RECORD branch can switch the form to MODIFY_RECORD, and the second check
	''' then processes that state too.
	''' </summary>
	Private Sub StruttureRighe_AfterExecDataEntryCommand() Handles MyBase.AfterExecDataEntryCommand
		If Me.DataEntryStatus = Operation.NEW_RECORD Then
			' An insert on a line does not create a header. The pending new record is undone, the
			' focused header is put in modify mode, and its Numero is recorded so that
			' CheckRowType unlocks only its lines. Lines are then added through btnRettifiche. If
			' a header is already open, nothing changes.
			If Me.DettaglioRettifica Then
				If Me.Numero = -1 Then
					Me.SetDataEntryStatus(Operation.UNDO_RECORD)								'Metto in modifica tutto perchè diversamente la set_listener mi scatena una serie di eventi che io non gradisco!!!
					Me.SetDataEntryStatus(Operation.MODIFY_RECORD)
					If Not ConfToolBar.Buttons.Contains(btnRettifiche) Then
						ConfToolBar.Buttons.Add(btnSeparator1)
						ConfToolBar.Buttons.Add(btnRettifiche)
					End If
					' Read after the undo, so it is the Numero of the existing focused header.
					Me.Numero = RettificheTeste.Item("Numero")
					Me.UnlockGrid()
					' The header panel is closed to edits while the header's lines are being
					' edited.
					Me.PanelAccessStatus(Me.DatiRettifica, False)
					Me.SetPanel(Me.RicercaPanel)
				End If
			Else
				If ConfToolBar.Buttons.Contains(btnRettifiche) Then
					ConfToolBar.Buttons.Remove(btnSeparator1)
					ConfToolBar.Buttons.Remove(btnRettifiche)
				End If
				RettificheTeste.Item("BilancioID") = Me.BilancioID
				RettificheTeste.Item("Numero") = RettificheTeste.GetNewNumero
				txtNumero.Text = RettificheTeste.Item("Numero")
				RettificheTeste.Item("Abilita") = "T"

				' For example, an Intercompany header starts with Tipo 100 and a Consolidato
				' header with Tipo 2; any group not listed leaves Tipo as it is.
				Select Case GruppoRettifiche
					Case DERettificheTeste.GruppiRettifiche.Società
						RettificheTeste.Item("Tipo") = 0
					Case DERettificheTeste.GruppiRettifiche.ContiOrdine
						RettificheTeste.Item("Tipo") = 8
					Case DERettificheTeste.GruppiRettifiche.Intercompany
						RettificheTeste.Item("Tipo") = 100
					Case DERettificheTeste.GruppiRettifiche.Intercompany_ContiOrdine
						RettificheTeste.Item("Tipo") = 101
					Case DERettificheTeste.GruppiRettifiche.Consolidato
						RettificheTeste.Item("Tipo") = 2
				End Select

				' Setting EditValue and validating makes the lookup show the default Tipo chosen
				' above.
				LookUpTipoRettifiche.EditValue = RettificheTeste.Item("Tipo")
				LookUpTipoRettifiche.DoValidate()
			End If
		End If

		' Modify mode always shows the line button and unlocks the grid, whether reached directly
		' or from the branch above.
		If Me.DataEntryStatus = Operation.MODIFY_RECORD Then
			If Not ConfToolBar.Buttons.Contains(btnRettifiche) Then
				ConfToolBar.Buttons.Add(btnSeparator1)
				ConfToolBar.Buttons.Add(btnRettifiche)
			End If

			Me.UnlockGrid()
		End If

		' Back in read mode. After a delete, every header's four effect values are recomputed from
		' the remaining lines and saved in one Update. The line-edit state is then reset and the
		' grid locked.
		If Me.DataEntryStatus = Operation.READ_RECORD Then
			If Me.OperationSelected = Operation.DELETE_RECORD Then
				RettificheTeste.MoveToFirst()
				Do While Not RettificheTeste.NoMoreRows
					Me.CalcoloTotali(RettificheTeste.Item("Numero"))
					RettificheTeste.Item("EffettoSuPN") = Me.prvEffettoSuPN
					RettificheTeste.Item("EffettoSuU") = Me.prvEffettoSuU
					RettificheTeste.Item("EffettoSuPNTotale") = Me.prvEffettoSuPNTotale
					RettificheTeste.Item("EffettoSuUTotale") = Me.prvEffettoSuUTotale
					RettificheTeste.GetNextRow()
				Loop
				RettificheTeste.Update()
			End If
			Me.Numero = -1
			Me.LockGrid()
			Me.PanelAccessStatus(Me.DatiRettifica, True)
		End If

	End Sub

	''' <summary>
	''' Handles every focused-row change. DetailLevel 0 means a header row; anything deeper is a
	''' line, and the line view is kept in prvGridView. With no header open, the header panel is
	''' editable only on header rows. While header Numero is being modified, the grid is unlocked
	''' only when the focused line or the current header has that Numero. For example, with Numero 5
	''' open, focusing a line of header 7 removes the line button and locks the grid.
	''' </summary>
	Private Sub CheckRowType(ByVal sender As Object, ByRef CurrentRow As System.Data.DataRow)
		Dim GridView As DevExpress.XtraGrid.Views.Grid.GridView = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)

		If GridView.DetailLevel = 0 Then
			Me.DettaglioRettifica = False
		Else
			Me.DettaglioRettifica = True
			Me.prvGridView = GridView
		End If

		If Me.Numero = -1 Then
			Me.PanelAccessStatus(Me.DatiRettifica, IIf(Me.DettaglioRettifica, False, True))
		Else
			If Me.DataEntryStatus = AppWindows.MultiplePageForm.Operation.MODIFY_RECORD Then
				If (Me.Numero = RettificheRighe.Item("Numero") And Not GridView.DetailLevel = 0) Or _
					Me.Numero = RettificheTeste.Item("Numero") Then
					If Not Me.ConfToolBar.Buttons.Contains(Me.btnRettifiche) Then
						ConfToolBar.Buttons.Add(Me.btnSeparator1)
						ConfToolBar.Buttons.Add(Me.btnRettifiche)
					End If

					Me.UnlockGrid()
				Else
					If ConfToolBar.Buttons.Contains(Me.btnRettifiche) Then
						ConfToolBar.Buttons.Remove(Me.btnSeparator1)
						ConfToolBar.Buttons.Remove(Me.btnRettifiche)
					End If
					Me.LockGrid()
				End If
			End If
		End If

	End Sub

	''' <summary>
	''' Asks whether the insert targets lines. Yes redirects it to lines and remembers the master
	''' row to expand later; No leaves Master and Detail as the base form set them.
	''' </summary>
	Private Sub Rettifiche_AmbiguosInsertType(ByRef Master As Boolean, ByRef Detail As Boolean, ByRef LevelName As String) Handles MyBase.AmbiguosInsertType
		If MsgBox(Me.ResourceMgr.GetObject("InfoMsg1"), MsgBoxStyle.Information Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
			Detail = True
			Master = False
			Me.DettaglioRettifica = True
			Me.RowHandle = ListGrid.GridView2.FocusedRowHandle
		End If
	End Sub

	''' <summary>
	''' Only error codes 0 and 1 show a message; any other code passes silently.
	''' </summary>
	Private Sub Rettifiche_RowValidatingError(ByVal e As AppDb.AppDbValidatingErrorEventArgs) Handles MyBase.RowValidatingError
		Select Case e.ErrorCode
			Case 0
				MsgBox(Me.ResourceMgr.GetObject("ErrorMsg1"))
			Case 1
				MsgBox(Me.ResourceMgr.GetObject("ErrorMsg2"), MsgBoxStyle.Critical)
		End Select
	End Sub

	''' <summary>
	''' The picker result is used in two ways. In replace mode, set by the cell button, the current
	''' line's account fields are overwritten, and a Nothing row leaves the line unchanged.
	''' Otherwise a new line is appended to header bckNumero with zero Dare and Avere and a Codice
	''' from the counter.
	''' </summary>
	Private Sub SelCon_SelectedRow(ByRef Row As System.Data.DataRow) Handles SelCon.SelectedRow
		If Me.ModificaSottoconto Then
			Me.ModificaSottoconto = False
			If Not Row Is Nothing Then
				RettificheRighe.Item("Conto") = Row("Conto")
				RettificheRighe.Item("SottoConto") = Row("SottoConto")
				RettificheRighe.Item("TipoConto") = Row("TipoConto")
				RettificheRighe.Item("Descrizione") = Row("Descrizione")
				RettificheRighe.Item("Escludi") = Row("Escludi")
			End If
		Else
			RettificheRighe.GetNewRow()
			RettificheRighe.Item("Codice") = Me.prvContatore.GetCounterValue(1)
			RettificheRighe.Item("BilancioID") = Me.BilancioID
			RettificheRighe.Item("Numero") = Me.bckNumero
			RettificheRighe.Item("Conto") = Row("Conto")
			RettificheRighe.Item("SottoConto") = Row("SottoConto")
			RettificheRighe.Item("TipoConto") = Row("TipoConto")
			RettificheRighe.Item("Descrizione") = Row("Descrizione")
			RettificheRighe.Item("Dare") = 0
			RettificheRighe.Item("Avere") = 0
			RettificheRighe.Item("Escludi") = Row("Escludi")

			RettificheRighe.Insert()

			Me.UnlockGrid()

			' Expands the master row remembered in the ambiguous-insert prompt, so the new line is
			' visible, then forgets it.
			If Me.RowHandle <> -1 Then
				ListGrid.GridView2.SetMasterRowExpanded(Me.RowHandle, True)
				Me.RowHandle = -1
			End If
		End If

	End Sub

#Region "Menu e ToobBar"

	''' <summary>
	''' MenuItem2 opens the balance selector in mode 2 and MenuItem1 in mode 1. Each reuses an open
	''' selector and creates a new one only if none exists or the old one was disposed.
	''' </summary>
	Protected Overridable Sub MenuItem2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
		If Me.SelBil Is Nothing OrElse Me.SelBil.IsDisposed Then
			Me.SelBil = New SelezionaBilancio
		Else
			Me.SelBil.Activate()
		End If
		Me.OpenSelezionaBilancio(Me.SelBil, 2)
	End Sub

	Protected Overridable Sub MenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
		If Me.SelBil Is Nothing OrElse Me.SelBil.IsDisposed Then
			Me.SelBil = New SelezionaBilancio
		Else
			Me.SelBil.Activate()
		End If
		Me.OpenSelezionaBilancio(Me.SelBil, 1)
	End Sub

	''' <summary>
	''' Captures the focused header's Numero before the modal dialog opens; lines copied later
	''' attach to it. The chosen balance reaches SelBil_SelectedRow.
	''' </summary>
	Protected Sub OpenSelezionaBilancio(ByRef SelBil As SelezionaBilancio, ByVal TipoSelezione As Byte)
		Me.bckNumero = RettificheTeste.Item("Numero")
		SelBil.AppEnv = Me.AppEnv
		SelBil.CodiceBilancio = Me.BilancioID
		SelBil.CodiceStruttura = Me.CodiceStruttura
		SelBil.FiltraBilanci = False
		Me.TipoSelezioneBase = TipoSelezione
		SelBil.ShowDialog()
	End Sub

	''' <summary>
	''' Opens a new SelezionaRettifiche for each chosen balance, reading through that balance's
	''' connection and Codice. It reports back through SelectedRow (add lines) or CopiaRettifica
	''' (copy a whole header).
	''' </summary>
	Protected Sub SelBil_SelectedRow(ByRef Row As System.Data.DataRow, ByRef Conn As AppDb.AppDbConnection) Handles SelBil.SelectedRow
		Me.frmSelRettifiche = New SelezionaRettifiche
		Me.frmSelRettifiche.AppEnv = Me.AppEnv
		Me.frmSelRettifiche.Conn = Conn
		Me.frmSelRettifiche.BilancioID = Row("Codice")
		Me.frmSelRettifiche.CodiceTraduzione = Me.CodiceTraduzione
		Me.frmSelRettifiche.GruppoRettifiche = Me.GruppoRettifiche
		Me.frmSelRettifiche.TipoSelezione = Me.TipoSelezioneBase
		Me.frmSelRettifiche.ShowDialog()
	End Sub

	''' <summary>
	''' Appends each chosen line to header bckNumero and renumbers it from the counter. Without
	''' AzzeraImporti, the amounts are copied and Saldo is derived; for example Dare 150 and Avere
	''' 40 give Saldo 110. A Nothing array adds nothing.
	''' </summary>
	Private Sub frmSelRettifiche_SelectedRow(ByRef Row() As System.Data.DataRow, ByRef AzzeraImporti As Boolean) Handles frmSelRettifiche.SelectedRow
		If Not Row Is Nothing Then

			Dim i As Integer

			For i = 0 To Row.Length - 1
				RettificheRighe.GetNewRow()
				RettificheRighe.Item("Codice") = Me.prvContatore.GetCounterValue(1)
				RettificheRighe.Item("BilancioID") = Me.BilancioID
				RettificheRighe.Item("Numero") = Me.bckNumero
				RettificheRighe.Item("Conto") = Row(i).Item("Conto")
				RettificheRighe.Item("SottoConto") = Row(i).Item("SottoConto")
				RettificheRighe.Item("TipoConto") = Row(i).Item("TipoConto")
				RettificheRighe.Item("Descrizione") = Row(i).Item("Descrizione")
				If AzzeraImporti Then
					RettificheRighe.Item("Dare") = 0
					RettificheRighe.Item("Avere") = 0
				Else
					RettificheRighe.Item("Dare") = Row(i).Item("Dare")
					RettificheRighe.Item("Avere") = Row(i).Item("Avere")
					RettificheRighe.Item("Saldo") = Row(i).Item("Dare") - Row(i).Item("Avere")
				End If
				RettificheRighe.Item("Escludi") = Row(i).Item("Escludi")
				RettificheRighe.Item("CodAziendaDa") = Row(i).Item("CodAziendaDa")
				RettificheRighe.Item("CodAziendaA") = Row(i).Item("CodAziendaA")
				RettificheRighe.Insert()
			Next

			Me.UnlockGrid()

			If Me.RowHandle <> -1 Then
				ListGrid.GridView2.SetMasterRowExpanded(Me.RowHandle, True)
				Me.RowHandle = -1
			End If
		End If
	End Sub

#End Region

#End Region

#Region "Gestione campi dei GridView"

	''' <summary>
	''' A bad value typed into a line cell shows no error and is stored as 0; for example, text
	''' typed into Dare becomes 0.
	''' </summary>
	Private Sub prvGridView_InvalidValueException(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.InvalidValueExceptionEventArgs) Handles prvGridView.InvalidValueException
		e.DisplayError = False
		e.Value = 0
	End Sub

	''' <summary>
	''' Outside the three unbalanced groups, a line with a nonzero Dare or Avere cannot be deleted
	''' until both are zero. Header deletes are not checked here.
	''' </summary>
	Private Sub Rettifiche_BeforeDeleteQuery(ByRef Cancel As Boolean) Handles MyBase.BeforeDeleteQuery
		If DettaglioRettifica Then
			If Not (GruppoRettifiche = DERettificheTeste.GruppiRettifiche.ContiOrdine Or _
					GruppoRettifiche = DERettificheTeste.GruppiRettifiche.Intercompany Or _
					GruppoRettifiche = DERettificheTeste.GruppiRettifiche.Intercompany_ContiOrdine) Then

				If Not (RettificheRighe.Item("Dare") = 0 And RettificheRighe.Item("Avere") = 0) Then
					Cancel = True
					MsgBox(Me.ResourceMgr.GetObject("ErrorMsg4"), MsgBoxStyle.Information)
				End If

			End If
		End If

	End Sub

	''' <summary>
	''' Copies a whole adjustment. The header gets a new Numero and is saved immediately, then each
	''' line is added under that Numero with a fresh Codice and saved, and the window state is
	''' refreshed. AzzeraImporti zeroes every amount and effect. The local Numero hides the field of
	''' the same name, which keeps tracking the open header.
	''' </summary>
	Private Sub frmSelRettifiche_CopiaRettifica(ByRef Testa As System.Data.DataRow, ByRef Righe() As System.Data.DataRow, ByRef AzzeraImporti As Boolean) Handles frmSelRettifiche.CopiaRettifica
		Dim Numero As Integer

		If Not Testa Is Nothing Then
			Numero = RettificheTeste.GetNewNumero()
			RettificheTeste.GetNewRow()

			RettificheTeste.Item("BilancioID") = Me.BilancioID
			RettificheTeste.Item("Numero") = Numero
			RettificheTeste.Item("Tipo") = Testa.Item("Tipo")
			RettificheTeste.Item("Descrizione") = Testa.Item("Descrizione")

			If AzzeraImporti Then
				RettificheTeste.Item("TotaleDare") = 0
				RettificheTeste.Item("TotaleAvere") = 0
				RettificheTeste.Item("EffettoSuPN") = 0
				RettificheTeste.Item("EffettoSuU") = 0
				RettificheTeste.Item("EffettoSuPNTotale") = 0
				RettificheTeste.Item("EffettoSuUTotale") = 0
			Else
				RettificheTeste.Item("TotaleDare") = Testa.Item("TotaleDare")
				RettificheTeste.Item("TotaleAvere") = Testa.Item("TotaleAvere")
				RettificheTeste.Item("EffettoSuPN") = Testa.Item("EffettoSuPN")
				RettificheTeste.Item("EffettoSuU") = Testa.Item("EffettoSuU")
				RettificheTeste.Item("EffettoSuPNTotale") = Testa.Item("EffettoSuPNTotale")
				RettificheTeste.Item("EffettoSuUTotale") = Testa.Item("EffettoSuUTotale")
			End If

			RettificheTeste.Item("Abilita") = Testa.Item("Abilita")
			RettificheTeste.Item("Note") = Testa.Item("Note")

			RettificheTeste.Insert()
			RettificheTeste.Update()
		End If

		Dim i As Integer

		If Not Righe Is Nothing Then

			For i = 0 To Righe.Length - 1
				RettificheRighe.GetNewRow()
				RettificheRighe.Item("Codice") = Me.prvContatore.GetCounterValue(1)
				RettificheRighe.Item("BilancioID") = Me.BilancioID
				RettificheRighe.Item("Numero") = Numero
				RettificheRighe.Item("Conto") = Righe(i).Item("Conto")
				RettificheRighe.Item("SottoConto") = Righe(i).Item("SottoConto")
				RettificheRighe.Item("TipoConto") = Righe(i).Item("TipoConto")
				RettificheRighe.Item("Descrizione") = Righe(i).Item("Descrizione")
				If AzzeraImporti Then
					RettificheRighe.Item("Dare") = 0
					RettificheRighe.Item("Avere") = 0
					RettificheRighe.Item("Saldo") = 0
				Else
					RettificheRighe.Item("Dare") = Righe(i).Item("Dare")
					RettificheRighe.Item("Avere") = Righe(i).Item("Avere")
					RettificheRighe.Item("Saldo") = Righe(i).Item("Dare") - Righe(i).Item("Avere")
				End If
				RettificheRighe.Item("Escludi") = Righe(i).Item("Escludi")
				RettificheRighe.Item("CodAziendaDa") = Righe(i).Item("CodAziendaDa")
				RettificheRighe.Item("CodAziendaA") = Righe(i).Item("CodAziendaA")
				RettificheRighe.Insert()
			Next

			RettificheRighe.Update()
		End If

		Me.RefreshWindowState()
	End Sub

	''' <summary>
	''' Sums Dare and Avere of header Rettifica's lines by TipoConto and Escludi into the four
	''' effect fields. Example with lines A Dare 100, N Avere 30 Escludi 'T', C Dare 20 Escludi 'F',
	''' and R Avere 50 Escludi 'T': EffettoSuPNTotale = (100-30)-(0-30) = 100, EffettoSuPN = 70-0 =
	''' 70, EffettoSuUTotale = 0-20 = -20, EffettoSuU = 50-20 = 30.
	''' </summary>
	Private Sub CalcoloTotali(ByVal Rettifica As String)
		Dim TotDarePN As Decimal = 0
		Dim TotAverePN As Decimal = 0
		Dim TotDarePNNon As Decimal = 0
		Dim TotAverePNNon As Decimal = 0
		Dim TotDareNP As Decimal = 0
		Dim TotAvereNP As Decimal = 0
		Dim TotDareU As Decimal = 0
		Dim TotAvereU As Decimal = 0
		Dim TotDareUNon As Decimal = 0
		Dim TotAvereUNon As Decimal = 0
		Dim prvTotDareTestata As Decimal = 0
		Dim prvTotAvereTestata As Decimal = 0
		'Calcolo PN
		TotDarePN = RettificheRighe.GetTotaleDare("(TipoConto = 'A' OR TipoConto = 'P' OR TipoConto = 'N') AND Numero = " & Rettifica)
		TotAverePN = RettificheRighe.GetTotaleAvere("(TipoConto = 'A' OR TipoConto = 'P' OR TipoConto = 'N') AND Numero = " & Rettifica)
		TotDarePNNon = RettificheRighe.GetTotaleDare("(TipoConto = 'N' AND Escludi = 'F') AND Numero = " & Rettifica)
		TotAverePNNon = RettificheRighe.GetTotaleAvere("(TipoConto = 'N' AND Escludi = 'F') AND Numero = " & Rettifica)
		TotDareNP = RettificheRighe.GetTotaleDare("TipoConto = 'N' AND Numero = " & Rettifica)
		TotAvereNP = RettificheRighe.GetTotaleAvere("TipoConto = 'N' AND Numero = " & Rettifica)

		'Calcolo U
		TotDareU = RettificheRighe.GetTotaleDare("(TipoConto = 'C' OR TipoConto = 'R') AND Escludi = 'F' AND Numero = " & Rettifica)
		TotAvereU = RettificheRighe.GetTotaleAvere("(TipoConto = 'C' OR TipoConto = 'R') AND Escludi = 'F' AND Numero = " & Rettifica)
		TotDareUNon = RettificheRighe.GetTotaleDare("(TipoConto = 'C' OR TipoConto = 'R') AND Numero = " & Rettifica)
		TotAvereUNon = RettificheRighe.GetTotaleAvere("(TipoConto = 'C' OR TipoConto = 'R') AND Numero = " & Rettifica)

		'Calo i totali della Testata
		prvTotDareTestata = RettificheRighe.GetTotaleDare("Numero = " & Rettifica)
		prvTotAvereTestata = RettificheRighe.GetTotaleAvere("Numero = " & Rettifica)

		' The Totale figure takes out every N line. EffettoSuPN takes out only N lines with
		' Escludi 'F'. The two U figures differ in whether lines with Escludi other than 'F'
		' count.
		Me.prvEffettoSuPNTotale = (TotDarePN - TotAverePN) - (TotDareNP - TotAvereNP)
		Me.prvEffettoSuUTotale = TotAvereU - TotDareU

		Me.prvEffettoSuPN = (TotDarePN - TotAverePN) - (TotDarePNNon - TotAverePNNon)
		Me.prvEffettoSuU = TotAvereUNon - TotDareUNon

	End Sub

	''' <summary>
	''' Selects the whole amount when a Dare or Avere editor opens, so typing replaces it.
	''' </summary>
	Private Sub wGridView_ShownEditor(ByVal sender As Object, ByVal e As System.EventArgs) Handles wGridView.ShownEditor
		If wGridView.FocusedColumn.FieldName = "Dare" Or wGridView.FocusedColumn.FieldName = "Avere" Then
			wGridView.ActiveEditor.SelectAll()
		End If
	End Sub

	''' <summary>
	''' Keeps Saldo = Dare - Avere on the current line; the column is made writable only for the
	''' assignment. For example, changing Dare to 200 with Avere 50 gives Saldo 150.
	''' </summary>
	Private Sub wGridView_CellValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles wGridView.CellValueChanged
		If wGridView.FocusedColumn.FieldName = "Dare" Or wGridView.FocusedColumn.FieldName = "Avere" Then
			RettificheRighe.GetDataTable.Columns("Saldo").ReadOnly = False
			RettificheRighe.Item("Saldo") = RettificheRighe.Item("Dare") - RettificheRighe.Item("Avere")
			RettificheRighe.GetDataTable.Columns("Saldo").ReadOnly = True
		End If

	End Sub

	''' <summary>
	''' The line button opens the account picker in append mode for the focused header, captured
	''' into bckNumero. Both ContiOrdine groups limit it to TipoConto "O". The picker is disposed
	''' once the modal dialog closes.
	''' </summary>
	Private Sub Rettifiche_CustomButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles MyBase.CustomButtonClick
		If e.Button.Equals(Me.btnRettifiche) Then
			Me.SelCon = New SelezionaConto
			Me.SelCon.AppEnv = Me.AppEnv
			Me.SelCon.BilancioID = Me.BilancioID
			Me.SelCon.CodiceTraduzione = Me.CodiceTraduzione
			Me.bckNumero = RettificheTeste.Item("Numero")
			If Me.GruppoRettifiche = DERettificheTeste.GruppiRettifiche.ContiOrdine Or Me.GruppoRettifiche = DERettificheTeste.GruppiRettifiche.Intercompany_ContiOrdine Then
				Me.SelCon.TipoContoParametro = "O"
			End If
			Me.SelCon.ShowDialog()
			Me.SelCon.Dispose()
		End If
	End Sub

	''' <summary>
	''' In the intercompany groups, the save is cancelled with ErrorMsg5 as soon as any row in the
	''' line table lacks CodAziendaA.
	''' </summary>
	Private Sub Rettifiche_BeforeUpdate(ByRef Cancel As Boolean) Handles MyBase.BeforeUpdate
		If (GruppoRettifiche = DERettificheTeste.GruppiRettifiche.Intercompany Or GruppoRettifiche = DERettificheTeste.GruppiRettifiche.Intercompany_ContiOrdine) And RettificheRighe.GetDataTable.Rows.Count > 0 Then
			Dim Riga As Data.DataRow
			For Each Riga In RettificheRighe.GetDataTable.Rows
				If IsDBNull(Riga.Item("CodAziendaA")) Then
					Cancel = True
					MsgBox(Me.ResourceMgr.GetObject("ErrorMsg5"), MsgBoxStyle.Critical)
					Exit For
				End If
			Next
		End If

	End Sub

	''' <summary>
	''' The cell button opens the same picker in replace mode, so the chosen account overwrites the
	''' current line.
	''' </summary>
	Private Sub beConto_ButtonPressed(ByVal sender As Object, ByVal e As DorleMex.XtraEditors.Controls.ButtonPressedEventArgs) Handles beConto.ButtonPressed
		Me.SelCon = New SelezionaConto
		Me.SelCon.AppEnv = Me.AppEnv
		Me.SelCon.BilancioID = Me.BilancioID
		Me.SelCon.CodiceTraduzione = Me.CodiceTraduzione
		If Me.GruppoRettifiche = DERettificheTeste.GruppiRettifiche.ContiOrdine Or Me.GruppoRettifiche = DERettificheTeste.GruppiRettifiche.Intercompany_ContiOrdine Then
			Me.SelCon.TipoContoParametro = "O"
		End If
		Me.ModificaSottoconto = True
		Me.SelCon.ShowDialog()
		Me.SelCon.Dispose()
	End Sub

#End Region

End Class
End Namespace
