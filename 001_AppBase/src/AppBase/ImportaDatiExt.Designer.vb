Namespace AppBase
    Partial Class ImportaDatiExt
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
        Friend WithEvents btnImporta As System.Windows.Forms.Button
        Friend WithEvents btnChiudi As System.Windows.Forms.Button

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.AppGrid1 = New AppComponents.AppGrid
            Me.btnImporta = New System.Windows.Forms.Button
            Me.btnChiudi = New System.Windows.Forms.Button
            Me.SuspendLayout()
            '
            'AppGrid1
            '
            Me.AppGrid1.Location = New System.Drawing.Point(8, 8)
            Me.AppGrid1.Name = "AppGrid1"
            Me.AppGrid1.Size = New System.Drawing.Size(544, 360)
            '
            'btnImporta
            '
            Me.btnImporta.Location = New System.Drawing.Point(300, 380)
            Me.btnImporta.Name = "btnImporta"
            Me.btnImporta.Size = New System.Drawing.Size(90, 24)
            Me.btnImporta.Text = "Importa"
            '
            'btnChiudi
            '
            Me.btnChiudi.Location = New System.Drawing.Point(400, 380)
            Me.btnChiudi.Name = "btnChiudi"
            Me.btnChiudi.Size = New System.Drawing.Size(90, 24)
            Me.btnChiudi.Text = "Chiudi"
            '
            'ImportaDatiExt
            '
            Me.Controls.Add(Me.AppGrid1)
            Me.Controls.Add(Me.btnImporta)
            Me.Controls.Add(Me.btnChiudi)
            Me.ClientSize = New System.Drawing.Size(560, 420)
            Me.Name = "ImportaDatiExt"
            Me.Text = "Importazione Dati"
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
