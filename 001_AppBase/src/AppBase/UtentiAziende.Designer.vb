Namespace AppBase
Partial Class UtentiAziende
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents PersistentRepository1 As DorleMex.XtraEditors.Repository.PersistentRepository
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents RepositoryItemTextEdit1 As DorleMex.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents GridControl2 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView2 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl
        Me.PersistentRepository1 = New DorleMex.XtraEditors.Repository.PersistentRepository
        Me.RepositoryItemTextEdit1 = New DorleMex.XtraEditors.Repository.RepositoryItemTextEdit
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView
        Me.GridControl2 = New DevExpress.XtraGrid.GridControl
        Me.GridView2 = New DevExpress.XtraGrid.Views.Grid.GridView
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GridControl1
        '
        Me.GridControl1.EditorsRepository = Me.PersistentRepository1
        Me.GridControl1.Location = New System.Drawing.Point(16, 40)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(264, 272)
        Me.GridControl1.TabIndex = 0
        '
        'PersistentRepository1
        '
        Me.PersistentRepository1.Items.AddRange(New DorleMex.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemTextEdit1})
        '
        'RepositoryItemTextEdit1
        '
        Me.RepositoryItemTextEdit1.Name = "RepositoryItemTextEdit1"
        Me.RepositoryItemTextEdit1.Properties.AllowFocused = False
        Me.RepositoryItemTextEdit1.Properties.AutoHeight = False
        Me.RepositoryItemTextEdit1.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.NoBorder
        '
        'GridView1
        '
        Me.GridView1.BehaviorOptions = CType((DevExpress.XtraGrid.Views.Grid.BehaviorOptionsFlags.Setup Or (((DevExpress.XtraGrid.Views.Grid.BehaviorOptionsFlags.SetNewOnEnter Or (DevExpress.XtraGrid.Views.Grid.BehaviorOptionsFlags.SetNewOnEnterTimeout Or DevExpress.XtraGrid.Views.Grid.BehaviorOptionsFlags.SetNewOnClick)) _
                    Or DevExpress.XtraGrid.Views.Grid.BehaviorOptionsFlags.SetNewOnTyping) _
                    Or DevExpress.XtraGrid.Views.Grid.BehaviorOptionsFlags.SetNewOnCalcEditEnter)), DevExpress.XtraGrid.Views.Grid.BehaviorOptionsFlags)
        Me.GridView1.DefaultEdit = Me.RepositoryItemTextEdit1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.ViewOptions = CType((DevExpress.XtraGrid.Views.Grid.ViewOptionsFlags.EnableAppearanceOddRow Or (DevExpress.XtraGrid.Views.Grid.ViewOptionsFlags.ColumnAutoWidth Or ((DevExpress.XtraGrid.Views.Grid.ViewOptionsFlags.ShowIndicator Or DevExpress.XtraGrid.Views.Grid.ViewOptionsFlags.ShowFooter) _
                    Or DevExpress.XtraGrid.Views.Grid.ViewOptionsFlags.ShowHorzLines))), DevExpress.XtraGrid.Views.Grid.ViewOptionsFlags)
        '
        'GridControl2
        '
        Me.GridControl2.EditorsRepository = Me.PersistentRepository1
        Me.GridControl2.Location = New System.Drawing.Point(352, 40)
        Me.GridControl2.MainView = Me.GridView2
        Me.GridControl2.Name = "GridControl2"
        Me.GridControl2.Size = New System.Drawing.Size(264, 272)
        Me.GridControl2.TabIndex = 1
        '
        'GridView2
        '
        Me.GridView2.BehaviorOptions = CType((DevExpress.XtraGrid.Views.Grid.BehaviorOptionsFlags.Setup Or (((DevExpress.XtraGrid.Views.Grid.BehaviorOptionsFlags.SetNewOnEnter Or (DevExpress.XtraGrid.Views.Grid.BehaviorOptionsFlags.SetNewOnEnterTimeout Or DevExpress.XtraGrid.Views.Grid.BehaviorOptionsFlags.SetNewOnClick)) _
                    Or DevExpress.XtraGrid.Views.Grid.BehaviorOptionsFlags.SetNewOnTyping) _
                    Or DevExpress.XtraGrid.Views.Grid.BehaviorOptionsFlags.SetNewOnCalcEditEnter)), DevExpress.XtraGrid.Views.Grid.BehaviorOptionsFlags)
        Me.GridView2.DefaultEdit = Me.RepositoryItemTextEdit1
        Me.GridView2.Name = "GridView2"
        Me.GridView2.VertScrollTipFieldName = Nothing
        Me.GridView2.ViewOptions = CType((DevExpress.XtraGrid.Views.Grid.ViewOptionsFlags.EnableAppearanceOddRow Or (DevExpress.XtraGrid.Views.Grid.ViewOptionsFlags.ColumnAutoWidth Or ((DevExpress.XtraGrid.Views.Grid.ViewOptionsFlags.ShowIndicator Or DevExpress.XtraGrid.Views.Grid.ViewOptionsFlags.ShowFooter) _
                    Or DevExpress.XtraGrid.Views.Grid.ViewOptionsFlags.ShowHorzLines))), DevExpress.XtraGrid.Views.Grid.ViewOptionsFlags)
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(296, 208)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(40, 32)
        Me.Button3.TabIndex = 4
        Me.Button3.Text = "<"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(296, 168)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(40, 32)
        Me.Button4.TabIndex = 5
        Me.Button4.Text = ">"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(353, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(264, 14)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Aziende in gestione :"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(17, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(264, 14)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Elenco aziende :"
        '
        'UtentiStrutture
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(632, 334)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label2, Me.Label1, Me.Button4, Me.Button3, Me.GridControl2, Me.GridControl1})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "UtentiAziende"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Utenti Aziende"
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
