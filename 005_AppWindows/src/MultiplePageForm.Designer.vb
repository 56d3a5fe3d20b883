Partial Class MultiplePageForm

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region " Proprietà dei controlli "

    Friend WithEvents Conferma As System.Windows.Forms.ToolBarButton
    Public WithEvents FormStatusBar As System.Windows.Forms.StatusBar

    Protected WithEvents Annulla As System.Windows.Forms.ToolBarButton
    Protected WithEvents ConfToolBar As System.Windows.Forms.ToolBar
    Protected WithEvents CmdToolBar As System.Windows.Forms.ToolBar
    Protected WithEvents ImageList1 As System.Windows.Forms.ImageList
    Public WithEvents ListGrid As AppComponents.AppGrid
    Protected WithEvents Inserisci As System.Windows.Forms.ToolBarButton
    Protected WithEvents Modifica As System.Windows.Forms.ToolBarButton
    Protected WithEvents Elimina As System.Windows.Forms.ToolBarButton
    Public WithEvents RicercaPanel As System.Windows.Forms.Panel
    Public WithEvents BottonPanel As System.Windows.Forms.Panel
    Public WithEvents Ricerca As PanelButton

#End Region

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MultiplePageForm))
        Me.FormStatusBar = New System.Windows.Forms.StatusBar()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ConfToolBar = New System.Windows.Forms.ToolBar()
        Me.Conferma = New System.Windows.Forms.ToolBarButton()
        Me.Annulla = New System.Windows.Forms.ToolBarButton()
        Me.CmdToolBar = New System.Windows.Forms.ToolBar()
        Me.Inserisci = New System.Windows.Forms.ToolBarButton()
        Me.Modifica = New System.Windows.Forms.ToolBarButton()
        Me.Elimina = New System.Windows.Forms.ToolBarButton()
        Me.BottonPanel = New System.Windows.Forms.Panel()
        Me.Ricerca = New PanelButton()
        Me.RicercaPanel = New System.Windows.Forms.Panel()
        Me.ListGrid = New AppComponents.AppGrid()
        Me.BottonPanel.SuspendLayout()
        Me.RicercaPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'FormStatusBar
        '
        Me.FormStatusBar.Location = New System.Drawing.Point(0, 478)
        Me.FormStatusBar.Name = "FormStatusBar"
        Me.FormStatusBar.ShowPanels = True
        Me.FormStatusBar.Size = New System.Drawing.Size(736, 24)
        Me.FormStatusBar.TabIndex = 4
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.White
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        '
        'ConfToolBar
        '
        Me.ConfToolBar.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ConfToolBar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.Conferma, Me.Annulla})
        Me.ConfToolBar.ImageList = Me.ImageList1
        Me.ConfToolBar.Name = "ConfToolBar"
        Me.ConfToolBar.Size = New System.Drawing.Size(736, 37)
        Me.ConfToolBar.TabIndex = 1
        Me.ConfToolBar.TabStop = True
        Me.ConfToolBar.Visible = False
        '
        'Conferma
        '
        Me.Conferma.ImageIndex = 3
        Me.Conferma.Name = "Conferma"
        Me.Conferma.Tag = "3"
        Me.Conferma.Text = "Conferma"
        Me.Conferma.ToolTipText = "Salva le modifiche"
        '
        'Annulla
        '
        Me.Annulla.ImageIndex = 4
        Me.Annulla.Name = "Annulla"
        Me.Annulla.Tag = "4"
        Me.Annulla.Text = "Annulla"
        Me.Annulla.ToolTipText = "Annulla le modifiche"
        '
        'CmdToolBar
        '
        Me.CmdToolBar.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.CmdToolBar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.Inserisci, Me.Modifica, Me.Elimina})
        Me.CmdToolBar.ImageList = Me.ImageList1
        Me.CmdToolBar.Name = "CmdToolBar"
        Me.CmdToolBar.Size = New System.Drawing.Size(736, 37)
        Me.CmdToolBar.TabIndex = 0
        Me.CmdToolBar.TabStop = True
        '
        'Inserisci
        '
        Me.Inserisci.ImageIndex = 0
        Me.Inserisci.Name = "Inserisci"
        Me.Inserisci.Tag = "0"
        Me.Inserisci.Text = "Inserisci"
        Me.Inserisci.ToolTipText = "Inserisce un nuovo record"
        '
        'Modifica
        '
        Me.Modifica.ImageIndex = 1
        Me.Modifica.Name = "Modifica"
        Me.Modifica.Tag = "1"
        Me.Modifica.Text = "Modifica"
        Me.Modifica.ToolTipText = "Modifica il record selezionato"
        '
        'Elimina
        '
        Me.Elimina.ImageIndex = 2
        Me.Elimina.Name = "Elimina"
        Me.Elimina.Tag = "2"
        Me.Elimina.Text = "Elimina"
        Me.Elimina.ToolTipText = "Elimina il record selezionato"
        '
        'BottonPanel
        '
        Me.BottonPanel.Controls.Add(Me.Ricerca)
        Me.BottonPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BottonPanel.Name = "BottonPanel"
        Me.BottonPanel.Size = New System.Drawing.Size(744, 31)
        Me.BottonPanel.TabIndex = 2
        '
        'Ricerca
        '
        Me.Ricerca.BackColor = System.Drawing.Color.FromArgb(66, 105, 180)
        Me.Ricerca.Location = New System.Drawing.Point(8, 4)
        Me.Ricerca.Name = "Ricerca"
        Me.Ricerca.Size = New System.Drawing.Size(110, 23)
        Me.Ricerca.Tag = New Integer() {-1, 0}
        Me.Ricerca.Text = "Ricerca"
        Me.Ricerca.Value = True
        '
        'RicercaPanel
        '
        Me.RicercaPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RicercaPanel.Controls.Add(Me.ListGrid)
        Me.RicercaPanel.Location = New System.Drawing.Point(8, 80)
        Me.RicercaPanel.Name = "RicercaPanel"
        Me.RicercaPanel.Size = New System.Drawing.Size(720, 382)
        Me.RicercaPanel.TabIndex = 3
        Me.RicercaPanel.Tag = Me.Ricerca
        '
        'ListGrid
        '
        Me.ListGrid.AutoCellStyle = False
        Me.ListGrid.AutoCellStyleColumnIndex = 0
        Me.ListGrid.AutoRowHeight = False
        Me.ListGrid.DataSource = Nothing
        Me.ListGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListGrid.Name = "ListGrid"
        Me.ListGrid.ShowSearchBar = False
        Me.ListGrid.Size = New System.Drawing.Size(720, 382)
        Me.ListGrid.StyleColumnName = "CodStile"
        Me.ListGrid.TabIndex = 0
        Me.ListGrid.UseFilterMenu = True
        Me.ListGrid.UseNativeGridMenu = False
        Me.ListGrid.ViewContextMenu = Nothing
        '
        'MultiplePageForm
        '
        Me.ClientSize = New System.Drawing.Size(736, 502)
        Me.Controls.Add(Me.RicercaPanel)
        Me.Controls.Add(Me.BottonPanel)
        Me.Controls.Add(Me.ConfToolBar)
        Me.Controls.Add(Me.CmdToolBar)
        Me.Controls.Add(Me.FormStatusBar)
        Me.Name = "MultiplePageForm"
        Me.BottonPanel.ResumeLayout(False)
        Me.RicercaPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
