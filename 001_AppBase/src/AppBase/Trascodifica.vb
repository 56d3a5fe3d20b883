Namespace AppBase
    ''' <summary>
    ''' Transcoding of the balance CodiceBilancio (Trascodifica): which imported accounts (ContoDatiBil) make up each account and sub-account of the structure CodiceStruttura,
    ''' with sign and rule. BloccaBilancio opens it read-only.
    ''' </summary>
    Public Class Trascodifica

        Public AppEnv As AppObject.AppEnv
        Public CodiceBilancio As Integer
        Public CodiceStruttura As Integer
        Public CodiceTraduzione As Integer
        Public BloccaBilancio As Boolean

        Private prvTabella As AppDBBaseClass.Trascodifica

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Private Sub Trascodifica_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            prvTabella = New AppDBBaseClass.Trascodifica(AppEnv.EnvConnLocal.Conn, "Trascodifica")
            prvTabella.WhereString = "CodiceBilancio = ?"
            prvTabella.Param(0) = CodiceBilancio
            prvTabella.GetTable()
            DataSource = prvTabella
            Me.BindComponent(txtContoDatiBil, "EditValue", "ContoDatiBil")
            Me.BindComponent(txtConto, "EditValue", "Conto")
            Me.BindComponent(txtSottoConto, "EditValue", "SottoConto")
            Me.BindComponent(txtCapoConto, "EditValue", "CapoConto")
            Me.BindComponent(txtSegno, "EditValue", "Segno")
            Me.BindComponent(txtRegola, "EditValue", "Regola")
            If BloccaBilancio Then DisableDataEntry()
        End Sub

    End Class
End Namespace
