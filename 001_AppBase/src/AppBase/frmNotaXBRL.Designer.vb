Namespace AppBase
    Partial Class frmNotaXBRL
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
        Friend WithEvents btnNuova As System.Windows.Forms.Button
        Friend WithEvents btnElimina As System.Windows.Forms.Button
        Friend WithEvents btnRighe As System.Windows.Forms.Button
        Friend WithEvents btnChiudi As System.Windows.Forms.Button

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.AppGrid1 = New AppComponents.AppGrid
            Me.btnNuova = New System.Windows.Forms.Button
            Me.btnElimina = New System.Windows.Forms.Button
            Me.btnRighe = New System.Windows.Forms.Button
            Me.btnChiudi = New System.Windows.Forms.Button
            Me.SuspendLayout()
            '
            'AppGrid1
            '
            Me.AppGrid1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.AppGrid1.Location = New System.Drawing.Point(8, 8)
            Me.AppGrid1.Name = "AppGrid1"
            Me.AppGrid1.Size = New System.Drawing.Size(544, 360)
            '
            'btnNuova
            '
            Me.btnNuova.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnNuova.Location = New System.Drawing.Point(164, 380)
            Me.btnNuova.Name = "btnNuova"
            Me.btnNuova.Size = New System.Drawing.Size(90, 24)
            Me.btnNuova.Text = "Nuova"
            '
            'btnElimina
            '
            Me.btnElimina.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnElimina.Location = New System.Drawing.Point(262, 380)
            Me.btnElimina.Name = "btnElimina"
            Me.btnElimina.Size = New System.Drawing.Size(90, 24)
            Me.btnElimina.Text = "Elimina"
            '
            'btnRighe
            '
            Me.btnRighe.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnRighe.Location = New System.Drawing.Point(360, 380)
            Me.btnRighe.Name = "btnRighe"
            Me.btnRighe.Size = New System.Drawing.Size(90, 24)
            Me.btnRighe.Text = "Righe"
            '
            'btnChiudi
            '
            Me.btnChiudi.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnChiudi.Location = New System.Drawing.Point(460, 380)
            Me.btnChiudi.Name = "btnChiudi"
            Me.btnChiudi.Size = New System.Drawing.Size(90, 24)
            Me.btnChiudi.Text = "Chiudi"
            '
            'frmNotaXBRL
            '
            Me.Controls.Add(Me.AppGrid1)
            Me.Controls.Add(Me.btnNuova)
            Me.Controls.Add(Me.btnElimina)
            Me.Controls.Add(Me.btnRighe)
            Me.Controls.Add(Me.btnChiudi)
            Me.ClientSize = New System.Drawing.Size(560, 420)
            Me.Name = "frmNotaXBRL"
            Me.Text = "Nota XBRL"
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
