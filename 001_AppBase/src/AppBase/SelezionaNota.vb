Namespace AppBase
    ''' <summary>
    ''' Picks a note (Nota) of the entity CodEntitaColl; FiltroNotaXBRL keeps only the XBRL notes. A double click raises SelectedRow and closes the window.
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

        Private prvNote As AppDBBaseClass.Nota
        Private VistaDati As AppDb.AppBindingManager
        Private WithEvents wview As DevExpress.XtraGrid.Views.Grid.GridView

        Private Sub SelezionaNota_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Dim Filtro As String = "CodEntitaColl = ?"
            Dim NumParam As Integer = 1

            prvNote = New AppDBBaseClass.Nota(AppEnv.EnvConnLocal.Conn, "SelezionaNota")
            prvNote.Param(0) = CodEntitaColl
            If FiltroNotaXBRL Then
                Filtro &= " AND Tipo = ?"
                prvNote.Param(NumParam) = CInt(AppDBBaseClass.Nota.TipoNota.XBRL)
            End If
            prvNote.WhereString = Filtro
            prvNote.GetTable()
            VistaDati = New AppDb.AppBindingManager(Me.BindingContext, prvNote)
            VistaDati.BindToComponent(AppGrid1)
            wview = AppGrid1.GridView2
        End Sub

        Private Sub wview_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles wview.DoubleClick
            Dim Riga As DataRow = wview.GetDataRow(wview.FocusedRowHandle)
            If Riga Is Nothing Then Exit Sub
            RaiseEvent SelectedRow(Riga)
            Me.Close()
        End Sub

    End Class
End Namespace
