Partial Class SinglePageForm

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
    Public WithEvents Panel1 As System.Windows.Forms.Panel

    Protected WithEvents CmdToolBar As System.Windows.Forms.ToolBar
    Protected WithEvents ImageList1 As System.Windows.Forms.ImageList
    Public WithEvents ListGrid As AppComponents.AppGrid
    Public WithEvents DataEntryPanel As AppComponents.EnhPanel
    Protected WithEvents Splitter1 As System.Windows.Forms.Splitter
    Protected WithEvents Inserisci As System.Windows.Forms.ToolBarButton
    Protected WithEvents Modifica As System.Windows.Forms.ToolBarButton
    Protected WithEvents Elimina As System.Windows.Forms.ToolBarButton

#End Region

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SinglePageForm))
        Me.FormStatusBar = New System.Windows.Forms.StatusBar()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ConfToolBar = New System.Windows.Forms.ToolBar()
        Me.Conferma = New System.Windows.Forms.ToolBarButton()
        Me.Annulla = New System.Windows.Forms.ToolBarButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.CmdToolBar = New System.Windows.Forms.ToolBar()
        Me.Inserisci = New System.Windows.Forms.ToolBarButton()
        Me.Modifica = New System.Windows.Forms.ToolBarButton()
        Me.Elimina = New System.Windows.Forms.ToolBarButton()
        Me.DataEntryPanel = New AppComponents.EnhPanel()
        Me.ListGrid = New AppComponents.AppGrid()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'FormStatusBar
        '
        resources.ApplyResources(Me.FormStatusBar, "FormStatusBar")
        Me.FormStatusBar.Name = "FormStatusBar"
        Me.FormStatusBar.ShowPanels = True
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
        resources.ApplyResources(Me.ConfToolBar, "ConfToolBar")
        Me.ConfToolBar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.Conferma, Me.Annulla})
        Me.ConfToolBar.ImageList = Me.ImageList1
        Me.ConfToolBar.Name = "ConfToolBar"
        Me.ConfToolBar.TabStop = True
        '
        'Conferma
        '
        resources.ApplyResources(Me.Conferma, "Conferma")
        Me.Conferma.Name = "Conferma"
        Me.Conferma.Tag = "3"
        '
        'Annulla
        '
        resources.ApplyResources(Me.Annulla, "Annulla")
        Me.Annulla.Name = "Annulla"
        Me.Annulla.Tag = "4"
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Controls.Add(Me.DataEntryPanel)
        Me.Panel1.Controls.Add(Me.Splitter1)
        Me.Panel1.Controls.Add(Me.ListGrid)
        Me.Panel1.Name = "Panel1"
        '
        'Splitter1
        '
        resources.ApplyResources(Me.Splitter1, "Splitter1")
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.TabStop = False
        '
        'CmdToolBar
        '
        resources.ApplyResources(Me.CmdToolBar, "CmdToolBar")
        Me.CmdToolBar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.Inserisci, Me.Modifica, Me.Elimina})
        Me.CmdToolBar.ImageList = Me.ImageList1
        Me.CmdToolBar.Name = "CmdToolBar"
        Me.CmdToolBar.TabStop = True
        '
        'Inserisci
        '
        resources.ApplyResources(Me.Inserisci, "Inserisci")
        Me.Inserisci.Name = "Inserisci"
        Me.Inserisci.Tag = "0"
        '
        'Modifica
        '
        resources.ApplyResources(Me.Modifica, "Modifica")
        Me.Modifica.Name = "Modifica"
        Me.Modifica.Tag = "1"
        '
        'Elimina
        '
        resources.ApplyResources(Me.Elimina, "Elimina")
        Me.Elimina.Name = "Elimina"
        Me.Elimina.Tag = "2"
        '
        'DataEntryPanel
        '
        Me.DataEntryPanel._BorderTest = False
        resources.ApplyResources(Me.DataEntryPanel, "DataEntryPanel")
        Me.DataEntryPanel.BorderColor = System.Drawing.Color.Gray
        Me.DataEntryPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DataEntryPanel.Name = "DataEntryPanel"
        '
        'ListGrid
        '
        Me.ListGrid.AutoCellStyle = False
        Me.ListGrid.AutoCellStyleColumnIndex = 0
        Me.ListGrid.AutoRowHeight = False
        Me.ListGrid.DataSource = Nothing
        resources.ApplyResources(Me.ListGrid, "ListGrid")
        Me.ListGrid.Name = "ListGrid"
        Me.ListGrid.ShowSearchBar = False
        Me.ListGrid.StyleColumnName = "CodStile"
        Me.ListGrid.UseFilterMenu = True
        Me.ListGrid.UseNativeGridMenu = False
        Me.ListGrid.ViewContextMenu = Nothing
        '
        'SinglePageForm
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.CmdToolBar)
        Me.Controls.Add(Me.ConfToolBar)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.FormStatusBar)
        Me.Name = "SinglePageForm"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
