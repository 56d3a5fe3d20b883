Namespace AppBase
    ''' <summary>
    ''' Notes (Nota) of one entity CodEntitaColl of the kind TipoNota, e.g. the notes of a balance; a note's text is edited in frmNota.
    ''' BilancioRif lists the balances a note can refer to (ValueDescriptionItem).
    ''' </summary>
    Public Class Nota

        Public AppEnv As AppObject.AppEnv
        Public TipoNota As AppDBBaseClass.Nota.TipoNota
        Public CodEntitaColl As Integer
        Public TipoBilancio As Integer
        Public CodiceStruttura As Integer
        Public TestaBilancioColl As DataRow
        Public BilancioRif As New ArrayList

        Private prvTabella As AppDBBaseClass.Nota

        Public Sub New(ByRef Language As String)
            MyBase.New(Language)
            InitializeComponent()
        End Sub

        Private Sub Nota_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            prvTabella = New AppDBBaseClass.Nota(AppEnv.EnvConnLocal.Conn, "Nota", TipoNota, CodEntitaColl)
            prvTabella.GetTable()
            DataSource = prvTabella
            Me.BindComponent(txtCodice, "EditValue", "Codice")
            Me.BindComponent(txtDescrizione, "EditValue", "Descrizione")
            Me.BindComponent(txtNomeFile, "EditValue", "NomeFile")
            Me.BindComponent(txtTipoBilRif, "EditValue", "TipoBilRif")
        End Sub

    End Class
End Namespace
