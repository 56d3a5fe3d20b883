Namespace AppBase
    ''' <summary>
    ''' Picks a note (Nota) of the current company's balances, shown with its balance and period; FiltroNotaXBRL keeps only the XBRL
    ''' notes, ApplicaFiltroStrutture only the balances of the structure CodiceStruttura. CodEntitaColl is the balance the note is
    ''' chosen for. Each row carries the company code CodAzienda; a double click raises SelectedRow and closes the window.
    ''' </summary>
    Public Class SelezionaNota

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Public AppEnv As AppObject.AppEnv
        Public CodEntitaColl As Integer
        Public CodiceStruttura As Integer = -1
        Public ApplicaFiltroStrutture As Boolean
        Public FiltroNotaXBRL As Boolean

        Public Event SelectedRow(ByRef Row As DataRow)

        Private prvNote As AppDb.AppDbTable
        Private WithEvents wview As DevExpress.XtraGrid.Views.Grid.GridView

        Private Sub SelezionaNota_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Dim Filtro As New ArrayList
            Dim NumParam As Integer = 0
            Dim Azienda As DataColumn

            prvNote = New AppDb.AppDbTable(AppEnv.EnvConnLocal.Conn, "SelezionaNota")
            prvNote.FromString = "Nota N INNER JOIN BilanciTeste B ON N.CodEntitaColl = B.Codice"
            prvNote.FieldsNameList = "N.Codice AS Codice,N.Descrizione AS Descrizione,B.DescBilancio AS DescBilancio,B.Periodo AS Periodo,N.CodEntitaColl AS CodEntitaColl,N.Tipo AS Tipo"
            prvNote.OrderFieldsList = "B.Periodo DESC,N.CodEntitaColl,N.Codice"
            If FiltroNotaXBRL Then
                Filtro.Add("N.Tipo = ?")
                prvNote.Param(NumParam) = CInt(AppDBBaseClass.Nota.TipoNota.XBRL)
                NumParam += 1
            End If
            If ApplicaFiltroStrutture Then
                Filtro.Add("B.CodStruttura = ?")
                prvNote.Param(NumParam) = CodiceStruttura
            End If
            prvNote.WhereString = Join(Filtro.ToArray, " AND ")
            prvNote.GetTable()
            Azienda = New DataColumn("CodAzienda", GetType(System.Int32))
            Azienda.DefaultValue = AppEnv.EnvAziende.AziendaCorrente
            prvNote.GetDefaultView.Table.Columns.Add(Azienda)

            AppGrid1.DataSource = prvNote.GetDefaultView
            wview = AppGrid1.GridView2
            For Each Colonna As String In Split("CodEntitaColl,Tipo,CodAzienda", ",")
                AppGrid1.ColumnVisible(Colonna) = False
            Next
            AppGrid1.ColumnCaption("DescBilancio") = "Bilancio"
            AppGrid1.ColumnWidthList = "60,200,200,60"
        End Sub

        Private Sub wview_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles wview.DoubleClick
            Dim Riga As DataRow = wview.GetDataRow(wview.FocusedRowHandle)
            If Riga Is Nothing Then Exit Sub
            RaiseEvent SelectedRow(Riga)
            Me.Close()
        End Sub

    End Class
End Namespace
