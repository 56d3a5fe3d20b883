Namespace AppBase
    Partial Class ParametriAggregatore
        Inherits System.Windows.Forms.Form

        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        Private components As System.ComponentModel.IContainer

        Friend WithEvents chkPrimaColonna As System.Windows.Forms.CheckBox
        Friend WithEvents chkSecondaColonna As System.Windows.Forms.CheckBox
        Friend WithEvents chkRettificato As System.Windows.Forms.CheckBox
        Friend WithEvents btnOK As System.Windows.Forms.Button
        Friend WithEvents btnAnnulla As System.Windows.Forms.Button

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.chkPrimaColonna = New System.Windows.Forms.CheckBox
            Me.chkSecondaColonna = New System.Windows.Forms.CheckBox
            Me.chkRettificato = New System.Windows.Forms.CheckBox
            Me.btnOK = New System.Windows.Forms.Button
            Me.btnAnnulla = New System.Windows.Forms.Button
            Me.SuspendLayout()
            '
            'chkPrimaColonna
            '
            Me.chkPrimaColonna.Location = New System.Drawing.Point(16, 16)
            Me.chkPrimaColonna.Name = "chkPrimaColonna"
            Me.chkPrimaColonna.Size = New System.Drawing.Size(300, 20)
            Me.chkPrimaColonna.Text = "Aggrega prima colonna"
            '
            'chkSecondaColonna
            '
            Me.chkSecondaColonna.Location = New System.Drawing.Point(16, 44)
            Me.chkSecondaColonna.Name = "chkSecondaColonna"
            Me.chkSecondaColonna.Size = New System.Drawing.Size(300, 20)
            Me.chkSecondaColonna.Text = "Aggrega seconda colonna"
            '
            'chkRettificato
            '
            Me.chkRettificato.Location = New System.Drawing.Point(16, 72)
            Me.chkRettificato.Name = "chkRettificato"
            Me.chkRettificato.Size = New System.Drawing.Size(300, 20)
            Me.chkRettificato.Text = "Usa bilanci rettificati"
            '
            'btnOK
            '
            Me.btnOK.Location = New System.Drawing.Point(136, 110)
            Me.btnOK.Name = "btnOK"
            Me.btnOK.Size = New System.Drawing.Size(90, 24)
            Me.btnOK.Text = "Aggrega"
            '
            'btnAnnulla
            '
            Me.btnAnnulla.Location = New System.Drawing.Point(236, 110)
            Me.btnAnnulla.Name = "btnAnnulla"
            Me.btnAnnulla.Size = New System.Drawing.Size(90, 24)
            Me.btnAnnulla.Text = "Chiudi"
            '
            'ParametriAggregatore
            '
            Me.Controls.Add(Me.chkPrimaColonna)
            Me.Controls.Add(Me.chkSecondaColonna)
            Me.Controls.Add(Me.chkRettificato)
            Me.Controls.Add(Me.btnOK)
            Me.Controls.Add(Me.btnAnnulla)
            Me.ClientSize = New System.Drawing.Size(340, 146)
            Me.Name = "ParametriAggregatore"
            Me.Text = "Parametri Aggregazione"
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
