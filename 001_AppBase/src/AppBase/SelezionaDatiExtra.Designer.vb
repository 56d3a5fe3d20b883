Namespace AppBase
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelezionaDatiExtra
    Inherits AppWindows.MultiplePageForm

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(SelezionaDatiExtra))
        Me.RicercaPanel.SuspendLayout()
        Me.BottonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'CmdToolBar
        '
        Me.CmdToolBar.Visible = True
        '
        'RicercaPanel
        '
        Me.RicercaPanel.Location = New System.Drawing.Point(8, 80)
        Me.RicercaPanel.Size = New System.Drawing.Size(576, 336)
        Me.RicercaPanel.Tag = Me.Ricerca
        Me.RicercaPanel.Visible = True
        '
        'BottonPanel
        '
        Me.BottonPanel.Size = New System.Drawing.Size(600, 31)
        Me.BottonPanel.Visible = True
        '
        'ListGrid
        '
        Me.ListGrid.Size = New System.Drawing.Size(576, 336)
        Me.ListGrid.Visible = True
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        '
        'Ricerca
        '
        Me.Ricerca.BackColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.Ricerca.TabStop = True
        Me.Ricerca.Tag = New Integer() {-1, 0}
        Me.Ricerca.Text = "Ricerca"
        Me.Ricerca.Value = True
        Me.Ricerca.Visible = True
        '
        'SelezionaDatiExtra
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(592, 445)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.RicercaPanel, Me.FormStatusBar, Me.BottonPanel, Me.CmdToolBar})
        Me.Name = "SelezionaDatiExtra"
        Me.Text = "Selezione Dati Extra"
        Me.RicercaPanel.ResumeLayout(False)
        Me.BottonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
