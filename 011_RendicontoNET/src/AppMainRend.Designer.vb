Partial Class AppMainRend
    Inherits AppBase.AppMain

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

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AppMainRend))
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryAzienda, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BarManager1
        '
        Me.BarManager1.Bars.AddRange(New DorleMex.XtraBars.Bar() {New DorleMex.XtraBars.Bar(Me.BarManager1, "Fondo ", DorleMex.XtraBars.BarDockStyle.Top, CType(80, DorleMex.XtraBars.BarOptionFlags), New System.Drawing.Rectangle(49, 152, 29, 20), New DorleMex.XtraBars.LinksInfo(New Object() {New DorleMex.XtraBars.LinkPersistInfo(227, Me.Azienda)}), New System.Drawing.Point(2, 0), 0, CType(31, DorleMex.XtraBars.BarCanDockStyle), System.Drawing.Color.Empty, -1, -1), New DorleMex.XtraBars.Bar(Me.BarManager1, "Periodi", DorleMex.XtraBars.BarDockStyle.Top, CType(80, DorleMex.XtraBars.BarOptionFlags), New System.Drawing.Rectangle(0, 0, 29, 20), New DorleMex.XtraBars.LinksInfo(New Object() {New DorleMex.XtraBars.LinkPersistInfo(90, Me.PeriodoA), New DorleMex.XtraBars.LinkPersistInfo(110, Me.MeseA), New DorleMex.XtraBars.LinkPersistInfo(90, Me.PeriodoB), New DorleMex.XtraBars.LinkPersistInfo(110, Me.MeseB), New DorleMex.XtraBars.LinkPersistInfo(90, Me.PeriodoC), New DorleMex.XtraBars.LinkPersistInfo(110, Me.MeseC)}), New System.Drawing.Point(1, 0), 0, CType(31, DorleMex.XtraBars.BarCanDockStyle), System.Drawing.Color.Empty, -1, -1)})
        '
        'RepositoryAzienda
        '
        Me.RepositoryAzienda.Properties.AllowFocused = False
        Me.RepositoryAzienda.Properties.BorderStyle = CType(4, DorleMex.XtraEditors.Controls.BorderStyles)
        Me.RepositoryAzienda.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(CType(-5, DorleMex.XtraEditors.Controls.ButtonPredefines)))
        Me.RepositoryAzienda.Properties.ButtonsBorderStyle = CType(4, DorleMex.XtraEditors.Controls.BorderStyles)
        Me.RepositoryAzienda.Properties.NullString = ""
        Me.RepositoryAzienda.Properties.PopupControlsBorderStyle = CType(5, DorleMex.XtraEditors.Controls.BorderStyles)
        Me.RepositoryAzienda.Properties.PopupWidth = 300
        '
        'BarSubItem1
        '
        Me.BarSubItem1.LinksPersistInfo = New DorleMex.XtraBars.LinksInfo(New Object() {New DorleMex.XtraBars.LinkPersistInfo(Me.BarButtonItem6), New DorleMex.XtraBars.LinkPersistInfo(Me.BarButtonItem1), New DorleMex.XtraBars.LinkPersistInfo(Me.BarButtonItem2), New DorleMex.XtraBars.LinkPersistInfo(Me.BarButtonItem4)})
        '
        'BarSubItem3
        '
        Me.BarSubItem3.LinksPersistInfo = New DorleMex.XtraBars.LinksInfo(New Object() {New DorleMex.XtraBars.LinkPersistInfo(Me.BarButtonItem5), New DorleMex.XtraBars.LinkPersistInfo(Me.BarButtonItem3)})
        '
        'BarSubItem4
        '
        Me.BarSubItem4.LinksPersistInfo = New DorleMex.XtraBars.LinksInfo(New Object() {New DorleMex.XtraBars.LinkPersistInfo(Me.BarButtonItem7)})
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        '
        'BarSubItem2
        '
        Me.BarSubItem2.LinksPersistInfo = New DorleMex.XtraBars.LinksInfo(New Object() {})
        '
        'Bilancio
        '
        Me.Bilancio.LinksPersistInfo = New DorleMex.XtraBars.LinksInfo(New Object() {})
        '
        'AppMainRend
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(856, 550)
        Me.Name = "AppMainRend"
        Me.Text = "Rendiconto.NET - Gestione Rendiconto Fondi"
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryAzienda, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
