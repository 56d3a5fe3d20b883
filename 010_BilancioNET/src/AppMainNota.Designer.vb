Partial Class AppMainNota
    Inherits AppBase.AppMain

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer

    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AppMainNota))
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryAzienda, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Bars
        '
        Me.BarManager1.Bars.AddRange(New DorleMex.XtraBars.Bar() {New DorleMex.XtraBars.Bar(Me.BarManager1, "Periodi", DorleMex.XtraBars.BarDockStyle.Top, CType(80, DorleMex.XtraBars.BarOptionFlags), New System.Drawing.Rectangle(97, 218, 113, 23), New DorleMex.XtraBars.LinksInfo(New Object() {New DorleMex.XtraBars.LinkPersistInfo(90, Me.PeriodoA), New DorleMex.XtraBars.LinkPersistInfo(110, Me.MeseA), New DorleMex.XtraBars.LinkPersistInfo(90, Me.PeriodoB), New DorleMex.XtraBars.LinkPersistInfo(110, Me.MeseB), New DorleMex.XtraBars.LinkPersistInfo(90, Me.PeriodoC), New DorleMex.XtraBars.LinkPersistInfo(110, Me.MeseC)}), New System.Drawing.Point(1, 0), 0, CType((((DorleMex.XtraBars.BarCanDockStyle.Floating Or DorleMex.XtraBars.BarCanDockStyle.Left) _
                            Or DorleMex.XtraBars.BarCanDockStyle.Top) _
                            Or DorleMex.XtraBars.BarCanDockStyle.Right) _
                            Or DorleMex.XtraBars.BarCanDockStyle.Bottom, DorleMex.XtraBars.BarCanDockStyle), System.Drawing.Color.Empty, -1, -1), New DorleMex.XtraBars.Bar(Me.BarManager1, "Società", DorleMex.XtraBars.BarDockStyle.Top, CType(80, DorleMex.XtraBars.BarOptionFlags), New System.Drawing.Rectangle(0, 0, 29, 20), New DorleMex.XtraBars.LinksInfo(New Object() {New DorleMex.XtraBars.LinkPersistInfo(220, Me.Azienda)}), New System.Drawing.Point(2, 0), 0, CType((((DorleMex.XtraBars.BarCanDockStyle.Floating Or DorleMex.XtraBars.BarCanDockStyle.Left) _
                            Or DorleMex.XtraBars.BarCanDockStyle.Top) _
                            Or DorleMex.XtraBars.BarCanDockStyle.Right) _
                            Or DorleMex.XtraBars.BarCanDockStyle.Bottom, DorleMex.XtraBars.BarCanDockStyle), System.Drawing.Color.Empty, -1, -1)})
        '
        'RepositoryAzienda
        '
        CType(Me.RepositoryAzienda.Properties, DorleMex.XtraEditors.Persistent.PersistentBaseEdit).AllowFocused = False
        CType(Me.RepositoryAzienda.Properties, DorleMex.XtraEditors.Persistent.PersistentButtonEdit).BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.UltraFlat
        CType(Me.RepositoryAzienda.Properties, DorleMex.XtraEditors.Persistent.PersistentButtonEdit).Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        CType(Me.RepositoryAzienda.Properties, DorleMex.XtraEditors.Persistent.PersistentButtonEdit).ButtonsBorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.RepositoryAzienda.Properties.NullString = ""
        CType(Me.RepositoryAzienda.Properties, DorleMex.XtraEditors.Persistent.PersistentPopup).PopupControlsBorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.Style3D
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
        'AppMainNota
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(824, 550)
        Me.Name = "AppMainNota"
        Me.Text = "Bilancio.NET - Gestione Bilancio d'esercizio e Nota Integrativa"
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryAzienda, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
