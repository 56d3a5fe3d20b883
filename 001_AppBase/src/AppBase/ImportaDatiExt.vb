Namespace AppBase
    ''' <summary>
    ''' Imports data sets into the balance CodiceBilancio (TipoImportazione: balance data, extra data, table data, external data)
    ''' through the import layouts (Tracciati) and lists the data sets already imported. BloccaBilancio opens it read-only.
    ''' </summary>
    Public Class ImportaDatiExt

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Public Enum Tipo As Integer
            DATI_BILANCIO = 1
            DATI_EXTRA = 2
            DATI_TABELLE = 3
            DATI_ESTERNI = 4
        End Enum

        Public AppEnv As AppObject.AppEnv
        Public CodiceBilancio As Integer
        Public CodiceEntitaColl As Integer
        Public TipoImportazione As Tipo = Tipo.DATI_BILANCIO
        Public BloccaBilancio As Boolean

        Private Sub ImportaDatiExt_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            btnImporta.Enabled = Not BloccaBilancio
        End Sub

        Private Sub btnChiudi_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChiudi.Click
            Me.Close()
        End Sub

    End Class
End Namespace
