Namespace AppBase
Partial Class SelezionaConto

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

    'NOTA: le procedure che seguono sono state modificate utilizzando Progettazione Windows Form.  
    'Non modificarle nell'editor del codice.
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents AttivaFiltro As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents AnnullaFiltroCol As System.Windows.Forms.MenuItem
    Friend WithEvents AnnullaFiltro As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem14 As System.Windows.Forms.MenuItem
    Friend WithEvents SelezionaTipoConto As System.Windows.Forms.MenuItem
    Friend WithEvents Tutti As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem17 As System.Windows.Forms.MenuItem
    Friend WithEvents Attivo As System.Windows.Forms.MenuItem
    Friend WithEvents Passivo As System.Windows.Forms.MenuItem
    Public WithEvents CapitaleNetto As System.Windows.Forms.MenuItem
    Friend WithEvents ContoEconomico As System.Windows.Forms.MenuItem
    Friend WithEvents Costo As System.Windows.Forms.MenuItem
    Friend WithEvents Ricavo As System.Windows.Forms.MenuItem
    Public WithEvents ContoOrdine As System.Windows.Forms.MenuItem

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(SelezionaConto))
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.AttivaFiltro = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.AnnullaFiltroCol = New System.Windows.Forms.MenuItem
        Me.AnnullaFiltro = New System.Windows.Forms.MenuItem
        Me.MenuItem14 = New System.Windows.Forms.MenuItem
        Me.SelezionaTipoConto = New System.Windows.Forms.MenuItem
        Me.Tutti = New System.Windows.Forms.MenuItem
        Me.MenuItem17 = New System.Windows.Forms.MenuItem
        Me.Attivo = New System.Windows.Forms.MenuItem
        Me.Passivo = New System.Windows.Forms.MenuItem
        Me.CapitaleNetto = New System.Windows.Forms.MenuItem
        Me.ContoEconomico = New System.Windows.Forms.MenuItem
        Me.Costo = New System.Windows.Forms.MenuItem
        Me.Ricavo = New System.Windows.Forms.MenuItem
        Me.ContoOrdine = New System.Windows.Forms.MenuItem
        Me.RicercaPanel.SuspendLayout()
        Me.BottonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ListGrid
        '
        Me.ListGrid.Size = CType(resources.GetObject("ListGrid.Size"), System.Drawing.Size)
        Me.ListGrid.Visible = CType(resources.GetObject("ListGrid.Visible"), Boolean)
        '
        'RicercaPanel
        '
        Me.RicercaPanel.Size = CType(resources.GetObject("RicercaPanel.Size"), System.Drawing.Size)
        Me.RicercaPanel.Tag = Me.Ricerca
        Me.RicercaPanel.Visible = CType(resources.GetObject("RicercaPanel.Visible"), Boolean)
        '
        'Ricerca
        '
        Me.Ricerca.BackColor = System.Drawing.Color.FromArgb(66, 105, 180)
        Me.Ricerca.Tag = New Integer() {-1, 0}
        Me.Ricerca.Value = True
        Me.Ricerca.Visible = CType(resources.GetObject("Ricerca.Visible"), Boolean)
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        '
        'CmdToolBar
        '
        Me.CmdToolBar.Visible = CType(resources.GetObject("CmdToolBar.Visible"), Boolean)
        '
        'BottonPanel
        '
        Me.BottonPanel.Size = CType(resources.GetObject("BottonPanel.Size"), System.Drawing.Size)
        Me.BottonPanel.Visible = CType(resources.GetObject("BottonPanel.Visible"), Boolean)
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.AttivaFiltro, Me.MenuItem7, Me.AnnullaFiltroCol, Me.AnnullaFiltro, Me.MenuItem14, Me.SelezionaTipoConto})
        Me.ContextMenu1.RightToLeft = CType(resources.GetObject("ContextMenu1.RightToLeft"), System.Windows.Forms.RightToLeft)
        '
        'AttivaFiltro
        '
        Me.AttivaFiltro.Enabled = CType(resources.GetObject("AttivaFiltro.Enabled"), Boolean)
        Me.AttivaFiltro.Index = 0
        Me.AttivaFiltro.Shortcut = CType(resources.GetObject("AttivaFiltro.Shortcut"), System.Windows.Forms.Shortcut)
        Me.AttivaFiltro.ShowShortcut = CType(resources.GetObject("AttivaFiltro.ShowShortcut"), Boolean)
        Me.AttivaFiltro.Text = resources.GetString("AttivaFiltro.Text")
        Me.AttivaFiltro.Visible = CType(resources.GetObject("AttivaFiltro.Visible"), Boolean)
        '
        'MenuItem7
        '
        Me.MenuItem7.Enabled = CType(resources.GetObject("MenuItem7.Enabled"), Boolean)
        Me.MenuItem7.Index = 1
        Me.MenuItem7.Shortcut = CType(resources.GetObject("MenuItem7.Shortcut"), System.Windows.Forms.Shortcut)
        Me.MenuItem7.ShowShortcut = CType(resources.GetObject("MenuItem7.ShowShortcut"), Boolean)
        Me.MenuItem7.Text = resources.GetString("MenuItem7.Text")
        Me.MenuItem7.Visible = CType(resources.GetObject("MenuItem7.Visible"), Boolean)
        '
        'AnnullaFiltroCol
        '
        Me.AnnullaFiltroCol.Enabled = CType(resources.GetObject("AnnullaFiltroCol.Enabled"), Boolean)
        Me.AnnullaFiltroCol.Index = 2
        Me.AnnullaFiltroCol.Shortcut = CType(resources.GetObject("AnnullaFiltroCol.Shortcut"), System.Windows.Forms.Shortcut)
        Me.AnnullaFiltroCol.ShowShortcut = CType(resources.GetObject("AnnullaFiltroCol.ShowShortcut"), Boolean)
        Me.AnnullaFiltroCol.Text = resources.GetString("AnnullaFiltroCol.Text")
        Me.AnnullaFiltroCol.Visible = CType(resources.GetObject("AnnullaFiltroCol.Visible"), Boolean)
        '
        'AnnullaFiltro
        '
        Me.AnnullaFiltro.Enabled = CType(resources.GetObject("AnnullaFiltro.Enabled"), Boolean)
        Me.AnnullaFiltro.Index = 3
        Me.AnnullaFiltro.Shortcut = CType(resources.GetObject("AnnullaFiltro.Shortcut"), System.Windows.Forms.Shortcut)
        Me.AnnullaFiltro.ShowShortcut = CType(resources.GetObject("AnnullaFiltro.ShowShortcut"), Boolean)
        Me.AnnullaFiltro.Text = resources.GetString("AnnullaFiltro.Text")
        Me.AnnullaFiltro.Visible = CType(resources.GetObject("AnnullaFiltro.Visible"), Boolean)
        '
        'MenuItem14
        '
        Me.MenuItem14.Enabled = CType(resources.GetObject("MenuItem14.Enabled"), Boolean)
        Me.MenuItem14.Index = 4
        Me.MenuItem14.Shortcut = CType(resources.GetObject("MenuItem14.Shortcut"), System.Windows.Forms.Shortcut)
        Me.MenuItem14.ShowShortcut = CType(resources.GetObject("MenuItem14.ShowShortcut"), Boolean)
        Me.MenuItem14.Text = resources.GetString("MenuItem14.Text")
        Me.MenuItem14.Visible = CType(resources.GetObject("MenuItem14.Visible"), Boolean)
        '
        'SelezionaTipoConto
        '
        Me.SelezionaTipoConto.Enabled = CType(resources.GetObject("SelezionaTipoConto.Enabled"), Boolean)
        Me.SelezionaTipoConto.Index = 5
        Me.SelezionaTipoConto.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Tutti, Me.MenuItem17, Me.Attivo, Me.Passivo, Me.CapitaleNetto, Me.ContoEconomico, Me.Costo, Me.Ricavo, Me.ContoOrdine})
        Me.SelezionaTipoConto.Shortcut = CType(resources.GetObject("SelezionaTipoConto.Shortcut"), System.Windows.Forms.Shortcut)
        Me.SelezionaTipoConto.ShowShortcut = CType(resources.GetObject("SelezionaTipoConto.ShowShortcut"), Boolean)
        Me.SelezionaTipoConto.Text = resources.GetString("SelezionaTipoConto.Text")
        Me.SelezionaTipoConto.Visible = CType(resources.GetObject("SelezionaTipoConto.Visible"), Boolean)
        '
        'Tutti
        '
        Me.Tutti.Checked = True
        Me.Tutti.Enabled = CType(resources.GetObject("Tutti.Enabled"), Boolean)
        Me.Tutti.Index = 0
        Me.Tutti.Shortcut = CType(resources.GetObject("Tutti.Shortcut"), System.Windows.Forms.Shortcut)
        Me.Tutti.ShowShortcut = CType(resources.GetObject("Tutti.ShowShortcut"), Boolean)
        Me.Tutti.Text = resources.GetString("Tutti.Text")
        Me.Tutti.Visible = CType(resources.GetObject("Tutti.Visible"), Boolean)
        '
        'MenuItem17
        '
        Me.MenuItem17.Enabled = CType(resources.GetObject("MenuItem17.Enabled"), Boolean)
        Me.MenuItem17.Index = 1
        Me.MenuItem17.Shortcut = CType(resources.GetObject("MenuItem17.Shortcut"), System.Windows.Forms.Shortcut)
        Me.MenuItem17.ShowShortcut = CType(resources.GetObject("MenuItem17.ShowShortcut"), Boolean)
        Me.MenuItem17.Text = resources.GetString("MenuItem17.Text")
        Me.MenuItem17.Visible = CType(resources.GetObject("MenuItem17.Visible"), Boolean)
        '
        'Attivo
        '
        Me.Attivo.Enabled = CType(resources.GetObject("Attivo.Enabled"), Boolean)
        Me.Attivo.Index = 2
        Me.Attivo.Shortcut = CType(resources.GetObject("Attivo.Shortcut"), System.Windows.Forms.Shortcut)
        Me.Attivo.ShowShortcut = CType(resources.GetObject("Attivo.ShowShortcut"), Boolean)
        Me.Attivo.Text = resources.GetString("Attivo.Text")
        Me.Attivo.Visible = CType(resources.GetObject("Attivo.Visible"), Boolean)
        '
        'Passivo
        '
        Me.Passivo.Enabled = CType(resources.GetObject("Passivo.Enabled"), Boolean)
        Me.Passivo.Index = 3
        Me.Passivo.Shortcut = CType(resources.GetObject("Passivo.Shortcut"), System.Windows.Forms.Shortcut)
        Me.Passivo.ShowShortcut = CType(resources.GetObject("Passivo.ShowShortcut"), Boolean)
        Me.Passivo.Text = resources.GetString("Passivo.Text")
        Me.Passivo.Visible = CType(resources.GetObject("Passivo.Visible"), Boolean)
        '
        'CapitaleNetto
        '
        Me.CapitaleNetto.Enabled = CType(resources.GetObject("CapitaleNetto.Enabled"), Boolean)
        Me.CapitaleNetto.Index = 4
        Me.CapitaleNetto.Shortcut = CType(resources.GetObject("CapitaleNetto.Shortcut"), System.Windows.Forms.Shortcut)
        Me.CapitaleNetto.ShowShortcut = CType(resources.GetObject("CapitaleNetto.ShowShortcut"), Boolean)
        Me.CapitaleNetto.Text = resources.GetString("CapitaleNetto.Text")
        Me.CapitaleNetto.Visible = CType(resources.GetObject("CapitaleNetto.Visible"), Boolean)
        '
        'ContoEconomico
        '
        Me.ContoEconomico.Enabled = CType(resources.GetObject("ContoEconomico.Enabled"), Boolean)
        Me.ContoEconomico.Index = 5
        Me.ContoEconomico.Shortcut = CType(resources.GetObject("ContoEconomico.Shortcut"), System.Windows.Forms.Shortcut)
        Me.ContoEconomico.ShowShortcut = CType(resources.GetObject("ContoEconomico.ShowShortcut"), Boolean)
        Me.ContoEconomico.Text = resources.GetString("ContoEconomico.Text")
        Me.ContoEconomico.Visible = CType(resources.GetObject("ContoEconomico.Visible"), Boolean)
        '
        'Costo
        '
        Me.Costo.Enabled = CType(resources.GetObject("Costo.Enabled"), Boolean)
        Me.Costo.Index = 6
        Me.Costo.Shortcut = CType(resources.GetObject("Costo.Shortcut"), System.Windows.Forms.Shortcut)
        Me.Costo.ShowShortcut = CType(resources.GetObject("Costo.ShowShortcut"), Boolean)
        Me.Costo.Text = resources.GetString("Costo.Text")
        Me.Costo.Visible = CType(resources.GetObject("Costo.Visible"), Boolean)
        '
        'Ricavo
        '
        Me.Ricavo.Enabled = CType(resources.GetObject("Ricavo.Enabled"), Boolean)
        Me.Ricavo.Index = 7
        Me.Ricavo.Shortcut = CType(resources.GetObject("Ricavo.Shortcut"), System.Windows.Forms.Shortcut)
        Me.Ricavo.ShowShortcut = CType(resources.GetObject("Ricavo.ShowShortcut"), Boolean)
        Me.Ricavo.Text = resources.GetString("Ricavo.Text")
        Me.Ricavo.Visible = CType(resources.GetObject("Ricavo.Visible"), Boolean)
        '
        'ContoOrdine
        '
        Me.ContoOrdine.Enabled = CType(resources.GetObject("ContoOrdine.Enabled"), Boolean)
        Me.ContoOrdine.Index = 8
        Me.ContoOrdine.Shortcut = CType(resources.GetObject("ContoOrdine.Shortcut"), System.Windows.Forms.Shortcut)
        Me.ContoOrdine.ShowShortcut = CType(resources.GetObject("ContoOrdine.ShowShortcut"), Boolean)
        Me.ContoOrdine.Text = resources.GetString("ContoOrdine.Text")
        Me.ContoOrdine.Visible = CType(resources.GetObject("ContoOrdine.Visible"), Boolean)
        '
        'SelezionaConto
        '
        Me.AccessibleDescription = CType(resources.GetObject("$this.AccessibleDescription"), String)
        Me.AccessibleName = CType(resources.GetObject("$this.AccessibleName"), String)
        Me.Anchor = CType(resources.GetObject("$this.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.AutoScaleBaseSize = CType(resources.GetObject("$this.AutoScaleBaseSize"), System.Drawing.Size)
        Me.AutoScroll = CType(resources.GetObject("$this.AutoScroll"), Boolean)
        Me.AutoScrollMargin = CType(resources.GetObject("$this.AutoScrollMargin"), System.Drawing.Size)
        Me.AutoScrollMinSize = CType(resources.GetObject("$this.AutoScrollMinSize"), System.Drawing.Size)
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = CType(resources.GetObject("$this.ClientSize"), System.Drawing.Size)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.RicercaPanel, Me.BottonPanel, Me.ConfToolBar, Me.CmdToolBar, Me.FormStatusBar})
        Me.Dock = CType(resources.GetObject("$this.Dock"), System.Windows.Forms.DockStyle)
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.MaximumSize = CType(resources.GetObject("$this.MaximumSize"), System.Drawing.Size)
        Me.MinimumSize = CType(resources.GetObject("$this.MinimumSize"), System.Drawing.Size)
        Me.Name = "SelezionaConto"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        Me.Visible = CType(resources.GetObject("$this.Visible"), Boolean)
        Me.RicercaPanel.ResumeLayout(False)
        Me.BottonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
