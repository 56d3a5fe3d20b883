Namespace AppBase
    Partial Class VariazioniConto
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

        Friend WithEvents AppGrid1 As AppComponents.AppGrid
        Friend WithEvents btnChiudi As System.Windows.Forms.Button
        Friend WithEvents btnSalva As System.Windows.Forms.Button

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.AppGrid1 = New AppComponents.AppGrid
            Me.btnChiudi = New System.Windows.Forms.Button
            Me.btnSalva = New System.Windows.Forms.Button
            Me.SuspendLayout()
            '
            'AppGrid1
            '
            Me.AppGrid1.Location = New System.Drawing.Point(8, 8)
            Me.AppGrid1.Name = "AppGrid1"
            Me.AppGrid1.Size = New System.Drawing.Size(544, 360)
            '
            'btnChiudi
            '
            Me.btnChiudi.Location = New System.Drawing.Point(460, 380)
            Me.btnChiudi.Name = "btnChiudi"
            Me.btnChiudi.Size = New System.Drawing.Size(90, 24)
            Me.btnChiudi.Text = "Chiudi"
            '
            'btnSalva
            '
            Me.btnSalva.Location = New System.Drawing.Point(364, 380)
            Me.btnSalva.Name = "btnSalva"
            Me.btnSalva.Size = New System.Drawing.Size(90, 24)
            Me.btnSalva.Text = "Salva"
            '
            'VariazioniConto
            '
            Me.Controls.Add(Me.AppGrid1)
            Me.Controls.Add(Me.btnChiudi)
            Me.Controls.Add(Me.btnSalva)
            Me.ClientSize = New System.Drawing.Size(560, 420)
            Me.Name = "VariazioniConto"
            Me.Text = "Variazioni Conto"
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
