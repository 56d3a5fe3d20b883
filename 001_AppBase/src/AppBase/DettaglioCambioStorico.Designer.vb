Namespace AppBase
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DettaglioCambioStorico
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		Try
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Me.Button1 = New System.Windows.Forms.Button
        Me.Titolo = New System.Windows.Forms.Label
        Me.gridTabelle = New AppComponents.AppGrid
        Me.Label2 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.BackColor = System.Drawing.SystemColors.Control
        Me.Button1.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Button1.Location = New System.Drawing.Point(486, 345)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 24)
        Me.Button1.TabIndex = 31
        Me.Button1.Text = "Ok"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'Titolo
        '
        Me.Titolo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Titolo.BackColor = System.Drawing.Color.DodgerBlue
        Me.Titolo.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Titolo.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Titolo.Location = New System.Drawing.Point(0, 0)
        Me.Titolo.Name = "Titolo"
        Me.Titolo.Size = New System.Drawing.Size(588, 34)
        Me.Titolo.TabIndex = 32
        Me.Titolo.Text = " Cambio Storico "
        Me.Titolo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'gridTabelle
        '
        Me.gridTabelle.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gridTabelle.AutoCellStyle = False
        Me.gridTabelle.AutoCellStyleColumnIndex = 0
        Me.gridTabelle.AutoRowHeight = False
        Me.gridTabelle.DataSource = Nothing
        Me.gridTabelle.Location = New System.Drawing.Point(12, 71)
        Me.gridTabelle.Name = "gridTabelle"
        Me.gridTabelle.ShowSearchBar = False
        Me.gridTabelle.Size = New System.Drawing.Size(554, 256)
        Me.gridTabelle.StyleColumnName = "CodStile"
        Me.gridTabelle.TabIndex = 35
        Me.gridTabelle.UseFilterMenu = True
        Me.gridTabelle.UseNativeGridMenu = False
        Me.gridTabelle.ViewContextMenu = Nothing
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(70, 13)
        Me.Label2.TabIndex = 36
        Me.Label2.Text = "Elenco Conti:"
        '
        'DettaglioCambioStorico
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 381)
        Me.Controls.Add(Me.gridTabelle)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Titolo)
        Me.Controls.Add(Me.Button1)
        Me.Name = "DettaglioCambioStorico"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Dettaglio"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents Button1 As System.Windows.Forms.Button
    Private WithEvents Titolo As System.Windows.Forms.Label
    Friend WithEvents gridTabelle As AppComponents.AppGrid
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
End Namespace
