''' <summary>
''' Login screen built on AppBase.Login without the program's own picture: StartUp opens it when
''' Logo_Small.png is in the program folder, and that picture is shown in its place.
''' </summary>
Public Class LoginNotaNeutro

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Private Sub LoginNotaNeutro_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Logo.Image = Image.FromFile(IO.Path.Combine(My.Application.Info.DirectoryPath, "Logo_Small.png"))
    End Sub

End Class
