Namespace AppBase
    ''' <summary>
    ''' XBRL taxonomies (XBRLTassonomieTeste): description, version, kind of data, namespace and schema file.
    ''' </summary>
    Public Class XBRLTassonomieTeste

        Public AppEnv As AppObject.AppEnv

        Private prvTabella As AppDBBaseClass.XBRLTassonomieTeste

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Private Sub XBRLTassonomieTeste_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            prvTabella = New AppDBBaseClass.XBRLTassonomieTeste(AppEnv.EnvConnGlobal.Conn, "XBRLTassonomieTeste")
            prvTabella.GetTable()
            DataSource = prvTabella
            Me.BindComponent(txtCodice, "EditValue", "Codice")
            Me.BindComponent(txtDescTassonomia, "EditValue", "DescTassonomia")
            Me.BindComponent(txtVersione, "EditValue", "Versione")
            Me.BindComponent(txtTipo, "EditValue", "Tipo")
            Me.BindComponent(txtTipoDati, "EditValue", "TipoDati")
            Me.BindComponent(txtTassonomia, "EditValue", "Tassonomia")
            Me.BindComponent(txtNameSpace, "EditValue", "NameSpace")
            Me.BindComponent(txtDataRilascio, "EditValue", "DataRilascio")
            Me.BindComponent(txtNomeFileSchema, "EditValue", "NomeFileSchema")
        End Sub

    End Class
End Namespace
