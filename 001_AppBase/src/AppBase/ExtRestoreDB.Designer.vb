Namespace AppBase
Partial Public Class ExtRestoreDB
    Inherits System.Windows.Forms.Form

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
    'Può essere modificata mediante Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents AppGrid1 As AppComponents.AppGrid
	Friend WithEvents Button1 As System.Windows.Forms.Button
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.Label2 = New System.Windows.Forms.Label
		Me.AppGrid1 = New AppComponents.AppGrid
		Me.Button1 = New System.Windows.Forms.Button
		Me.SuspendLayout()
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.Color.DodgerBlue
		Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
		Me.Label2.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold)
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlLightLight
		Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(544, 32)
		Me.Label2.TabIndex = 17
		Me.Label2.Text = "Gestione ripristino database"
		'
		'AppGrid1
		'
		Me.AppGrid1.AutoCellStyle = False
		Me.AppGrid1.AutoCellStyleColumnIndex = 0
		Me.AppGrid1.AutoRowHeight = False
		Me.AppGrid1.DataSource = Nothing
		Me.AppGrid1.Location = New System.Drawing.Point(16, 48)
		Me.AppGrid1.Name = "AppGrid1"
		Me.AppGrid1.ShowSearchBar = False
		Me.AppGrid1.Size = New System.Drawing.Size(512, 208)
		Me.AppGrid1.StyleColumnName = "CodStile"
		Me.AppGrid1.TabIndex = 19
		Me.AppGrid1.UseFilterMenu = True
		Me.AppGrid1.UseNativeGridMenu = False
		Me.AppGrid1.ViewContextMenu = Nothing
		'
		'Button1
		'
		Me.Button1.BackColor = System.Drawing.SystemColors.ActiveBorder
		Me.Button1.Location = New System.Drawing.Point(384, 272)
		Me.Button1.Name = "Button1"
		Me.Button1.Size = New System.Drawing.Size(144, 32)
		Me.Button1.TabIndex = 20
		Me.Button1.Text = "Esegui ripristino"
		'
		'ExtRestoreDB
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.Color.WhiteSmoke
		Me.ClientSize = New System.Drawing.Size(544, 318)
		Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Button1, Me.AppGrid1, Me.Label2})
		Me.Name = "ExtRestoreDB"
		Me.Text = "ExtRestoreDB"
		Me.ResumeLayout(False)

	End Sub

End Class
End Namespace
