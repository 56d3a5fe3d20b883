Namespace AppBase
    ''' <summary>
    ''' Free notes of a balance (NoteDiBilancio, table BilanciMemo), opened for the balance BilancioID.
    ''' </summary>
    Public Class NoteDiBilancio

        Public AppEnv As AppObject.AppEnv
        Public BilancioID As Integer

        Private prvTabella As AppDBBaseClass.NoteDiBilancio

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Private Sub NoteDiBilancio_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            prvTabella = New AppDBBaseClass.NoteDiBilancio(AppEnv.EnvConnLocal.Conn, "NoteDiBilancio")
            prvTabella.WhereString = "Codice = ?"
            prvTabella.Param(0) = BilancioID
            prvTabella.GetTable()
            DataSource = prvTabella
            Me.BindComponent(txtContenuto, "EditValue", "Contenuto")
            ShowListGrid = False
        End Sub

    End Class
End Namespace
