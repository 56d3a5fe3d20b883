Partial Class ZoomForm

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Public WithEvents ZoomGrid As AppComponents.AppGrid
    Private WithEvents GridView2 As DevExpress.XtraGrid.Views.Grid.GridView

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ZoomGrid = New AppComponents.AppGrid()
        Me.SuspendLayout()
        '
        'ZoomGrid
        '
        Me.ZoomGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ZoomGrid.DataSource = Nothing
        Me.ZoomGrid.Location = New System.Drawing.Point(8, 8)
        Me.ZoomGrid.Name = "ZoomGrid"
        Me.ZoomGrid.ShowSearchBar = False
        Me.ZoomGrid.Size = New System.Drawing.Size(396, 334)
        Me.ZoomGrid.TabIndex = 0
        Me.ZoomGrid.ViewContextMenu = Nothing
        Me.GridView2 = Me.ZoomGrid.GridView2
        '
        'ZoomForm
        '
        Me.ClientSize = New System.Drawing.Size(412, 354)
        Me.Controls.Add(Me.ZoomGrid)
        Me.Name = "ZoomForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)

    End Sub

End Class
