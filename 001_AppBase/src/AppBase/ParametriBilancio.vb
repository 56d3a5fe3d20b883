Namespace AppBase
    ''' <summary>
    ''' Balance parameters of the current company (ParametriBilancio): structure, currencies, rounding and decimals, intercompany options.
    ''' </summary>
    Public Class ParametriBilancio

        Public AppEnv As AppObject.AppEnv

        Private prvTabella As AppDBBaseClass.ParametriBilancio

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Private Sub ParametriBilancio_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            prvTabella = New AppDBBaseClass.ParametriBilancio(AppEnv.EnvConnGlobal.Conn, "ParametriBilancio", AppEnv.EnvAziende.AziendaCorrente)
            prvTabella.GetTable()
            DataSource = prvTabella
            Me.BindComponent(txtCodice, "EditValue", "Codice")
            Me.BindComponent(txtDescrizione, "EditValue", "Descrizione")
            Me.BindComponent(txtStrutturaBilancio, "EditValue", "StrutturaBilancio")
            Me.BindComponent(txtPrimaDivisa, "EditValue", "PrimaDivisa")
            Me.BindComponent(txtDecimaliContoPD, "EditValue", "DecimaliContoPD")
            Me.BindComponent(txtDecimaliSottocontoPD, "EditValue", "DecimaliSottocontoPD")
            Me.BindComponent(txtSecondaDivisa, "EditValue", "SecondaDivisa")
            Me.BindComponent(txtDecimaliContoSD, "EditValue", "DecimaliContoSD")
            Me.BindComponent(txtDecimaliSottocontoSD, "EditValue", "DecimaliSottocontoSD")
            Me.BindComponent(txtIntercompany, "EditValue", "Intercompany")
        End Sub

    End Class
End Namespace
