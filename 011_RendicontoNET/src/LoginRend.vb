''' <summary>
''' Login screen of Rendiconto.NET built on AppBase.Login; only its look is set here.
''' </summary>
Public Class LoginRend

    Public Sub New()
        MyBase.New()

        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        'Aggiungere il codice di inizializzazione dopo la chiamata a InitializeComponent
    End Sub

End Class
