Namespace AppBase
    ''' <summary>
    ''' Imports the base tables (structures, layouts, styles, ...) from another archive into the global database.
    ''' </summary>
    Public Class ImportazioneTabelle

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
