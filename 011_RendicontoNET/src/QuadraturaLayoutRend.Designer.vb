Partial Class QuadraturaLayoutRend

'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
        If Not (components Is Nothing) Then
            components.Dispose()
        End If
    End If
    MyBase.Dispose(disposing)
End Sub

    'Richiesto da Progettazione Windows Form

    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice sorgente.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
	Me.SuspendLayout()
	'
	'Label1
	'
	Me.Label1.Text = "Situazione Patrimoniale"
	Me.Label1.Visible = True
	'
	'Label10
	'
	Me.Label10.Text = "Sezione reddituale"
	Me.Label10.Visible = True
	'
	'Label4
	'
	Me.Label4.Visible = True
	'
	'Label5
	'
	Me.Label5.Visible = True
	'
	'Label8
	'
	Me.Label8.Visible = True
	'
	'Label7
	'
	Me.Label7.Visible = True
	'
	'QuadraturaLayoutRend
	'
	Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
	Me.ClientSize = New System.Drawing.Size(512, 422)
	Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.Label10, Me.Label8, Me.Label7, Me.Label5, Me.Label4})
	Me.Name = "QuadraturaLayoutRend"
	Me.ResumeLayout(False)

	End Sub

End Class
