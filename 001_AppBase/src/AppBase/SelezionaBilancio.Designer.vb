Namespace AppBase
    Partial Class SelezionaBilancio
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

        Protected Friend WithEvents AppGrid1 As AppComponents.AppGrid
        Protected Friend WithEvents LookUpEdit As DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.AppGrid1 = New AppComponents.AppGrid
            Me.LookUpEdit = New DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit
            Me.SuspendLayout()
            '
            'AppGrid1
            '
            Me.AppGrid1.AutoCellStyle = False
            Me.AppGrid1.AutoRowHeight = False
            Me.AppGrid1.DataSource = Nothing
            Me.AppGrid1.Dock = System.Windows.Forms.DockStyle.Fill
            Me.AppGrid1.Location = New System.Drawing.Point(0, 0)
            Me.AppGrid1.Name = "AppGrid1"
            Me.AppGrid1.ShowSearchBar = False
            Me.AppGrid1.Size = New System.Drawing.Size(504, 454)
            Me.AppGrid1.TabIndex = 0
            Me.AppGrid1.UseFilterMenu = True
            Me.AppGrid1.UseNativeGridMenu = False
            '
            'SelezionaBilancio
            '
            Me.ClientSize = New System.Drawing.Size(504, 454)
            Me.Controls.Add(Me.AppGrid1)
            Me.Name = "SelezionaBilancio"
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = "Elenco Bilanci"
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
