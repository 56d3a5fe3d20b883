' Shows DocumentText in the webContenuto browser, and uses Titolo as the window caption and
' DescProspetto as the label text when they are non-empty. The fields are read only in Load, so
' set them before showing the form.
Namespace AppBase
Public Class frmVisualizzaProspetto
    Public AppEnv As AppObject.AppEnv
    Public Titolo As String
    Public DescProspetto As String
    Public DocumentText As String

    Private Sub frmVisualizzaProspetto_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Me.DesignMode Then Exit Sub

        If Titolo <> "" Then
            Me.Text = " " & Titolo
        End If

        If DescProspetto <> "" Then
            lblTitolo.Text = " " & DescProspetto
        End If

        webContenuto.DocumentText = DocumentText
    End Sub
End Class
End Namespace
