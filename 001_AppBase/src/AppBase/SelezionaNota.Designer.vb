Namespace AppBase
    Partial Class SelezionaNota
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

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.AppGrid1 = New AppComponents.AppGrid
            Me.SuspendLayout()
            '
            'AppGrid1
            '
            Me.AppGrid1.Location = New System.Drawing.Point(8, 8)
            Me.AppGrid1.Name = "AppGrid1"
            Me.AppGrid1.Size = New System.Drawing.Size(544, 404)
            '
            'SelezionaNota
            '
            Me.Controls.Add(Me.AppGrid1)
            Me.ClientSize = New System.Drawing.Size(560, 420)
            Me.Name = "SelezionaNota"
            Me.Text = "Seleziona Nota"
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
