Partial Public Class RettificheRend
    Inherits AppBase.Rettifiche

#Region " Codice generato da Progress Designer "

    'Form esegue l'override del metodo Dispose per pulire la lista dei componenti.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progress Designer
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progress Designer
    'Può essere modificata utilizzando Progress Designer.
    'NON modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(RettificheRend))
        Me.GroupBox2.SuspendLayout()
        CType(Me.LookUpTipoRettifiche, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RicercaPanel.SuspendLayout()
        Me.BottonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Visible = True
        '
        'LTipoRettifica
        '
        Me.LTipoRettifica.Visible = True
        '
        'LookUpTipoRettifiche
        '
        Me.LookUpTipoRettifiche.Properties.PopupWidth = 504
        Me.LookUpTipoRettifiche.Properties.ShowDropDown = DorleMex.XtraEditors.Controls.ShowDropDown.Never
        Me.LookUpTipoRettifiche.Visible = True
        '
        'Label5
        '
        Me.Label5.Visible = True
        '
        'CmdToolBar
        '
        Me.CmdToolBar.Visible = True
        '
        'RicercaPanel
        '
        Me.RicercaPanel.Size = New System.Drawing.Size(720, 406)
        Me.RicercaPanel.Visible = True
        '
        'BottonPanel
        '
        Me.BottonPanel.Size = New System.Drawing.Size(744, 31)
        Me.BottonPanel.Visible = True
        '
        'ListGrid
        '
        Me.ListGrid.Size = New System.Drawing.Size(720, 406)
        Me.ListGrid.Visible = True
        '
        'Ricerca
        '
        Me.Ricerca.Tag = New Integer() {-1, 0}
        Me.Ricerca.Visible = True
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        '
        'RettificheRend
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(736, 502)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.RicercaPanel, Me.BottonPanel, Me.ConfToolBar, Me.CmdToolBar, Me.FormStatusBar})
        Me.Name = "RettificheRend"
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.LookUpTipoRettifiche, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RicercaPanel.ResumeLayout(False)
        Me.BottonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
