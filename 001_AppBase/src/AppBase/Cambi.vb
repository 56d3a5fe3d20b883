' Fills three lookups on load: monthly periods, the currency list used for both sides, and the
' multiply/divide choice. It then makes the exchange-rate table the data source and binds every
' editor to its column. The period and currency lookups share the local Elenco helper, so each
' drop-down shows one description column and stores a key. The operator lookup is set up by hand
' on an in-memory list.
Namespace AppBase
    ''' <summary>
    ''' Exchange rates between two currencies for a period (Cambi): opening, average, closing and other rate, and
    ''' whether the second currency is obtained multiplying or dividing by them.
    ''' </summary>
    Public Class Cambi

        Public AppEnv As AppObject.AppEnv

        Private prvTabella As AppDBBaseClass.Cambi
        Private ElencoOperazioni As New ArrayList

        Public Sub New(ByRef Language As String)
            MyBase.New(Language)
            InitializeComponent()
        End Sub

        Private Sub Cambi_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' Skips all database work when the form is hosted by the designer.
            If DesignMode Then Exit Sub
            Dim Conn As AppDb.AppDbConnection = AppEnv.EnvConnGlobal.Conn

            ' The periods are shown as month/year.
            Dim Periodi As New AppDBBaseClass.Periodi(Conn, "Periodi")
            ' Only periods with TipoPeriodo 0 are offered, ordered by year and then month.
            Periodi.WhereString = "TipoPeriodo = 0"
            Periodi.OrderFieldsList = "Esercizio,Mese"
            Periodi.GetTable()
            ' The computed column joins the numbers without padding, so month 3 shows as 3 and not
            ' 03 before the slash.
            Periodi.GetDataTable.Columns.Add("Periodo", GetType(String), "Convert(Mese, 'System.String') + '/' + Convert(Esercizio, 'System.String')")
            Elenco(txtPeriodoID, Periodi.GetDataTable, "Periodo", "Codice")

            Dim Divise As New AppDBBaseClass.Divise(Conn, "Divise")
            Divise.GetTable()
            ' Both currency editors read the same DataTable instance.
            Elenco(txtDivisaID1, Divise.GetDataTable, "Descrizione", "Codice")
            Elenco(txtDivisaID2, Divise.GetDataTable, "Descrizione", "Codice")

            ' The stored value in Operatore is "*" or "/". The StoreValue column is hidden below,
            ' so the list shows only the description.
            ElencoOperazioni.Add(New AppObject.ValueDescriptionItem("*", "Moltiplica (*)"))
            ElencoOperazioni.Add(New AppObject.ValueDescriptionItem("/", "Dividi (/)"))
            txtOperatore.Properties.LookUpData.DataSource = ElencoOperazioni
            txtOperatore.Properties.PopulateColumns()
            txtOperatore.Properties.LookUpData.DisplayField = "Description"
            txtOperatore.Properties.LookUpData.KeyField = "StoreValue"
            txtOperatore.Properties.LookUpData.ListFields("StoreValue").Visible = False

            prvTabella = New AppDBBaseClass.Cambi(Conn, "Cambi")
            DataSource = prvTabella
            Me.BindComponent(txtPeriodoID, "EditValue", "PeriodoID")
            Me.BindComponent(txtDivisaID1, "EditValue", "DivisaID1")
            Me.BindComponent(txtDivisaID2, "EditValue", "DivisaID2")
            Me.BindComponent(txtOperatore, "EditValue", "Operatore")
            Me.BindComponent(txtCambioAP, "EditValue", "CambioAP")
            Me.BindComponent(txtCambioN, "EditValue", "CambioN")
            Me.BindComponent(txtCambioE, "EditValue", "CambioE")
            Me.BindComponent(txtCambioO, "EditValue", "CambioO")
            HideListGridColumnList("TabellaGlobale")
        End Sub

        Private Sub Cambi_RowValidatingError(ByVal e As AppDb.AppDbValidatingErrorEventArgs) Handles MyBase.RowValidatingError
            ' ErrorCode 1 means one or both currencies are missing; other codes show nothing.
            If e.ErrorCode = 1 Then MsgBox("Le due divise sono obbligatorie.", MsgBoxStyle.Critical)
        End Sub

        ''' <summary>
        ''' Points a lookup editor at a table, displaying the Descrizione column and storing the
        ''' Chiave column. Every other column of the table is hidden in the drop-down list.
        ''' </summary>
        Private Sub Elenco(ByVal Editor As DorleMex.XtraEditors.LookUpEdit, ByVal Tabella As DataTable, ByVal Descrizione As String, ByVal Chiave As String)
            Editor.Properties.LookUpData.DataSource = Tabella
            Editor.Properties.PopulateColumns()
            Editor.Properties.LookUpData.DisplayField = Descrizione
            Editor.Properties.LookUpData.KeyField = Chiave
            For Each Colonna As DataColumn In Tabella.Columns
                Editor.Properties.LookUpData.ListFields(Colonna.ColumnName).Visible = (Colonna.ColumnName = Descrizione)
            Next
        End Sub

    End Class
End Namespace
