Namespace AppBase
    ''' <summary>
    ''' Companies a user manages (UtentiAziende) for the user UserID.
    ''' </summary>
    Public Class UtentiAziende

        Public AppEnv As AppObject.AppEnv
        Public UserID As Integer
        Public UserName As String

        Private prvTabella As AppDBBaseClass.UtentiAziende

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Private Sub UtentiAziende_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            prvTabella = New AppDBBaseClass.UtentiAziende(AppEnv.EnvConnGlobal.Conn, "UtentiAziende")
            prvTabella.WhereString = "UserID = ?"
            prvTabella.Param(0) = UserID
            prvTabella.GetTable()
            DataSource = prvTabella
            Me.BindComponent(txtAziendaID, "EditValue", "AziendaID")
            Me.Text = "Aziende dell'utente " & UserName
        End Sub

    End Class
End Namespace
