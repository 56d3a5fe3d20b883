Namespace AppBase

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Public Class XBRLTassonomieDatiAnagrafici
        Inherits AppWindows.MultiplePageForm

        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                If disposing AndAlso components IsNot Nothing Then
                    components.Dispose()
                End If
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.
        'Do not modify it using the code editor.
        Friend WithEvents DatiTassonomia As AppComponents.EnhPanel
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents LETipoContenuto As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents Intestazione As System.Windows.Forms.Label
        Friend WithEvents txtDescrizione As DorleMex.XtraEditors.TextEdit
        Friend WithEvents LDescrizione As System.Windows.Forms.Label
        Friend WithEvents LNumero As System.Windows.Forms.Label
        Friend WithEvents Label7 As System.Windows.Forms.Label
        Friend WithEvents txtTassonomia As DorleMex.XtraEditors.TextEdit
        Friend WithEvents SEOrdine As DorleMex.XtraEditors.SpinEdit
        Friend WithEvents LConto As System.Windows.Forms.Label
        Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
        Private components As System.ComponentModel.IContainer

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(XBRLTassonomieDatiAnagrafici))
            Me.DatiTassonomia = New AppComponents.EnhPanel
            Me.SEOrdine = New DorleMex.XtraEditors.SpinEdit
            Me.LConto = New System.Windows.Forms.Label
            Me.Label1 = New System.Windows.Forms.Label
            Me.LETipoContenuto = New DorleMex.XtraEditors.LookUpEdit
            Me.Intestazione = New System.Windows.Forms.Label
            Me.txtDescrizione = New DorleMex.XtraEditors.TextEdit
            Me.LDescrizione = New System.Windows.Forms.Label
            Me.LNumero = New System.Windows.Forms.Label
            Me.Label7 = New System.Windows.Forms.Label
            Me.txtTassonomia = New DorleMex.XtraEditors.TextEdit
            Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
            Me.RicercaPanel.SuspendLayout()
            Me.BottonPanel.SuspendLayout()
            Me.DatiTassonomia.SuspendLayout()
            CType(Me.SEOrdine, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.LETipoContenuto, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.txtDescrizione, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.txtTassonomia, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'CmdToolBar
            '
            Me.CmdToolBar.Size = New System.Drawing.Size(795, 37)
            '
            'RicercaPanel
            '
            Me.RicercaPanel.Size = New System.Drawing.Size(779, 373)
            Me.RicercaPanel.Tag = Me.Ricerca
            '
            'BottonPanel
            '
            Me.BottonPanel.Size = New System.Drawing.Size(803, 31)
            '
            'ListGrid
            '
            Me.ListGrid.Size = New System.Drawing.Size(779, 373)
            '
            'FormStatusBar
            '
            Me.FormStatusBar.Location = New System.Drawing.Point(0, 469)
            Me.FormStatusBar.Size = New System.Drawing.Size(795, 24)
            '
            'Ricerca
            '
            Me.Ricerca.BackColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(180, Byte), Integer))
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
            Me.ConfToolBar.Location = New System.Drawing.Point(0, 37)
            Me.ConfToolBar.Size = New System.Drawing.Size(795, 37)
            '
            'DatiTassonomia
            '
            Me.DatiTassonomia._BorderTest = False
            Me.DatiTassonomia.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
            Me.DatiTassonomia.AutoScroll = True
            Me.DatiTassonomia.BackColor = System.Drawing.Color.WhiteSmoke
            Me.DatiTassonomia.BorderColor = System.Drawing.Color.Empty
            Me.DatiTassonomia.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.DatiTassonomia.Controls.Add(Me.SEOrdine)
            Me.DatiTassonomia.Controls.Add(Me.LConto)
            Me.DatiTassonomia.Controls.Add(Me.Label1)
            Me.DatiTassonomia.Controls.Add(Me.LETipoContenuto)
            Me.DatiTassonomia.Controls.Add(Me.Intestazione)
            Me.DatiTassonomia.Controls.Add(Me.txtDescrizione)
            Me.DatiTassonomia.Controls.Add(Me.LDescrizione)
            Me.DatiTassonomia.Controls.Add(Me.LNumero)
            Me.DatiTassonomia.Controls.Add(Me.Label7)
            Me.DatiTassonomia.Controls.Add(Me.txtTassonomia)
            Me.DatiTassonomia.Location = New System.Drawing.Point(51, 79)
            Me.DatiTassonomia.Name = "DatiTassonomia"
            Me.DatiTassonomia.Size = New System.Drawing.Size(725, 402)
            Me.DatiTassonomia.TabIndex = 12
            '
            'SEOrdine
            '
            Me.SEOrdine.Location = New System.Drawing.Point(110, 124)
            Me.SEOrdine.Name = "SEOrdine"
            Me.SEOrdine.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton)
            Me.SEOrdine.Size = New System.Drawing.Size(160, 21)
            Me.SEOrdine.TabIndex = 42
            Me.SEOrdine.Text = "0"
            '
            'LConto
            '
            Me.LConto.BackColor = System.Drawing.Color.LightBlue
            Me.LConto.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.LConto.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
            Me.LConto.ForeColor = System.Drawing.SystemColors.ControlText
            Me.LConto.ImeMode = System.Windows.Forms.ImeMode.NoControl
            Me.LConto.Location = New System.Drawing.Point(14, 124)
            Me.LConto.Name = "LConto"
            Me.LConto.Size = New System.Drawing.Size(80, 16)
            Me.LConto.TabIndex = 41
            Me.LConto.Text = "Ordine"
            '
            'Label1
            '
            Me.Label1.BackColor = System.Drawing.Color.LightBlue
            Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
            Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
            Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
            Me.Label1.Location = New System.Drawing.Point(14, 152)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(80, 35)
            Me.Label1.TabIndex = 40
            Me.Label1.Text = "Tipo Contenuto"
            '
            'LETipoContenuto
            '
            Me.LETipoContenuto.Location = New System.Drawing.Point(110, 159)
            Me.LETipoContenuto.Name = "LETipoContenuto"
            Me.LETipoContenuto.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
            Me.LETipoContenuto.Properties.PopupWidth = 160
            Me.LETipoContenuto.Size = New System.Drawing.Size(160, 21)
            Me.LETipoContenuto.TabIndex = 39
            '
            'Intestazione
            '
            Me.Intestazione.BackColor = System.Drawing.Color.DodgerBlue
            Me.Intestazione.Dock = System.Windows.Forms.DockStyle.Top
            Me.Intestazione.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold)
            Me.Intestazione.ForeColor = System.Drawing.SystemColors.ControlLightLight
            Me.Intestazione.ImeMode = System.Windows.Forms.ImeMode.NoControl
            Me.Intestazione.Location = New System.Drawing.Point(0, 0)
            Me.Intestazione.Name = "Intestazione"
            Me.Intestazione.Size = New System.Drawing.Size(723, 32)
            Me.Intestazione.TabIndex = 12
            Me.Intestazione.Text = "Dati tassonomia"
            '
            'txtDescrizione
            '
            Me.txtDescrizione.Location = New System.Drawing.Point(110, 88)
            Me.txtDescrizione.Name = "txtDescrizione"
            Me.txtDescrizione.Size = New System.Drawing.Size(592, 21)
            Me.txtDescrizione.TabIndex = 19
            '
            'LDescrizione
            '
            Me.LDescrizione.BackColor = System.Drawing.Color.LightBlue
            Me.LDescrizione.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.LDescrizione.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
            Me.LDescrizione.ForeColor = System.Drawing.SystemColors.ControlText
            Me.LDescrizione.ImeMode = System.Windows.Forms.ImeMode.NoControl
            Me.LDescrizione.Location = New System.Drawing.Point(14, 88)
            Me.LDescrizione.Name = "LDescrizione"
            Me.LDescrizione.Size = New System.Drawing.Size(80, 16)
            Me.LDescrizione.TabIndex = 15
            Me.LDescrizione.Text = "Descrizione"
            '
            'LNumero
            '
            Me.LNumero.BackColor = System.Drawing.Color.LightBlue
            Me.LNumero.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.LNumero.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
            Me.LNumero.ForeColor = System.Drawing.SystemColors.ControlText
            Me.LNumero.ImeMode = System.Windows.Forms.ImeMode.NoControl
            Me.LNumero.Location = New System.Drawing.Point(14, 45)
            Me.LNumero.Name = "LNumero"
            Me.LNumero.Size = New System.Drawing.Size(80, 32)
            Me.LNumero.TabIndex = 14
            Me.LNumero.Text = "Codice Tassonomia"
            '
            'Label7
            '
            Me.Label7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.Label7.BackColor = System.Drawing.Color.LightBlue
            Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
            Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
            Me.Label7.ImeMode = System.Windows.Forms.ImeMode.NoControl
            Me.Label7.Location = New System.Drawing.Point(0, 32)
            Me.Label7.Name = "Label7"
            Me.Label7.Size = New System.Drawing.Size(104, 369)
            Me.Label7.TabIndex = 13
            '
            'txtTassonomia
            '
            Me.txtTassonomia.Location = New System.Drawing.Point(110, 51)
            Me.txtTassonomia.Name = "txtTassonomia"
            Me.txtTassonomia.Size = New System.Drawing.Size(592, 21)
            Me.txtTassonomia.TabIndex = 0
            '
            'ImageList2
            '
            Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
            Me.ImageList2.TransparentColor = System.Drawing.Color.White
            Me.ImageList2.Images.SetKeyName(0, "")
            Me.ImageList2.Images.SetKeyName(1, "")
            Me.ImageList2.Images.SetKeyName(2, "")
            Me.ImageList2.Images.SetKeyName(3, "")
            Me.ImageList2.Images.SetKeyName(4, "")
            Me.ImageList2.Images.SetKeyName(5, "")
            Me.ImageList2.Images.SetKeyName(6, "")
            Me.ImageList2.Images.SetKeyName(7, "")
            Me.ImageList2.Images.SetKeyName(8, "")
            '
            'XBRLTassonomieDatiAnagrafici
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.ClientSize = New System.Drawing.Size(795, 493)
            Me.Controls.Add(Me.DatiTassonomia)
            Me.Name = "XBRLTassonomieDatiAnagrafici"
            Me.Text = "Dettaglio Tassonomia - Dati Anagrafici"
            Me.Controls.SetChildIndex(Me.CmdToolBar, 0)
            Me.Controls.SetChildIndex(Me.ConfToolBar, 0)
            Me.Controls.SetChildIndex(Me.BottonPanel, 0)
            Me.Controls.SetChildIndex(Me.FormStatusBar, 0)
            Me.Controls.SetChildIndex(Me.RicercaPanel, 0)
            Me.Controls.SetChildIndex(Me.DatiTassonomia, 0)
            Me.RicercaPanel.ResumeLayout(False)
            Me.BottonPanel.ResumeLayout(False)
            Me.DatiTassonomia.ResumeLayout(False)
            CType(Me.SEOrdine, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.LETipoContenuto, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.txtDescrizione, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.txtTassonomia, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub

    End Class

End Namespace
