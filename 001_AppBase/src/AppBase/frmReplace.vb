' Builds on the inherited find dialog: the constructor adds a replacement row below the search box
' and moves the inherited controls down to make room. Replacing rests on EnhRichTextBox.Find
' selecting each match, so that setting SelectedText overwrites exactly the match. Single replace
' and replace-all both use the inherited search options and text box.
Namespace AppBase
    ''' <summary>
    ''' Replace dialog of the note editor (frmNota): the find dialog plus a replacement text,
    ''' replacing the current match or all of them.
    ''' </summary>
    Public Class frmReplace
        Inherits frmFind

        Friend WithEvents Label2 As System.Windows.Forms.Label
        Friend WithEvents txtSostituisci As System.Windows.Forms.TextBox
        Friend WithEvents btnSostituisci As System.Windows.Forms.Button
        Friend WithEvents btnSostituisciTutto As System.Windows.Forms.Button

        Public Sub New(ByVal Testo As AppComponents.EnhRichTextBox, ByVal OwnerBounds As System.Drawing.Rectangle)
            ' The base constructor creates the find controls first, so chkMaiuscole, chkParola and
            ' btnChiudi exist before they are moved below.
            MyBase.New(Testo, OwnerBounds)
            Me.Label2 = New System.Windows.Forms.Label
            Me.txtSostituisci = New System.Windows.Forms.TextBox
            Me.btnSostituisci = New System.Windows.Forms.Button
            Me.btnSostituisciTutto = New System.Windows.Forms.Button
            Me.SuspendLayout()
            Me.Label2.Name = "Label2"
            Me.Label2.Location = New System.Drawing.Point(8, 40)
            Me.Label2.Size = New System.Drawing.Size(62, 16)
            Me.Label2.Text = "Sostituisci:"
            Me.txtSostituisci.Name = "txtSostituisci"
            Me.txtSostituisci.Location = New System.Drawing.Point(72, 37)
            Me.txtSostituisci.Size = New System.Drawing.Size(220, 20)
            Me.txtSostituisci.TabIndex = 1
            ' The inherited check boxes and close button shift down so they do not overlap the new
            ' replacement row.
            Me.chkMaiuscole.Top = 66
            Me.chkParola.Top = 88
            Me.btnSostituisci.Name = "btnSostituisci"
            Me.btnSostituisci.Location = New System.Drawing.Point(304, 39)
            Me.btnSostituisci.Size = New System.Drawing.Size(110, 24)
            Me.btnSostituisci.Text = "Sostituisci"
            Me.btnSostituisciTutto.Name = "btnSostituisciTutto"
            Me.btnSostituisciTutto.Location = New System.Drawing.Point(304, 69)
            Me.btnSostituisciTutto.Size = New System.Drawing.Size(110, 24)
            Me.btnSostituisciTutto.Text = "Sostituisci tutto"
            Me.btnChiudi.Top = 99
            Me.Controls.Add(Me.Label2)
            Me.Controls.Add(Me.txtSostituisci)
            Me.Controls.Add(Me.btnSostituisci)
            Me.Controls.Add(Me.btnSostituisciTutto)
            Me.ClientSize = New System.Drawing.Size(424, 132)
            Me.Text = "Sostituisci"
            Me.ResumeLayout(False)
        End Sub

        ''' <summary>True when the selection is the searched text.</summary>
        Private Function SelezioneTrovata() As Boolean
            ' The third argument of String.Compare is ignoreCase, so the check ignores case unless
            ' chkMaiuscole is ticked; an empty selection never counts as a match.
            Return prvTesto.SelectionLength > 0 AndAlso _
                String.Compare(prvTesto.SelectedText, txtTrova.Text, Not chkMaiuscole.Checked) = 0
        End Function

        Private Sub btnSostituisci_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSostituisci.Click
            ' A selection that no longer matches is left alone, so a first click only finds the
            ' next occurrence.
            If SelezioneTrovata() Then
                prvTesto.SelectedText = txtSostituisci.Text
            End If
            TrovaSuccessivo()
        End Sub

        Private Sub btnSostituisciTutto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSostituisciTutto.Click
            Dim Pos As Integer
            Dim Conta As Integer = 0

            If txtTrova.Text = "" Then Exit Sub
            Pos = prvTesto.Find(txtTrova.Text, 0, Opzioni)
            Do While Pos >= 0
                prvTesto.SelectedText = txtSostituisci.Text
                Conta += 1
                ' This stops once the inserted text reaches the end of the text. Example: "aXa",
                ' replacing "a" with "bb": 0 gives "bbXa", the search from 2 finds 3, giving
                ' "bbXbb", and 3+2 >= 5 exits with Conta 2.
                If Pos + txtSostituisci.Text.Length >= prvTesto.TextLength Then Exit Do
                ' The search resumes after the inserted text, so a replacement that contains the
                ' searched text is not matched again.
                Pos = prvTesto.Find(txtTrova.Text, Pos + txtSostituisci.Text.Length, Opzioni)
            Loop
            MessageBox.Show("Sostituzioni eseguite: " & Conta.ToString, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub

    End Class
End Namespace
