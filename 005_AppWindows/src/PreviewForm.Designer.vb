Partial Class PreviewForm

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Public WithEvents Titolo As System.Windows.Forms.Label
    Public WithEvents ZoomGrid As AppComponents.AppGrid
    Public WithEvents Button1 As System.Windows.Forms.Button
    Public WithEvents Button2 As System.Windows.Forms.Button
    Public WithEvents AnteprimaButton As System.Windows.Forms.Button

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Titolo = New System.Windows.Forms.Label()
        Me.ZoomGrid = New AppComponents.AppGrid()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.AnteprimaButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Titolo
        '
        Me.Titolo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Titolo.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold)
        Me.Titolo.Location = New System.Drawing.Point(8, 8)
        Me.Titolo.Name = "Titolo"
        Me.Titolo.Size = New System.Drawing.Size(426, 23)
        Me.Titolo.TabIndex = 0
        '
        'ZoomGrid
        '
        Me.ZoomGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ZoomGrid.DataSource = Nothing
        Me.ZoomGrid.Location = New System.Drawing.Point(8, 36)
        Me.ZoomGrid.Name = "ZoomGrid"
        Me.ZoomGrid.ShowSearchBar = False
        Me.ZoomGrid.Size = New System.Drawing.Size(426, 318)
        Me.ZoomGrid.TabIndex = 1
        Me.ZoomGrid.ViewContextMenu = Nothing
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Button1.Location = New System.Drawing.Point(254, 364)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(86, 25)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "Conferma"
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button2.Location = New System.Drawing.Point(348, 364)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(86, 25)
        Me.Button2.TabIndex = 3
        Me.Button2.Text = "Annulla"
        '
        'AnteprimaButton
        '
        Me.AnteprimaButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.AnteprimaButton.Location = New System.Drawing.Point(8, 364)
        Me.AnteprimaButton.Name = "AnteprimaButton"
        Me.AnteprimaButton.Size = New System.Drawing.Size(86, 25)
        Me.AnteprimaButton.TabIndex = 4
        Me.AnteprimaButton.Text = "Anteprima"
        Me.AnteprimaButton.Visible = False
        '
        'PreviewForm
        '
        Me.AcceptButton = Me.Button1
        Me.CancelButton = Me.Button2
        Me.ClientSize = New System.Drawing.Size(442, 398)
        Me.Controls.Add(Me.Titolo)
        Me.Controls.Add(Me.ZoomGrid)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.AnteprimaButton)
        Me.Name = "PreviewForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)

    End Sub

End Class
