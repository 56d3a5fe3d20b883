' Form for editing the values of one attribute: on load it shows only the rows with that
' attribute's code, and before each update it gives that code to any row that lacks one.
Namespace AppBase
Partial Public Class AttributiValori

    Dim intAttributiValori As AppDBBaseClass.AttributiValori
    ''' <summary>
    ''' Set this before the form loads, because it is used to filter the list and to fill in new
    ''' rows.
    ''' </summary>
    Public CodiceAttributo As Integer
    Public DescrizioneAttributo As String
    Public MyEnv As AppObject.AppEnv

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub AttributiValori_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        intAttributiValori = New AppDBBaseClass.AttributiValori(MyEnv.EnvConnGlobal.Conn, "AttributiValori")
        ' With CodiceAttributo = 5, the filter reads "CodiceAttributo=5".
        intAttributiValori.WhereString = "CodiceAttributo=" & CodiceAttributo.ToString
        DataSource = intAttributiValori
        Me.Text = Me.Text & " " & DescrizioneAttributo
        Label2.Text = Label2.Text & " " & DescrizioneAttributo
        BindComponent(Codice, "Text", "Codice")
        BindComponent(Descrizione, "Text", "Descrizione")
        ' The code column is hidden because every listed row has the same code.
        HideListGridColumnList("CodiceAttributo")
        ListGrid.Width = 300
    End Sub

    Private Sub AttributiValori_BeforeUpdate(ByRef Cancel As Boolean) Handles MyBase.BeforeUpdate
        ' This only fills in rows whose code is null, so any code a row already has is kept.
        If IsDBNull(intAttributiValori.Item("CodiceAttributo")) Then
            intAttributiValori.Item("CodiceAttributo") = CodiceAttributo
        End If
    End Sub

    Private Sub AttributiValori_RowValidatingError(ByVal e As AppDb.AppDbValidatingErrorEventArgs) Handles MyBase.RowValidatingError

    End Sub
End Class
End Namespace
