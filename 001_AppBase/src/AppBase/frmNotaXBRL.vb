Namespace AppBase
    ''' <summary>
    ''' XBRL note of a balance: the rows of the note (frmNotaXBRLRighe) for the taxonomy CodTassonomia, translation CodTraduzione,
    ''' reclassified source balance CodBilSrcRicl, of the balance CodEntitaColl (TestaBilancioColl).
    ''' </summary>
    Public Class frmNotaXBRL

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Public AppEnv As AppObject.AppEnv
        Public CodTassonomia As Integer
        Public CodTraduzione As Integer
        Public CodBilSrcRicl As Integer
        Public TipoNota As AppDBBaseClass.Nota.TipoNota
        Public CodEntitaColl As Integer
        Public TipoBilancio As Integer
        Public TestaBilancioColl As DataRow

        Private Sub btnChiudi_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChiudi.Click
            Me.Close()
        End Sub

    End Class
End Namespace
