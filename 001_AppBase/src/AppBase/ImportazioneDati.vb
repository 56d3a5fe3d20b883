Namespace AppBase
    ''' <summary>
    ''' Imports the balance data of the chosen companies and periods through the import parameters (ParametriImportazione).
    ''' </summary>
    Public Class ImportazioneDati

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Public AppEnv As AppObject.AppEnv

        Private Sub btnChiudi_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChiudi.Click
            Me.Close()
        End Sub

    End Class
End Namespace
