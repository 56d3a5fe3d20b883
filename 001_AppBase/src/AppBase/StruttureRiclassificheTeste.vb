Namespace AppBase
    ''' <summary>
    ''' Reclassifications between two balance structures (StruttureRiclassificheTeste): source and destination structure.
    ''' </summary>
    Public Class StruttureRiclassificheTeste

        Public MyEnv As AppObject.AppEnv

        Private prvTabella As AppDBBaseClass.StruttureRiclassificheTeste

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Private Sub StruttureRiclassificheTeste_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            prvTabella = New AppDBBaseClass.StruttureRiclassificheTeste(MyEnv.EnvConnGlobal.Conn, "StruttureRiclassificheTeste")
            prvTabella.GetTable()
            DataSource = prvTabella
            Me.BindComponent(txtCodice, "EditValue", "Codice")
            Me.BindComponent(txtDescrizione, "EditValue", "Descrizione")
            Me.BindComponent(txtStrutturaSrc, "EditValue", "StrutturaSrc")
            Me.BindComponent(txtStrutturaDest, "EditValue", "StrutturaDest")
            Me.BindComponent(txtUsaSecondaDivisa, "EditValue", "UsaSecondaDivisa")
        End Sub

    End Class
End Namespace
