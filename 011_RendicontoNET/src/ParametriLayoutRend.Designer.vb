Partial Class ParametriLayoutRend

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
	CType(Me.TxtBil, System.ComponentModel.ISupportInitialize).BeginInit()
	Me.SuspendLayout()
	'
	'Button2
	'
	Me.Button2.Location = New System.Drawing.Point(269, 353)
	Me.Button2.Visible = True
	'
	'LTipoConto
	'
	Me.LTipoConto.Size = New System.Drawing.Size(72, 16)
	Me.LTipoConto.Text = "Rendiconto"
	Me.LTipoConto.Visible = True
	'
	'Button1
	'
	Me.Button1.Location = New System.Drawing.Point(190, 353)
	Me.Button1.Visible = True
	'
	'TxtBil
	'
	Me.TxtBil.Visible = True
	'
	'ParametriLayoutRend
	'
	Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
	Me.ClientSize = New System.Drawing.Size(354, 388)
	Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.TxtBil, Me.LTipoConto, Me.Button1, Me.Button2})
	Me.Name = "ParametriLayoutRend"
	CType(Me.TxtBil, System.ComponentModel.ISupportInitialize).EndInit()
	Me.ResumeLayout(False)

	End Sub

End Class
