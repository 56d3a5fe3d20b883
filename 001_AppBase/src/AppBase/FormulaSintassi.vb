' A dialog that builds a formula call from a catalogue of syntax entries and their parameters. On
' load it reads the catalogue into a zoom grid grouped by Tipo, and reads the parameters of the
' current entry into AppGrid1. It also fills the lookup editors that parameter values are picked
' from. Each parameter row gets an editor chosen from its hidden Tipo code, and picker dialogs
' write quoted values back into ParamFormula through their SelectedRow events. Button1 joins the
' parameter values into call text at the memo's caret, and Espressione reads the memo back with an
' optional type prefix; the public fields must be set before the form loads.
Imports DevExpress.XtraGrid.Views.Grid
Imports DorleMex.XtraEditors.Repository
Imports DorleMex.XtraEditors.Controls

Namespace AppBase
Public Class FormulaSintassi

    ''' <summary>
    ''' Binds the syntax catalogue (SintassiFormula) to ZoomGrid; the field below binds the
    ''' parameters (ParamFormula) to AppGrid1.
    ''' </summary>
    Private WithEvents prvBindingManager As AppDb.AppBindingManager
    Private WithEvents prvBindingManager1 As AppDb.AppBindingManager
    Private WithEvents AppGridView As DevExpress.XtraGrid.Views.Grid.GridView
    ''' <summary>
    ''' Picker dialogs are held WithEvents so their SelectedRow events reach the handlers below;
    ''' each button press assigns a new instance.
    ''' </summary>
    Private WithEvents SelCon As SelezionaConto
    Private WithEvents SelezionaDatiExtra As SelezionaDatiExtra
    Private WithEvents SelTabelleNota As SelezionaTabelleNota
    Dim SintassiFormula As AppDBBaseClass.FormulaSintassi
    Dim ParamFormula As AppDBBaseClass.FormuleParametri
    Private WithEvents ZoomGridView As DevExpress.XtraGrid.Views.Grid.GridView
    ''' <summary>
    ''' Filled from the row chosen in the account picker and copied, quoted, into the Conto and
    ''' Sottoconto parameters.
    ''' </summary>
    Dim strConto As String
    Dim strSottoconto As String
    Dim IsConto As Boolean


    ''' <summary>
    ''' Set once through the constructor. Tabelle hides GroupBox1 and returns the memo text
    ''' unprefixed; any mode but Strutture limits the catalogue to Codice&lt;1000, and only
    ''' Strutture passes CodiceStruttura to the account picker.
    ''' </summary>
    Public Enum DataEntryStatus
        Strutture = 1
        Tabelle = 2
        Periodo = 3
    End Enum


    ''' <summary>
    ''' Caller-supplied context read by Load and by the pickers: AppEnv gives the connections and
    ''' user, and CodiceEntitaColl and TipoTabelle filter the table headers.
    ''' </summary>
    Public AppEnv As AppObject.AppEnv
    Public BilancioID As Integer
    Public CodiceStruttura As Integer
    Public CodiceTraduzione As Integer
    Public CodiceEntitaColl As Integer
    ''' <summary>
    ''' A negative value reads StruttureTabelleTeste on the global connection; zero or more reads
    ''' TabelleTeste on the local connection.
    ''' </summary>
    Public TipoTabelle As AppDBBaseClass.TabelleTeste.TipoTabella

    Private prvDataEntryStatus As DataEntryStatus

    ''' <summary>
    ''' Button editor used for Tipo 11 parameter values; its click opens the Attributi picker.
    ''' </summary>
    Private WithEvents btnAttributi As New RepositoryItemButtonEdit
    ''' <summary>
    ''' Created with the form and reused across clicks; it is rebuilt only if it has become Nothing.
    ''' </summary>
    Private WithEvents prvAttributi As New Attributi

    Private prvElencoAziende As AppDBBaseClass.Aziende
    Private prvTesteTab As AppDBBaseClass.TabelleTeste
    ''' <summary>
    ''' Caret position inside the active Valore editor, recorded before the Attributi picker opens
    ''' and used to splice the chosen code in at that point.
    ''' </summary>
    Private posCursore As Integer

    ''' <summary>
    ''' Set writes only the memo and leaves the checkboxes alone. In any mode but Tabelle, Get puts
    ''' a type prefix before the memo text. With no box checked, the variable is still Nothing, and
    ''' += gives just the memo text.
    ''' </summary>
    Public Property Espressione() As String
        Get
            Dim strEspressione As String
            If prvDataEntryStatus = DataEntryStatus.Tabelle Then
                strEspressione = MemoEdit2.Text
            Else
                ' Each checked box overwrites the prefix, tested in the order 1, 4, 3, so the last
                ' checked wins: CheckEdit1 and CheckEdit3 checked with memo "F(1)" give
                ' "Valuta;F(1)".
                If CheckEdit1.EditValue Then
                    strEspressione = "Data;"
                End If
                If CheckEdit4.EditValue Then
                    strEspressione = "Testo;"
                End If
                If CheckEdit3.EditValue Then
                    strEspressione = "Valuta;"
                End If
                strEspressione += MemoEdit2.Text
            End If

            Return strEspressione
        End Get
        Set(ByVal Value As String)
            MemoEdit2.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' The mode is stored before Load runs, because Load and the event handlers branch on it.
    ''' </summary>
    Public Sub New(ByVal DataEntryStatus As DataEntryStatus)
        MyBase.New()

        ' Necessaria per la gestione della stato del form
        InitializeComponent()

        prvDataEntryStatus = DataEntryStatus

    End Sub

    Private Sub FormulaSintassi_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Panel1 moves up into GroupBox1's place and grows by its height, so the freed space is
        ' not left empty.
        If prvDataEntryStatus = DataEntryStatus.Tabelle Then
            Me.GroupBox1.Visible = False
            Me.Panel1.Top = Me.GroupBox1.Top
            Me.Panel1.Height += Me.GroupBox1.Height
        End If


        Me.SintassiFormula = New AppDBBaseClass.FormulaSintassi(Me.AppEnv.EnvConnGlobal.Conn, "FormulaSintassi")
        If prvDataEntryStatus <> DataEntryStatus.Strutture Then
            Me.SintassiFormula.WhereString = "FormulaSintassi.Codice<1000"
        End If
        ' Sorting by Tipo and then Ordine keeps each Tipo group (see the grouping below) in Ordine
        ' sequence.
        Me.SintassiFormula.OrderFieldsList = "FormulaSintassi.Tipo,FormulaSintassi.Ordine"
        Me.SintassiFormula.GetTable()

        ' Without an external data source, the 'Dati Esterni' entries are deleted. AcceptChanges
        ' then removes those deleted rows from the DataTable, so they drop out of the grid instead
        ' of staying as pending deletions.
        If Not AppEnv.FonteDatiEsterna Then
            Dim filter As String = "Tipo='Dati Esterni'"
            Dim arows(), adrow As DataRow
            arows = Me.SintassiFormula.GetDataTable.Select(filter)
            If arows.Length > 0 Then
                For Each adrow In arows
                    adrow.Delete()
                Next
                Me.SintassiFormula.GetDataTable.AcceptChanges()
            End If
        End If

        ' Parameters start out for the Codice of the first catalogue row; the FocusedRowChanged
        ' handler replaces Param(0) and rereads them when focus moves.
        Me.ParamFormula = New AppDBBaseClass.FormuleParametri(Me.AppEnv.EnvConnGlobal.Conn, "FormuleParametri", Me.SintassiFormula.Item("Codice"))
        Me.ParamFormula.GetTable()


        Me.prvBindingManager = New AppDb.AppBindingManager(Me.BindingContext, Me.SintassiFormula)
        Me.prvBindingManager.BindToComponent(Me.ZoomGrid)

        Me.ZoomGridView = Me.ZoomGrid.GridView2
        ' Codice stays in the bound table for the parameter lookup but is hidden from view.
        Me.ZoomGridView.Columns.Item("Codice").VisibleIndex = -1

        Dim mainGridView As GridView = CType(Me.ZoomGrid.MainView, GridView)
        mainGridView.BehaviorOptions = mainGridView.BehaviorOptions Or CType(262144, BehaviorOptionsFlags)
        ' Grouping by Tipo shows the catalogue as one collapsible group per syntax type.
        mainGridView.Columns.Item("Tipo").GroupIndex = 1

        Me.prvBindingManager1 = New AppDb.AppBindingManager(Me.BindingContext, Me.ParamFormula)
        Me.prvBindingManager1.BindToComponent(Me.AppGrid1)

        Me.AppGridView = Me.AppGrid1.GridView2
        ' Focused cell and selected row take the plain Row style, and no focus rectangle is drawn,
        ' so focus does not change how a parameter row looks.
        Me.AppGridView.ViewStyles.Item("FocusedCell") = Me.AppGridView.ViewStyles.Item("Row")
        Me.AppGridView.ViewStyles.Item("SelectedRow") = Me.AppGridView.ViewStyles.Item("Row")
        Me.AppGridView.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
        Me.AppGridView.BehaviorOptions = Me.AppGridView.BehaviorOptions Or CType(16, DevExpress.XtraGrid.Views.Grid.BehaviorOptionsFlags)

        ' Parametro is shown read-only as the first column. Tipo is hidden but still read by
        ' CustomRowCellEdit to pick the Valore editor.
        Me.AppGridView.Columns.Item("Parametro").ColumnEdit = Me.AppGrid1.TextEditLocked
        Me.AppGridView.Columns.Item("Posizione").VisibleIndex = -1
        Me.AppGridView.Columns.Item("CodParametro").VisibleIndex = -1
        Me.AppGridView.Columns.Item("Tipo").VisibleIndex = -1
        Me.AppGridView.Columns.Item("Parametro").VisibleIndex = 0

        ' Administrators get every company; other users get a list built with their UserID.
        If Me.AppEnv.EnvUser.UserGroup = AppObject.UserGroup.Administrators Then
            Me.prvElencoAziende = New AppDBBaseClass.Aziende(Me.AppEnv.EnvConnGlobal.Conn, "Aziende")
        Else
            Me.prvElencoAziende = New AppDBBaseClass.Aziende(Me.AppEnv.EnvConnGlobal.Conn, "Aziende", Me.AppEnv.EnvUser.UserID)
        End If
        Me.prvElencoAziende.FieldsNameList = "Codice,CodAzienda,CodiceEsterno,RagioneSociale"
        Me.prvElencoAziende.OrderFieldsList = "RagioneSociale"
        Me.prvElencoAziende.GetTable()

        Dim alistValDesc As New ArrayList
        Dim dtr As DataRow
        For Each dtr In Me.prvElencoAziende.GetDataTable.Rows
            ' StoreValue is the company code wrapped in single quotes, so picking CodAzienda ABC
            ' writes 'ABC' into Valore, ready to drop into the formula text.
            alistValDesc.Add(New AppObject.ValueDescriptionItem("'" & dtr.Item("CodAzienda") & "'", dtr.Item("RagioneSociale")))
        Next
        Me.RepositoryItemAzienda.Properties.LookUpData.DataSource = alistValDesc
        Me.RepositoryItemAzienda.Properties.PopulateColumns()
        ' Display and key are both StoreValue, so the cell shows the quoted code rather than the
        ' company name.
        Me.RepositoryItemAzienda.Properties.LookUpData.DisplayField = "StoreValue"
        Me.RepositoryItemAzienda.Properties.LookUpData.KeyField = "StoreValue"
        ' Column captions are renamed only when at least one company was loaded.
        If alistValDesc.Count > 0 Then
            Me.RepositoryItemAzienda.Properties.LookUpData.ListFields("StoreValue").Caption = "Codice"
            Me.RepositoryItemAzienda.Properties.LookUpData.ListFields("Description").Caption = "Società"
        End If

        ' Scope lookup stores "0" or "1" and shows the description; the StoreValue column is
        ' hidden from the drop-down.
        Dim alistAmbito As New ArrayList
        alistAmbito.Add(New AppObject.ValueDescriptionItem("0", "Società"))
        alistAmbito.Add(New AppObject.ValueDescriptionItem("1", "Consolidato"))
        Me.RepositoryItemAmbito.Properties.LookUpData.DataSource = alistAmbito
        Me.RepositoryItemAmbito.Properties.PopulateColumns()
        Me.RepositoryItemAmbito.Properties.LookUpData.DisplayField = "Description"
        Me.RepositoryItemAmbito.Properties.LookUpData.KeyField = "StoreValue"
        Me.RepositoryItemAmbito.Properties.LookUpData.ListFields("StoreValue").Visible = False
        Me.RepositoryItemAmbito.Properties.LookUpData.ListFields("Description").Caption = "Ambito"

        Dim alistTipoBil As New ArrayList
        alistTipoBil.Add(New AppObject.ValueDescriptionItem("1", "Standard"))
        alistTipoBil.Add(New AppObject.ValueDescriptionItem("2", "Consuntivo"))
        alistTipoBil.Add(New AppObject.ValueDescriptionItem("3", "Previsionale"))
        Me.RepositoryItemTipoBil.Properties.LookUpData.DataSource = alistTipoBil
        Me.RepositoryItemTipoBil.Properties.PopulateColumns()
        Me.RepositoryItemTipoBil.Properties.LookUpData.DisplayField = "Description"
        Me.RepositoryItemTipoBil.Properties.LookUpData.KeyField = "StoreValue"
        Me.RepositoryItemTipoBil.Properties.LookUpData.ListFields("StoreValue").Visible = False
        Me.RepositoryItemTipoBil.Properties.LookUpData.ListFields("Description").Caption = "Tipo"

        ' Months are stored as the strings "1" to "12" and shown by name.
        Dim alistMesi As New ArrayList
        alistMesi.Add(New AppObject.ValueDescriptionItem("1", "Gennaio"))
        alistMesi.Add(New AppObject.ValueDescriptionItem("2", "Febbraio"))
        alistMesi.Add(New AppObject.ValueDescriptionItem("3", "Marzo"))
        alistMesi.Add(New AppObject.ValueDescriptionItem("4", "Aprile"))
        alistMesi.Add(New AppObject.ValueDescriptionItem("5", "Maggio"))
        alistMesi.Add(New AppObject.ValueDescriptionItem("6", "Giugno"))
        alistMesi.Add(New AppObject.ValueDescriptionItem("7", "Luglio"))
        alistMesi.Add(New AppObject.ValueDescriptionItem("8", "Agosto"))
        alistMesi.Add(New AppObject.ValueDescriptionItem("9", "Settembre"))
        alistMesi.Add(New AppObject.ValueDescriptionItem("10", "Ottobre"))
        alistMesi.Add(New AppObject.ValueDescriptionItem("11", "Novembre"))
        alistMesi.Add(New AppObject.ValueDescriptionItem("12", "Dicembre"))
        Me.RepositoryItemMese.Properties.LookUpData.DataSource = alistMesi
        Me.RepositoryItemMese.Properties.PopulateColumns()
        Me.RepositoryItemMese.Properties.LookUpData.DisplayField = "Description"
        Me.RepositoryItemMese.Properties.LookUpData.KeyField = "StoreValue"
        Me.RepositoryItemMese.Properties.LookUpData.ListFields("StoreValue").Visible = False
        Me.RepositoryItemMese.Properties.LookUpData.ListFields("Description").Caption = "Mese"

        Dim n As Integer
        ' Adds 41 year strings, 1988 through 2028 inclusive.
        For n = 1988 To 2028
            Me.RepositoryItemAnno.Properties.Items.Add(n.ToString)
        Next

        If CInt(Me.TipoTabelle) < 0 Then
            Me.prvTesteTab = New AppDBBaseClass.TabelleTeste(Me.AppEnv.EnvConnGlobal.Conn, "StruttureTabelleTeste")
        Else
            Me.prvTesteTab = New AppDBBaseClass.TabelleTeste(Me.AppEnv.EnvConnLocal.Conn, "TabelleTeste")
        End If
        ' Table headers are filtered by CodEntitaColl and Tipo through positional parameters.
        Me.prvTesteTab.WhereString = "CodEntitaColl=? And Tipo=?"
        Me.prvTesteTab.Param(0) = Me.CodiceEntitaColl
        Me.prvTesteTab.Param(1) = Me.TipoTabelle
        Me.prvTesteTab.GetTable()

        Dim aTabelleList As New ArrayList

        ' Cursor-style read: each header row becomes a CodInterno/Descrizione pair until
        ' NoMoreRows.
        Do While Not Me.prvTesteTab.NoMoreRows
            aTabelleList.Add(New AppObject.ValueDescriptionItem(Me.prvTesteTab.Item("CodInterno"), CType(Me.prvTesteTab.Item("Descrizione"), String)))
            Me.prvTesteTab.GetNextRow()
        Loop
        ' With no headers found, RepositoryItemTabelle is left without a data source.
        If aTabelleList.Count > 0 Then
            Me.RepositoryItemTabelle.Properties.LookUpData.DataSource = aTabelleList
            Me.RepositoryItemTabelle.Properties.PopulateColumns()
            Me.RepositoryItemTabelle.Properties.LookUpData.DisplayField = "StoreValue"
            Me.RepositoryItemTabelle.Properties.LookUpData.KeyField = "StoreValue"
            Me.RepositoryItemTabelle.Properties.LookUpData.ListFields("StoreValue").Caption = "Codice"
            Me.RepositoryItemTabelle.Properties.LookUpData.ListFields("Description").Caption = "Tabella"
        End If


        Me.btnAttributi.Properties.BorderSides = DorleMex.XtraEditors.Controls.BorderSide.None

    End Sub

    ''' <summary>
    ''' Rereads the parameter table for the Codice of the newly focused catalogue row, so AppGrid1
    ''' always lists that entry's parameters.
    ''' </summary>
    Private Sub ZoomGridView_FocusedRowChanged(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles ZoomGridView.FocusedRowChanged
        Me.ParamFormula.Param(0) = Me.SintassiFormula.Item("Codice")
        Me.ParamFormula.GetTable()
    End Sub

    ''' <summary>
    ''' The Valore editor is chosen per row from the hidden Tipo code. For example, 1 gives the
    ''' account picker, 3 the months, 5 the years, 11 the attribute button and 16 the tables. Codes
    ''' not listed, such as 7, 8 or 12, keep the column's default editor; Parametro gets no special
    ''' handling.
    ''' </summary>
    Private Sub AppGridView_CustomRowCellEdit(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.CustomRowCellEditEventArgs) Handles AppGridView.CustomRowCellEdit
        If e.Column.FieldName = "Valore" Then
            Dim tipo As Object = Me.AppGridView.GetRowCellValue(e.RowHandle, Me.AppGridView.Columns("Tipo"))
            If tipo = 1 Then
                e.RepositoryItem = Me.RepositoryItemConto
            ElseIf tipo = 2 Then
                e.RepositoryItem = Me.RepositoryItemPeriodo
            ElseIf tipo = 3 Then
                e.RepositoryItem = Me.RepositoryItemMese
            ElseIf tipo = 4 Then
                e.RepositoryItem = Me.RepositoryItemTipoBil
            ElseIf tipo = 5 Then
                e.RepositoryItem = Me.RepositoryItemAnno
            ElseIf tipo = 6 Then
                e.RepositoryItem = Me.RepositoryItemExtra
            ElseIf tipo = 9 Then
                e.RepositoryItem = Me.RepositoryItemDecimali
            ElseIf tipo = 10 Then
                e.RepositoryItem = Me.RepositoryItemCodPeriodo
            ElseIf tipo = 11 Then
                ' The attribute button's border is cleared every time it is assigned, so it draws
                ' flush inside the grid cell.
                Me.btnAttributi.Properties.BorderStyle = BorderStyles.NoBorder
                e.RepositoryItem = Me.btnAttributi
            ElseIf tipo = 13 Then
                e.RepositoryItem = Me.RepositoryItemAzienda
            ElseIf tipo = 14 Then
                e.RepositoryItem = Me.RepositoryItemAmbito
            ElseIf tipo = 15 Then
                e.RepositoryItem = Me.RepositoryItemRigaCol
            ElseIf tipo = 16 Then
                e.RepositoryItem = Me.RepositoryItemTabelle
            ElseIf tipo = 17 Then
                e.RepositoryItem = Me.RepositoryItemCellaABTRC
            End If
        ElseIf e.Column.FieldName = "Parametro" Then
        End If
    End Sub

    ''' <summary>
    ''' Takes Sintassi up to and including its first "(", then joins every parameter's Valore with
    ''' ";" in table order and closes with ")". Sintassi "F(a;b)" with a Tipo 1 value '100' and a
    ''' Tipo 16 value T1 gives F('100';'T1'). The text replaces any selection at the memo caret.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim strFormula As String = ""
        Dim str As String = ""

        str = Me.SintassiFormula.Item("Sintassi")
        ' When Sintassi has no "(", IndexOf returns -1, so Substring(0, 0) is empty and only the
        ' arguments and ")" are inserted.
        str = str.Substring(0, str.IndexOf("(") + 1)
        ' Rewinds the cursor first, because earlier loops over ParamFormula leave it past the last
        ' row.
        Me.ParamFormula.MoveToFirst()
        Do While Not Me.ParamFormula.NoMoreRows
            ' Tipo 11, 12 and 16 values are wrapped in single quotes here; other types are
            ' inserted as stored, and values that pickers fill are already quoted.
            If Me.ParamFormula.Item("Tipo") = 11 Or Me.ParamFormula.Item("Tipo") = 12 Or Me.ParamFormula.Item("Tipo") = 16 Then
                strFormula = IIf(strFormula = "", strFormula, strFormula & ";") + "'" & Me.ParamFormula.Item("Valore") & "'"

            Else
                strFormula = IIf(strFormula = "", strFormula, strFormula & ";") + Me.ParamFormula.Item("Valore")
            End If
            Me.ParamFormula.GetNextRow()
        Loop
        MemoEdit2.SelectedText = str + strFormula + ")"
    End Sub

    ''' <summary>
    ''' Opens the account picker modally and disposes it afterwards, so SelCon_SelectedRow runs
    ''' during ShowDialog. Strutture mode passes CodiceStruttura; the other modes pass BilancioID.
    ''' </summary>
    Private Sub RepositoryItemConto_ButtonPressed(ByVal sender As System.Object, ByVal e As DorleMex.XtraEditors.Controls.ButtonPressedEventArgs) Handles RepositoryItemConto.ButtonPressed
        If Me.prvDataEntryStatus = DataEntryStatus.Strutture Then
            Me.IsConto = IIf(Me.ParamFormula.Item("Parametro") = "Conto", True, False)
            Me.SelCon = New SelezionaConto
            Me.SelCon.AppEnv = Me.AppEnv
            Me.SelCon.CodiceStruttura = Me.CodiceStruttura
            Me.SelCon.CodiceTraduzione = Me.CodiceTraduzione
            Me.SelCon.Selezione = SelezionaConto.TipoSelezione.Tutti
            Me.SelCon.ShowDialog()
            Me.SelCon.Dispose()
        Else
            Me.IsConto = IIf(Me.ParamFormula.Item("Parametro") = "Conto", True, False)
            Me.SelCon = New SelezionaConto
            Me.SelCon.AppEnv = Me.AppEnv
            Me.SelCon.BilancioID = Me.BilancioID
            Me.SelCon.CodiceTraduzione = Me.CodiceTraduzione
            Me.SelCon.Selezione = SelezionaConto.TipoSelezione.Tutti
            Me.SelCon.ShowDialog()
            Me.SelCon.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Extra data can only be picked outside Strutture mode; there, the click does nothing.
    ''' </summary>
    Private Sub RepositoryItemExtra_ButtonClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraEditors.Controls.ButtonClickEventArgs) Handles RepositoryItemExtra.ButtonClick
        If Me.prvDataEntryStatus <> DataEntryStatus.Strutture Then
            Me.SelezionaDatiExtra = New SelezionaDatiExtra
            Me.SelezionaDatiExtra.AppEnv = Me.AppEnv
            Me.SelezionaDatiExtra.BilancioID = Me.BilancioID
            Me.SelezionaDatiExtra.ShowDialog()
        End If
    End Sub
    ''' <summary>
    ''' Fills every Conto and Sottoconto parameter row of the current formula, not only the row that
    ''' was clicked, with the quoted account values.
    ''' </summary>
    Private Sub SelCon_SelectedRow(ByRef Row As System.Data.DataRow) Handles SelCon.SelectedRow
        Me.strConto = Row("Conto")
        Me.strSottoconto = Row("SottoConto")
        Me.ParamFormula.MoveToFirst()

        With Me.ParamFormula
            Do While Not .NoMoreRows
                If .Item("Parametro") = "Conto" Then
                    .Item("Valore") = "'" & Me.strConto & "'"
                ElseIf .Item("Parametro") = "Sottoconto" Then
                    .Item("Valore") = "'" & Me.strSottoconto & "'"
                End If

                .GetNextRow()
            Loop
        End With

        ' Moves focus off the row and back, so the grid rereads values that were changed through
        ' ParamFormula rather than through the grid. The other picker handlers repeat this step.
        Dim currHandle As Integer = Me.AppGridView.FocusedRowHandle
        Me.AppGridView.FocusedRowHandle = -1
        Me.AppGridView.FocusedRowHandle = currHandle
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Writes the chosen Codice, quoted, into whichever parameter row is current in the bound
    ''' table.
    ''' </summary>
    Private Sub SelezionaDatiExtra_SelectedRow(ByRef Row As System.Data.DataRow) Handles SelezionaDatiExtra.SelectedRow
        Me.ParamFormula.Item("Valore") = "'" + Row("Codice") + "'"
        Dim currHandle As Integer = Me.AppGridView.FocusedRowHandle
        Me.AppGridView.FocusedRowHandle = -1
        Me.AppGridView.FocusedRowHandle = currHandle
    End Sub

    ''' <summary>
    ''' For Testo parameters, a non-empty edited value is wrapped in single quotes unless it already
    ''' starts and ends with one and is longer than one character. So abc becomes 'abc' and 'abc' is
    ''' kept, but a lone ' is wrapped to three quotes.
    ''' </summary>
    Private Sub AppGridView_ValidatingEditor(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.ValidatingEditorEventArgs) Handles AppGridView.ValidatingEditor
        If Me.ParamFormula.Item("Parametro") = "Testo" Then
            If e.Value <> "" AndAlso Not (CStr(e.Value).Length > 1 AndAlso CStr(e.Value).StartsWith("'") AndAlso CStr(e.Value).EndsWith("'")) Then
                e.Value = "'" + e.Value + "'"
            End If
        End If
    End Sub
    ''' <summary>
    ''' Records the caret in the active button editor before opening the picker, because the
    ''' insertion happens later in prvAttributi_SelectedRow.
    ''' </summary>
    Private Sub btnAttributi_ButtonClick(ByVal sender As Object, ByVal e As DorleMex.XtraEditors.Controls.ButtonClickEventArgs) Handles btnAttributi.ButtonClick
        posCursore = CType(Me.AppGridView.ActiveEditor, DorleMex.XtraEditors.ButtonEdit).SelectionStart
        If Me.prvAttributi Is Nothing Then
            Me.prvAttributi = New Attributi
        End If
        Me.prvAttributi.MyEnv = Me.AppEnv
        Me.prvAttributi.ShowForSelection()
    End Sub

    ''' <summary>
    ''' Inserts the chosen CodInterno into the Valore display text at the recorded caret. With text
    ''' AB, caret 1 and code X, the result is AXB.
    ''' </summary>
    Private Sub prvAttributi_SelectedRow(ByRef RowSelected As System.Data.DataRow) Handles prvAttributi.SelectedRow
        Dim currHandle As Integer = Me.AppGridView.FocusedRowHandle
        Me.AppGridView.FocusedRowHandle = -1
        Me.AppGridView.FocusedRowHandle = currHandle
        Dim strValore As String = Me.AppGridView.GetRowCellDisplayText(Me.AppGridView.FocusedRowHandle, Me.AppGridView.Columns("Valore"))
        strValore = strValore.Substring(0, posCursore) & RowSelected("CodInterno") & strValore.Substring(posCursore)
        Me.AppGridView.SetRowCellValue(Me.AppGridView.FocusedRowHandle, Me.AppGridView.Columns("Valore"), strValore)
    End Sub
    ''' <summary>
    ''' Opens the note-table picker for this form's CodiceEntitaColl with CodiceStruttura -1.
    ''' </summary>
    Private Sub RepositoryItemCellaABTRC_ButtonClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraEditors.Controls.ButtonClickEventArgs) Handles RepositoryItemCellaABTRC.ButtonClick
        Me.SelTabelleNota = New SelezionaTabelleNota
        Me.SelTabelleNota.AppEnv = Me.AppEnv
        Me.SelTabelleNota.CodEntitaColl = Me.CodiceEntitaColl
        Me.SelTabelleNota.CodiceStruttura = -1
        Me.SelTabelleNota.ShowDialog()
    End Sub

    ''' <summary>
    ''' Fills three named parameters from the chosen table: Codice Azienda and Codice Tabella
    ''' quoted, Codice Bilancio as plain text.
    ''' </summary>
    Private Sub SelTabelleNota_SelectedRow(ByRef Row As System.Data.DataRow, ByRef SrcConn As AppObject.EnvConn, ByVal OrientamentoStampa As Boolean, ByVal AutoFitWindow As Boolean) Handles SelTabelleNota.SelectedRow
        Dim astrSelect2() As DataRow
        Dim strWhere2 As String

        ' The row's CodAzienda is matched against the Codice column of the company list, and the
        ' matching company's own CodAzienda is what gets written. With no match, v_codazienda
        ' stays Nothing and the parameter gets only the two quotes.
        strWhere2 = "Codice = '" & Row("CodAzienda") & "'"
        astrSelect2 = Me.prvElencoAziende.SelectRow(strWhere2)

        Dim v_codazienda As String
        If astrSelect2.Length > 0 Then
            v_codazienda = astrSelect2(0)("CodAzienda")
        End If

        Me.ParamFormula.MoveToFirst()
        Do While Not Me.ParamFormula.NoMoreRows
            If Me.ParamFormula.Item("Parametro") = "Codice Azienda" Then
                Me.ParamFormula.Item("Valore") = "'" & v_codazienda & "'"
            ElseIf Me.ParamFormula.Item("Parametro") = "Codice Bilancio" Then
                Me.ParamFormula.Item("Valore") = Row("CodEntitaColl").ToString()
            ElseIf Me.ParamFormula.Item("Parametro") = "Codice Tabella" Then
                Me.ParamFormula.Item("Valore") = "'" + Row("CodInterno") + "'"
            End If
            Me.ParamFormula.GetNextRow()
        Loop
        Dim currHandle As Integer = Me.AppGridView.FocusedRowHandle
        Me.AppGridView.FocusedRowHandle = -1
        Me.AppGridView.FocusedRowHandle = currHandle
    End Sub

End Class
End Namespace
