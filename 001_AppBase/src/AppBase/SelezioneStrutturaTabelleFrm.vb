Namespace AppBase
Partial Public Class SelezioneStrutturaTabelle
    Inherits AppWindows.ZoomForm

    ''' <summary>
    ''' InitializeComponent only sets the window caption here.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        'Aggiungere il codice di inizializzazione dopo la chiamata a InitializeComponent

    End Sub

    Private Sub SelezioneStrutturaTabelle_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
End Namespace
