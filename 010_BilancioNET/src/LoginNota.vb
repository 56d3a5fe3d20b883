''' <summary>
''' Login screen built on AppBase.Login; only its look is set here.
''' </summary>
Public Class LoginNota

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

End Class
