' Lists and edits the intercompany amounts that one balance, account and sub-account holds against
' partner companies other than the current one. On load it filters the DEIntercompany rows by the
' public fields the caller sets, binds the editors to the row's columns and fills the company and
' currency lookups. The BeforeExecDataEntryCommand, BeforeUpdate and AfterExecDataEntryCommand
' handlers run around each data-entry command. They set defaults for new rows, refuse saves whose
' grid total would exceed TotaleConto in absolute value, and narrow or lock the company lookup.
' AppEnv and the filter fields must be set before the form loads.
Imports AppWindows

Namespace AppBase
Public Class Intercompany
	Inherits SinglePageForm
	''' <summary>
	''' Created in Load and assigned to DataSource, so the handlers read and write the current row
	''' through its indexer.
	''' </summary>
	Private d As DEIntercompany

	''' <summary>
	''' Source of the partner-company lookup; AfterExecDataEntryCommand rewrites its WhereString and
	''' reloads it depending on the command.
	''' </summary>
	Private prvElencoAziende As ElencoAziende
	''' <summary>
	''' Detail view whose Importo footer sum is the running total that BeforeUpdate checks against
	''' TotaleConto.
	''' </summary>
	Private wGridView As DevExpress.XtraGrid.Views.Grid.GridView
	Private prvDivise As AppDBBaseClass.Divise

	Public AppEnv As AppObject.AppEnv

	''' <summary>
	''' Load uses these fields to build its filter, and BeforeUpdate copies them into new rows, so
	''' they must be set before the form is shown.
	''' </summary>
	Public BilancioID As Integer
	Public TipoIntercompany As Integer
	Public Conto As String
	Public SottoConto As String
	Public TipoConto As String
	Public Escludi As Char
    ''' <summary>
    ''' Upper limit, in absolute value, for the sum of Importo over all rows shown.
    ''' </summary>
    Public TotaleConto As Decimal
	''' <summary>
	''' When True, Load disables the first three toolbar buttons.
	''' </summary>
	Public BloccaBilancio As Boolean = False

    Private ResourceMgr As System.Resources.ResourceManager

	Public Sub New()
		Me.New(Nothing)
	End Sub

	Public Sub New(ByRef Language As String)
				MyBase.New(Language)

		ResourceMgr = New System.Resources.ResourceManager("AppBase._Intercompany", System.Reflection.Assembly.GetExecutingAssembly)
        If Language IsNot Nothing Then
			Try
				' Set before InitializeComponent so the resources read by the designer code and by
				' ResourceMgr use this culture; an unknown culture name shows a message and keeps
				' the current culture.
				Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(Language)
			Catch
				MessageBox.Show("The language you have selected is not avaiable!" & vbCrLf & "The application will use the default language", "Application message", MessageBoxButtons.OK, MessageBoxIcon.Error)
			End Try
		End If     
		
        ' This call is required by the Windows Form Designer.
		InitializeComponent()

	End Sub

    Private Sub Intercompany_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If (AppEnv.EnvTabManager.chkLoadTab(0)) Then
            AppEnv.EnvTabManager.CopyTab(0)
        End If

		d = New DEIntercompany(AppEnv.EnvConnLocal.Conn, "Intercompany")
		' Single quotes in Conto and SottoConto are doubled so they stay inside their literals,
		' e.g. A'B becomes A''B.
		d.WhereString = "TipoIntercompany = " & CStr(TipoIntercompany) & " AND DiArea = " & "'F'" & " AND BilancioID=" & BilancioID.ToString & " AND Conto='" & Conto.ToString.Replace("'", "''") & "' AND SottoConto='" & SottoConto.ToString.Replace("'", "''") & "'"

		d.GetTable()

		DataSource = d

		HideListGridColumnList("BilancioID,Conto,SottoConto,TipoConto,AziendaSrcID,AziendaDestID,TipoIntercompany,Origine,DiArea,Escludi,ImportoSD,ImportoRettificheD,ImportoRettificheA,DivisaID,ImportoInValuta,PercCompetenza,DescrRettificaImporto,RettificaImporto")

		ListGrid.Width = 350
		ListGrid.ColumnWidthList = "70,150,120"
		ListGrid.MasterView.Columns("Importo").FormatType = DevExpress.XtraGrid.Columns.FormatTypeEnum.Numeric
		ListGrid.MasterView.Columns("Importo").FormatString = AppEnv.FormatoValuta


		wGridView = ListGrid.GridView2
		wGridView.Columns("Importo").SummaryItem.SummaryType = DevExpress.XtraGrid.SummaryItemType.Sum
		' The footer shows the localized label followed by the sum with up to five decimals, e.g.
		' 1234.5 is shown as 1,234.5.
		wGridView.Columns("Importo").SummaryItem.DisplayFormat = CStr(ResourceMgr.GetObject("Totale")) & " {0:#,##0.#####}"
		wGridView.ViewOptions = wGridView.ViewOptions Or DevExpress.XtraGrid.Views.Grid.ViewOptionsFlags.CalcSummaries
		wGridView.BehaviorOptions = (ListGrid.GridView2.BehaviorOptions Or DevExpress.XtraGrid.Views.Grid.BehaviorOptionsFlags.ShowSummariesInGroupRows)

		prvElencoAziende = New ElencoAziende(AppEnv.EnvConnLocal.Conn, "Aziende", BilancioID, Conto, SottoConto, TipoIntercompany)
		' The current company is left out, so it is not offered as its own partner.
		prvElencoAziende.WhereString = "Codice<>" & AppEnv.EnvAziende.AziendaCorrente
		prvElencoAziende.GetTable()
		LookUpAziende.Properties.LookUpData.DataSource = prvElencoAziende.GetDataTable
		LookUpAziende.Properties.PopulateColumns()
		LookUpAziende.Properties.LookUpData.DisplayField = "RagioneSociale"
		LookUpAziende.Properties.LookUpData.KeyField = "Codice"
		LookUpAziende.Properties.LookUpData.ListFields("Codice").Visible = False
		LookUpAziende.Properties.NullString = ""
		LookUpAziende.Properties.LookUpData.ListFields("RagioneSociale").Caption = CStr(ResourceMgr.GetObject("LookUpAziende_RagioneSociale"))
		LookUpAziende.Properties.LookUpData.ListFields("CodAzienda").Caption = CStr(ResourceMgr.GetObject("LookUpAziende_CodAzienda"))

		prvDivise = New AppDBBaseClass.Divise(AppEnv.EnvConnGlobal.Conn, "Divise")
		prvDivise.GetTable()
		LookUpValuta.Properties.LookUpData.DataSource = prvDivise.GetDataTable
		LookUpValuta.Properties.PopulateColumns()
		LookUpValuta.Properties.LookUpData.DisplayField = "Descrizione"
		LookUpValuta.Properties.LookUpData.KeyField = "Codice"
		LookUpValuta.Properties.LookUpData.ListFields("TabellaGlobale").Visible = False
		LookUpValuta.Properties.LookUpData.ListFields("Descrizione").Caption = CStr(ResourceMgr.GetObject("LookUpValuta_Descrizione"))
		LookUpValuta.Properties.LookUpData.ListFields("NumeroDecimali").Caption = CStr(ResourceMgr.GetObject("LookUpValuta_NumeroDecimali"))
		LookUpValuta.Properties.NullString = ""

		BindComponent(LookUpAziende, "EditValue", "AziendaDestID")
		BindComponent(txtImporto, "Text", "Importo")
		BindComponent(txtImportoSD, "Text", "ImportoSD", True)
		BindComponent(LookUpValuta, "EditValue", "DivisaID")
		BindComponent(txtImportoVal, "Text", "ImportoInValuta")

		txtImporto.Properties.FormatType = DorleMex.XtraEditors.Controls.FormatType.Numeric
		txtImporto.Properties.FormatString = AppEnv.FormatoValuta.ToString
		txtImportoSD.Properties.FormatType = DorleMex.XtraEditors.Controls.FormatType.Numeric
		txtImportoSD.Properties.FormatString = AppEnv.FormatoValuta.ToString
		txtImportoVal.Properties.FormatType = DorleMex.XtraEditors.Controls.FormatType.Numeric
		txtImportoVal.Properties.FormatString = AppEnv.FormatoValuta.ToString

		txtImporto.Reset()

		ListGrid.ColumnCaptionList = CStr(ResourceMgr.GetObject("ColumnCaptionList"))

		CmdToolBar.Buttons(0).Enabled = Not BloccaBilancio
		CmdToolBar.Buttons(1).Enabled = Not BloccaBilancio
		CmdToolBar.Buttons(2).Enabled = Not BloccaBilancio
	End Sub

    Private Sub Intercompany_BeforeUpdate(ByRef Cancel As Boolean) Handles Me.BeforeUpdate
        Dim Totale As Decimal
        Dim Valori(0) As Object

		If Me.DataEntryStatus = Operation.NEW_RECORD Then
			If d("AziendaDestID") Is DBNull.Value Then
				Cancel = True
                MsgBox(CStr(ResourceMgr.GetObject("ErrorMsg1")))
				Exit Sub
			Else
				'Ricavo il codice dell'azienda selezionata
				Valori(0) = LookUpAziende.EditValue
				' Positions prvElencoAziende on the row whose key matches the selected lookup
				' value, so the two reads below take that company's code and name.
				prvElencoAziende.SeekRow(Valori)
				d("CodAzienda") = prvElencoAziende("CodAzienda")
				d("RagioneSociale") = prvElencoAziende("RagioneSociale")

				d("BilancioID") = BilancioID
				d("Conto") = Conto
				d("SottoConto") = SottoConto
				d("TipoConto") = TipoConto
				' The footer sum does not yet include the new row, so its amount is added: a sum
				' of 800 plus a new 150 gives 950.
				Totale = wGridView.Columns("Importo").SummaryItem.SummaryValue + d("Importo")
			End If

		Else
			' On a modify the footer already holds the row's original amount, so it is swapped for
			' the new one: 800 - 100 + 250 = 950. A DBNull original counts as 0.
			Totale = wGridView.Columns("Importo").SummaryItem.SummaryValue - IIf(d("Importo", DataRowVersion.Original) Is DBNull.Value, 0, d("Importo", DataRowVersion.Original)) + d("Importo")
		End If

		' Cancel is overwritten here, so a save passes or fails only on this total check.
		Cancel = ErrTotaleIntercompany(Totale, TotaleConto)

        If Cancel Then
            MsgBox(CStr(ResourceMgr.GetObject("ErrorMsg2")))
        End If
    End Sub

	Private Sub Intercompany_AfterExecDataEntryCommand() Handles MyBase.AfterExecDataEntryCommand
		Dim i As Integer

		If Me.OperationSelected = Operation.NEW_RECORD Then
			' While inserting, the list is also limited to rows whose AziendaDestID is null. If
			' nothing remains, the lookup is made read-only and its buttons are disabled.
			prvElencoAziende.WhereString = "Codice<>" & AppEnv.EnvAziende.AziendaCorrente & " AND AziendaDestID IS NULL"
			prvElencoAziende.GetTable()
			If prvElencoAziende.NoMoreRows Then
				LookUpAziende.Properties.ReadOnly = True
				For i = 0 To LookUpAziende.Properties.Buttons.Count - 1
					LookUpAziende.Properties.Buttons(i).Enabled = False
				Next
			End If

		ElseIf Me.OperationSelected = Operation.MODIFY_RECORD Then
			' An existing row's partner company cannot be changed, so the lookup is locked while
			' modifying.
			LookUpAziende.Properties.ReadOnly = True
			For i = 0 To LookUpAziende.Properties.Buttons.Count - 1
				LookUpAziende.Properties.Buttons(i).Enabled = False
			Next
		ElseIf Me.DataEntryStatus = Operation.READ_RECORD Then
			'Se annullo un inserimento, si ricaricano i possibili Soci, poichè non è presente alcuna trigger temporanea
			prvElencoAziende.WhereString = "Codice<>" & AppEnv.EnvAziende.AziendaCorrente
			prvElencoAziende.GetTable()
		End If
	End Sub

    Private Function ErrTotaleIntercompany(ByVal Totale As Decimal, ByVal TotaleConto As Decimal) As Boolean
        Dim i As Boolean = False

        ' The signs are ignored and an equal total is allowed: a Totale of -950 against a
        ' TotaleConto of 900 returns True, while 900 against -900 returns False.
        If System.Math.Abs(Totale) > System.Math.Abs(TotaleConto) Then
            i = True
        End If

        ErrTotaleIntercompany = i
    End Function

    Private Sub Intercompany_BeforeExecDataEntryCommand() Handles MyBase.BeforeExecDataEntryCommand
        If Me.OperationSelected = Operation.NEW_RECORD Then
            ' Summaries in group rows are switched off for the insert and switched back on by the
            ' branch below when a delete or read command runs.
            wGridView.BehaviorOptions = (ListGrid.GridView2.BehaviorOptions And (Not DevExpress.XtraGrid.Views.Grid.BehaviorOptionsFlags.ShowSummariesInGroupRows))
            ' These defaults fill the new row's hidden columns. The source is the current company,
            ' DiArea is 'F' to match the Load filter, PercCompetenza is 1, and the amounts are
            ' zero.
            d.DefaultValues("AziendaSrcID") = AppEnv.EnvAziende.AziendaCorrente
            d.DefaultValues("TipoIntercompany") = TipoIntercompany
            d.DefaultValues("Escludi") = Escludi
            d.DefaultValues("Origine") = 0
            d.DefaultValues("DiArea") = "F"
            d.DefaultValues("Importo") = 0
            d.DefaultValues("ImportoSD") = 0
            d.DefaultValues("ImportoInValuta") = 0
            d.DefaultValues("PercCompetenza") = 1
            d.DefaultValues("RettificaImporto") = 0
        End If

        If Me.OperationSelected = Operation.DELETE_RECORD Or Me.OperationSelected = Operation.READ_RECORD Then
            wGridView.BehaviorOptions = (ListGrid.GridView2.BehaviorOptions Or DevExpress.XtraGrid.Views.Grid.BehaviorOptionsFlags.ShowSummariesInGroupRows)
        End If
    End Sub

	Private Sub txtImporto_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtImporto.Validated
		' An emptied amount is reset to 0 in both the row and the editor, so the total arithmetic
		' in BeforeUpdate gets a number rather than DBNull.
		If d("Importo") Is DBNull.Value Then
			d("Importo") = 0
			txtImporto.EditValue = 0
		End If
	End Sub

    Private Sub txtImportoSD_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtImportoSD.Validated
        ' Same reset to 0 for ImportoSD when its field is left empty.
        If d("ImportoSD") Is DBNull.Value Then
            d("ImportoSD") = 0
            txtImportoSD.EditValue = 0
        End If
    End Sub

    Private Sub txtImportoVal_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtImportoVal.Validated
        ' Same reset to 0 for the foreign-currency amount when its field is left empty.
        If d("ImportoInValuta") Is DBNull.Value Then
            d("ImportoInValuta") = 0
            txtImportoVal.EditValue = 0
        End If
    End Sub

End Class
End Namespace
