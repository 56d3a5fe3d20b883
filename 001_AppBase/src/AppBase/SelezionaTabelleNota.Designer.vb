Namespace AppBase
Partial Public Class SelezionaTabelleNota
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Libera le risorse
    ''' </summary>
    ''' <param name="disposing">Se true libera tutte le risorese</param>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents AppGrid1 As AppComponents.AppGrid
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox

    ''' <summary>
    '''  Metodo richiesto per il Supporto del Designer - Non modificare
    '''  il contenuto del metodo con l'editor del codice.
    ''' </summary>
    <DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.AppGrid1 = New AppComponents.AppGrid
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.CheckBox2 = New System.Windows.Forms.CheckBox
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'AppGrid1
        '
        Me.AppGrid1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AppGrid1.AutoCellStyle = False
        Me.AppGrid1.AutoCellStyleColumnIndex = 0
        Me.AppGrid1.AutoRowHeight = False
        Me.AppGrid1.DataSource = Nothing
        Me.AppGrid1.Location = New System.Drawing.Point(12, 12)
        Me.AppGrid1.Name = "AppGrid1"
        Me.AppGrid1.ShowSearchBar = False
        Me.AppGrid1.Size = New System.Drawing.Size(448, 362)
        Me.AppGrid1.StyleColumnName = "CodStile"
        Me.AppGrid1.TabIndex = 1
        Me.AppGrid1.UseFilterMenu = True
        Me.AppGrid1.UseNativeGridMenu = False
        Me.AppGrid1.ViewContextMenu = Nothing
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.CheckBox2)
        Me.Panel1.Controls.Add(Me.CheckBox1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 384)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(472, 36)
        Me.Panel1.TabIndex = 2
        Me.Panel1.Visible = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.AppGrid1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(472, 384)
        Me.Panel2.TabIndex = 3
        '
        'CheckBox2
        '
        Me.CheckBox2.Location = New System.Drawing.Point(163, 2)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(144, 24)
        Me.CheckBox2.TabIndex = 4
        Me.CheckBox2.Text = "Adatta alla pagina"
        '
        'CheckBox1
        '
        Me.CheckBox1.Location = New System.Drawing.Point(13, 2)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(144, 24)
        Me.CheckBox1.TabIndex = 3
        Me.CheckBox1.Text = "Stampa orrizzontale"
        '
        'SelezionaTabelleNota
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(472, 420)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "SelezionaTabelleNota"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Seleziona Tabella"
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
