Namespace AppBase
    ''' <summary>
    ''' Reclassification rules of the balance CodiceRiclassifica: how the accounts of the source balance CodiceOrigine (translation CodiceTraduzioneSrc)
    ''' make up those of the destination CodiceDestinazione (translation CodiceTraduzione); SoloStruttura edits the rules of the structure only.
    ''' </summary>
    Public Class Riclassifica

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Public MyEnv As AppObject.AppEnv
        Public SoloStruttura As Boolean
        Public CodiceRiclassifica As Integer
        Public CodiceOrigine As Integer
        Public CodiceDestinazione As Integer
        Public CodiceTraduzione As Integer
        Public CodiceTraduzioneSrc As Integer

        Private Sub btnChiudi_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChiudi.Click
            Me.Close()
        End Sub

    End Class
End Namespace
