Namespace AppBase
    ''' <summary>
    ''' Balance structures (StruttureTeste): code, description, translation, kind and XBRL taxonomy; the lines of a structure are edited in StruttureRighe.
    ''' </summary>
    Public Class StruttureTeste

        Public AppEnv As AppObject.AppEnv

        Private prvTabella As AppDBBaseClass.StruttureTeste

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Private Sub StruttureTeste_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            prvTabella = New AppDBBaseClass.StruttureTeste(AppEnv.EnvConnGlobal.Conn, "StruttureTeste")
            prvTabella.GetTable()
            DataSource = prvTabella
            Me.BindComponent(txtCodice, "EditValue", "Codice")
            Me.BindComponent(txtCodStruttura, "EditValue", "CodStruttura")
            Me.BindComponent(txtDescStruttura, "EditValue", "DescStruttura")
            Me.BindComponent(txtTipoCE, "EditValue", "TipoCE")
            Me.BindComponent(txtCodTradDef, "EditValue", "CodTradDef")
            Me.BindComponent(txtTipoStruttura, "EditValue", "TipoStruttura")
            Me.BindComponent(txtCodTassonomia, "EditValue", "CodTassonomia")
        End Sub

    End Class
End Namespace
