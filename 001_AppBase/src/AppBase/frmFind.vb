Namespace AppBase
    ''' <summary>
    ''' Find dialog of the note editor (frmNota): searches the text of its rich-text box from the
    ''' caret on, with the case and whole-word options.
    ''' </summary>
    Public Class frmFind

        Protected prvTesto As AppComponents.EnhRichTextBox

        Public Sub New(ByVal Testo As AppComponents.EnhRichTextBox, ByVal OwnerBounds As System.Drawing.Rectangle)
            MyBase.New()
            InitializeComponent()
            prvTesto = Testo
            Me.StartPosition = FormStartPosition.Manual
            Me.Location = New System.Drawing.Point(OwnerBounds.Right - Me.Width - 20, OwnerBounds.Top + 80)
        End Sub

        Protected Function Opzioni() As System.Windows.Forms.RichTextBoxFinds
            Dim opt As System.Windows.Forms.RichTextBoxFinds = RichTextBoxFinds.None
            If chkMaiuscole.Checked Then opt = opt Or RichTextBoxFinds.MatchCase
            If chkParola.Checked Then opt = opt Or RichTextBoxFinds.WholeWord
            Return opt
        End Function

        ''' <summary>Selects the next occurrence after the current selection; from the top again when none is left.</summary>
        Protected Function TrovaSuccessivo() As Boolean
            Dim Inizio As Integer
            Dim Pos As Integer

            If txtTrova.Text = "" Then Return False
            Inizio = prvTesto.SelectionStart + prvTesto.SelectionLength
            If Inizio >= prvTesto.TextLength Then Inizio = 0
            Pos = prvTesto.Find(txtTrova.Text, Inizio, Opzioni)
            If Pos < 0 AndAlso Inizio > 0 Then
                Pos = prvTesto.Find(txtTrova.Text, 0, Opzioni)
            End If
            If Pos < 0 Then
                MessageBox.Show("Testo non trovato: " & txtTrova.Text, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If
            prvTesto.ScrollToCaret()
            Return True
        End Function

        Private Sub btnTrova_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTrova.Click
            TrovaSuccessivo()
        End Sub

        Private Sub btnChiudi_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChiudi.Click
            Me.Close()
        End Sub

    End Class
End Namespace
