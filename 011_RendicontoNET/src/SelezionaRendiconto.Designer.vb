Partial Public Class SelezionaRendiconto
    Inherits AppBase.SelezionaBilancio

#Region " Codice generato da Progress Designer "

    'Form esegue l'override del metodo Dispose per pulire la lista dei componenti.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progress Designer
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progress Designer
    'Può essere modificata utilizzando Progress Designer.
    'NON modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'SelezionaRendiconto
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(504, 454)
        Me.Name = "SelezionaRendiconto"
        Me.Text = " Elenco Rendiconti"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
