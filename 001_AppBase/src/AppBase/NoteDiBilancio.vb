Namespace AppBase
    ''' <summary>
    ''' The free notes of a balance (table BilanciMemo, one memo per balance: Codice is the balance
    ''' code), opened for the balance BilancioID. Salva writes the text as it stands: an empty
    ''' text removes the memo.
    ''' </summary>
    Public Class NoteDiBilancio

        Public AppEnv As AppObject.AppEnv
        Public BilancioID As Integer

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Private Sub NoteDiBilancio_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Dim Memo As New AppDBBaseClass.NoteDiBilancio(AppEnv.EnvConnLocal.Conn, "NoteDiBilancio")
            Memo.WhereString = "Codice = ?"
            Memo.Param(0) = BilancioID
            Memo.GetTable()
            If Not Memo.NoMoreRows Then txtContenuto.Text = Memo("Contenuto") & ""
        End Sub

        Private Sub btnSalva_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSalva.Click
            If txtContenuto.Text = "" Then
                AppDBBaseClass.NoteDiBilancio.CancellaContenuto(AppEnv.EnvConnLocal.Conn, BilancioID)
            ElseIf Not AppDBBaseClass.NoteDiBilancio.SalvaContenuto(AppEnv.EnvConnLocal.Conn, BilancioID, txtContenuto.Text) Then
                AppDBBaseClass.NoteDiBilancio.AccodaContenuto(AppEnv.EnvConnLocal.Conn, BilancioID, txtContenuto.Text)
            End If
            Me.Close()
        End Sub

        Private Sub btnChiudi_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChiudi.Click
            Me.Close()
        End Sub

    End Class
End Namespace
