Namespace AppBase
    ''' <summary>
    ''' Tables (TabelleTesta) of one entity CodiceEntitaColl (a balance, a note, a structure) of the kind TipoTabelle; the cells of a table are edited in TabelleCelle.
    ''' ElencoTipoBilRif lists the balances a table can refer to (ValueDescriptionItem).
    ''' </summary>
    Public Class TabelleTesta

        Public AppEnv As AppObject.AppEnv
        Public CodiceEntitaColl As Integer
        Public TipoTabelle As AppDBBaseClass.TabelleTeste.TipoTabella
        Public InfoEntitaColl As DataRow
        Public ElencoTipoBilRif As New ArrayList

        Private prvTabella As AppDBBaseClass.TabelleTeste

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Private Sub TabelleTesta_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            prvTabella = New AppDBBaseClass.TabelleTeste(AppEnv.EnvConnLocal.Conn, "TabelleTesta")
            prvTabella.WhereString = "CodEntitaColl = ? AND Tipo = ?"
            prvTabella.Param(0) = CodiceEntitaColl
            prvTabella.Param(1) = CInt(TipoTabelle)
            prvTabella.GetTable()
            DataSource = prvTabella
            Me.BindComponent(txtCodice, "EditValue", "Codice")
            Me.BindComponent(txtCodInterno, "EditValue", "CodInterno")
            Me.BindComponent(txtDescrizione, "EditValue", "Descrizione")
            Me.BindComponent(txtNatura, "EditValue", "Natura")
            Me.BindComponent(txtNumRighe, "EditValue", "NumRighe")
            Me.BindComponent(txtNumColonne, "EditValue", "NumColonne")
            Me.BindComponent(txtTipoBilRif, "EditValue", "TipoBilRif")
        End Sub

    End Class
End Namespace
