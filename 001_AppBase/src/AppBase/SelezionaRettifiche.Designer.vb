Namespace AppBase
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelezionaRettifiche
    Inherits AppWindows.MultiplePageForm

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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SelezionaRettifiche))
        Me.Conferma1 = New System.Windows.Forms.ToolBarButton
        Me.AnnullaSelezione = New System.Windows.Forms.ToolBarButton
        Me.RicercaPanel.SuspendLayout()
        Me.BottonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'CmdToolBar
        '
        resources.ApplyResources(Me.CmdToolBar, "CmdToolBar")
        '
        'RicercaPanel
        '
        resources.ApplyResources(Me.RicercaPanel, "RicercaPanel")
        Me.RicercaPanel.Tag = Me.Ricerca
        '
        'BottonPanel
        '
        resources.ApplyResources(Me.BottonPanel, "BottonPanel")
        '
        'ListGrid
        '
        resources.ApplyResources(Me.ListGrid, "ListGrid")
        '
        'FormStatusBar
        '
        resources.ApplyResources(Me.FormStatusBar, "FormStatusBar")
        '
        'Ricerca
        '
        Me.Ricerca.BackColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(180, Byte), Integer))
        resources.ApplyResources(Me.Ricerca, "Ricerca")
        Me.Ricerca.Tag = New Integer() {-1, 0}
        Me.Ricerca.Value = True
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        '
        'ConfToolBar
        '
        resources.ApplyResources(Me.ConfToolBar, "ConfToolBar")
        '
        'Conferma1
        '
        resources.ApplyResources(Me.Conferma1, "Conferma1")
        Me.Conferma1.Name = "Conferma1"
        '
        'AnnullaSelezione
        '
        Me.AnnullaSelezione.Name = "AnnullaSelezione"
        resources.ApplyResources(Me.AnnullaSelezione, "AnnullaSelezione")
        '
        'SelezionaRettifiche
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "SelezionaRettifiche"
        Me.RicercaPanel.ResumeLayout(False)
        Me.BottonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents AnnullaSelezione As System.Windows.Forms.ToolBarButton
    Friend WithEvents Conferma1 As System.Windows.Forms.ToolBarButton

End Class
End Namespace
