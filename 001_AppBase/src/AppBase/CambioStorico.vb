Namespace AppBase
    ''' <summary>
    ''' Historical exchange rate headers of the current company (CambioStoricoTeste): structure and currencies; the lines are edited in CambioStoricoDettaglio.
    ''' </summary>
    Public Class CambioStorico

        Public AppEnv As AppObject.AppEnv

        Private prvTabella As AppDBBaseClass.CambioStoricoTeste

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Private Sub CambioStorico_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            prvTabella = New AppDBBaseClass.CambioStoricoTeste(AppEnv.EnvConnLocal.Conn, "CambioStorico")
            prvTabella.GetTable()
            DataSource = prvTabella
            Me.BindComponent(txtCodice, "EditValue", "Codice")
            Me.BindComponent(txtStrutturaBilancioID, "EditValue", "StrutturaBilancioID")
            Me.BindComponent(txtPrimaDivisaID, "EditValue", "PrimaDivisaID")
            Me.BindComponent(txtSecondaDivisaID, "EditValue", "SecondaDivisaID")
        End Sub

    End Class
End Namespace
