Namespace AppBase
    ''' <summary>
    ''' Properties of the rows or the columns (Tipo) of the table CodiceTabella (TabelleRigheCol): style, size, decimals, visibility, content, alignment;
    ''' the record at PosizioneCorrente is shown first. DataChanged tells TabelleCelle about a saved row.
    ''' </summary>
    Public Class TabelleRigheCol

        Public AppEnv As AppObject.AppEnv
        Public CodiceTabella As Integer
        Public Tipo As AppDBBaseClass.TabelleRigheCol.Tipo
        Public TipoTabella As AppDBBaseClass.TabelleTeste.TipoTabella
        Public PosizioneCorrente As Integer

        Public Event DataChanged(ByRef Row As DataRow, ByVal Tipo As AppDBBaseClass.TabelleRigheCol.Tipo, ByVal Posizione As Integer)

        Private prvTabella As AppDBBaseClass.TabelleRigheCol

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Public Sub New(ByRef Language As String)
            MyBase.New(Language)
            InitializeComponent()
        End Sub

        Private Sub TabelleRigheCol_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            prvTabella = New AppDBBaseClass.TabelleRigheCol(AppEnv.EnvConnLocal.Conn, "TabelleRigheCol", Tipo)
            prvTabella.WhereString = "Codice = ?"
            prvTabella.Param(0) = CodiceTabella
            prvTabella.GetTable()
            DataSource = prvTabella
            Me.BindComponent(txtPosizione, "EditValue", "Posizione")
            Me.BindComponent(txtCodStile, "EditValue", "CodStile")
            Me.BindComponent(txtDimensione, "EditValue", "Dimensione")
            Me.BindComponent(txtNumeroDecimali, "EditValue", "NumeroDecimali")
            Me.BindComponent(txtTipoVisibilita, "EditValue", "TipoVisibilita")
            Me.BindComponent(txtTipoContenuto, "EditValue", "TipoContenuto")
            Me.BindComponent(txtAllineamento, "EditValue", "Allineamento")
            Me.BindComponent(txtBordo, "EditValue", "Bordo")
        End Sub

    End Class
End Namespace
