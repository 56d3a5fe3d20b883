' The form reads the tables of one balance when it loads and shows each as a checked item that
' carries its whole DataRow, then copies the checked rows into Rows when OK is clicked. Conn,
' CodEntitaColl and, if wanted, Natura must be set before the form loads, because Load builds the
' query from them.
Namespace AppBase
    ''' <summary>
    ''' Lists the tables (TabelleTesta) of one balance CodEntitaColl of the company CodAzienda,
    ''' read through Conn, optionally of one nature; after OK, Rows holds the checked tables.
    ''' </summary>
    Public Class ElencoTabelle

        Public AppEnv As AppObject.AppEnv
        ''' <summary>
        ''' This starts as the enum's zero value, which Load treats as "no nature filter", so a
        ''' nature whose value is 0 cannot be used as a filter.
        ''' </summary>
        Public Natura As AppDBBaseClass.TabelleTeste.NaturaTabella = CType(Nothing, AppDBBaseClass.TabelleTeste.NaturaTabella)
        Public CodEntitaColl As Integer
        Public Conn As AppDb.AppDbConnection
        Public CodAzienda As Integer
        Public Rows As New List(Of DataRow)

        Private prvTabelle As AppDBBaseClass.TabelleTeste

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Private Sub ElencoTabelle_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            prvTabelle = New AppDBBaseClass.TabelleTeste(Conn, "ElencoTabelle")
            prvTabelle.FieldsNameList = "Codice,CodInterno,Descrizione,CodEntitaColl,Tipo,Natura"
            If Natura = CType(Nothing, AppDBBaseClass.TabelleTeste.NaturaTabella) Then
                prvTabelle.WhereString = "CodEntitaColl = ?"
                ' The Param indexes follow the order of the ? placeholders in WhereString.
                prvTabelle.Param(0) = CodEntitaColl
            Else
                prvTabelle.WhereString = "CodEntitaColl = ? AND Natura = ?"
                prvTabelle.Param(0) = CodEntitaColl
                prvTabelle.Param(1) = CInt(Natura)
            End If
            prvTabelle.OrderFieldsList = "Sequenza,Codice"
            prvTabelle.GetTable()

            lstTabelle.Items.Clear()
            For Each Riga As DataRow In prvTabelle.GetDataTable.Rows
                ' The item's value is the DataRow itself, and its text is "CodInterno -
                ' Descrizione", for example "A1 - Attivo".
                lstTabelle.Items.Add(New AppObject.ValueDescriptionItem(Riga, Riga("CodInterno").ToString & " - " & Riga("Descrizione").ToString))
            Next
            lstTabelle.DisplayMember = "Description"
        End Sub

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
            ' Rows is cleared first, so pressing OK again gives only the rows checked now, in list
            ' order.
            Rows.Clear()
            For Each Elemento As AppObject.ValueDescriptionItem In lstTabelle.CheckedItems
                Rows.Add(CType(Elemento.StoreValue, DataRow))
            Next
        End Sub

    End Class
End Namespace
