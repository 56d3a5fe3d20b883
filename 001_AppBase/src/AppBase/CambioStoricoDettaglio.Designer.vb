Namespace AppBase
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CambioStoricoDettaglio
    Inherits AppWindows.MultiplePageForm

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata utilizzando WindowsForm.
    'Non modificarla con l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CambioStoricoDettaglio))
        Me.DatiCambioStorico = New AppComponents.EnhPanel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtValore = New DorleMex.XtraEditors.TextEdit()
        Me.luMese = New DorleMex.XtraEditors.LookUpEdit()
        Me.luAnno = New DorleMex.XtraEditors.LookUpEdit()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtImporto = New DorleMex.XtraEditors.TextEdit()
        Me.txtImportoSD = New DorleMex.XtraEditors.TextEdit()
        Me.txtImportoPD = New DorleMex.XtraEditors.TextEdit()
        Me.luOperatore = New DorleMex.XtraEditors.LookUpEdit()
        Me.txtCambio = New DorleMex.XtraEditors.TextEdit()
        Me.LSDescConto = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DatiSottoconto = New AppComponents.EnhPanel()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtDescrizione = New DorleMex.XtraEditors.TextEdit()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.beSottoconto = New DorleMex.XtraEditors.ButtonEdit()
        Me.beConto = New DorleMex.XtraEditors.ButtonEdit()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.RicercaPanel.SuspendLayout()
        Me.BottonPanel.SuspendLayout()
        Me.DatiCambioStorico.SuspendLayout()
        CType(Me.txtValore, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.luMese, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.luAnno, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtImporto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtImportoSD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtImportoPD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.luOperatore, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCambio, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DatiSottoconto.SuspendLayout()
        CType(Me.txtDescrizione, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.beSottoconto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.beConto, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CmdToolBar
        '
        Me.CmdToolBar.Size = New System.Drawing.Size(736, 37)
        '
        'RicercaPanel
        '
        Me.RicercaPanel.Size = New System.Drawing.Size(720, 382)
        Me.RicercaPanel.Tag = Me.Ricerca
        '
        'BottonPanel
        '
        Me.BottonPanel.Size = New System.Drawing.Size(744, 31)
        '
        'ListGrid
        '
        Me.ListGrid.Size = New System.Drawing.Size(720, 382)
        '
        'FormStatusBar
        '
        Me.FormStatusBar.Location = New System.Drawing.Point(0, 478)
        Me.FormStatusBar.Size = New System.Drawing.Size(736, 24)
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
        Me.ConfToolBar.Size = New System.Drawing.Size(736, 37)
        '
        'DatiCambioStorico
        '
        Me.DatiCambioStorico._BorderTest = False
        Me.DatiCambioStorico.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DatiCambioStorico.AutoScroll = True
        Me.DatiCambioStorico.BackColor = System.Drawing.Color.WhiteSmoke
        Me.DatiCambioStorico.BorderColor = System.Drawing.Color.White
        Me.DatiCambioStorico.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DatiCambioStorico.Controls.Add(Me.Label8)
        Me.DatiCambioStorico.Controls.Add(Me.txtValore)
        Me.DatiCambioStorico.Controls.Add(Me.luMese)
        Me.DatiCambioStorico.Controls.Add(Me.luAnno)
        Me.DatiCambioStorico.Controls.Add(Me.Label7)
        Me.DatiCambioStorico.Controls.Add(Me.Label6)
        Me.DatiCambioStorico.Controls.Add(Me.Label5)
        Me.DatiCambioStorico.Controls.Add(Me.Label4)
        Me.DatiCambioStorico.Controls.Add(Me.Label3)
        Me.DatiCambioStorico.Controls.Add(Me.txtImporto)
        Me.DatiCambioStorico.Controls.Add(Me.txtImportoSD)
        Me.DatiCambioStorico.Controls.Add(Me.txtImportoPD)
        Me.DatiCambioStorico.Controls.Add(Me.luOperatore)
        Me.DatiCambioStorico.Controls.Add(Me.txtCambio)
        Me.DatiCambioStorico.Controls.Add(Me.LSDescConto)
        Me.DatiCambioStorico.Controls.Add(Me.Label10)
        Me.DatiCambioStorico.Controls.Add(Me.Label9)
        Me.DatiCambioStorico.Controls.Add(Me.Label1)
        Me.DatiCambioStorico.Controls.Add(Me.Label2)
        Me.DatiCambioStorico.Location = New System.Drawing.Point(24, 80)
        Me.DatiCambioStorico.Name = "DatiCambioStorico"
        Me.DatiCambioStorico.Size = New System.Drawing.Size(720, 405)
        Me.DatiCambioStorico.TabIndex = 11
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.LightBlue
        Me.Label8.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label8.Location = New System.Drawing.Point(17, 225)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(80, 16)
        Me.Label8.TabIndex = 205
        Me.Label8.Text = "Valore"
        '
        'txtValore
        '
        Me.txtValore.Location = New System.Drawing.Point(141, 225)
        Me.txtValore.Name = "txtValore"
        Me.txtValore.Size = New System.Drawing.Size(159, 21)
        Me.txtValore.TabIndex = 204
        '
        'luMese
        '
        Me.luMese.AccessibleDescription = "-"
        Me.luMese.Location = New System.Drawing.Point(141, 94)
        Me.luMese.Name = "luMese"
        Me.luMese.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(CType(-5, DorleMex.XtraEditors.Controls.ButtonPredefines)))
        Me.luMese.Properties.NullString = ""
        Me.luMese.Properties.PopupWidth = 212
        Me.luMese.Properties.ShowDropDown = DorleMex.XtraEditors.Controls.ShowDropDown.Never
        Me.luMese.Size = New System.Drawing.Size(159, 25)
        Me.luMese.TabIndex = 2
        '
        'luAnno
        '
        Me.luAnno.AccessibleDescription = "-"
        Me.luAnno.Location = New System.Drawing.Point(306, 94)
        Me.luAnno.Name = "luAnno"
        Me.luAnno.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(CType(-5, DorleMex.XtraEditors.Controls.ButtonPredefines)))
        Me.luAnno.Properties.NullString = ""
        Me.luAnno.Properties.PopupWidth = 212
        Me.luAnno.Properties.ShowDropDown = DorleMex.XtraEditors.Controls.ShowDropDown.Never
        Me.luAnno.Size = New System.Drawing.Size(159, 25)
        Me.luAnno.TabIndex = 3
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.LightBlue
        Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label7.Location = New System.Drawing.Point(17, 94)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(80, 16)
        Me.Label7.TabIndex = 203
        Me.Label7.Text = "Periodo"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.LightBlue
        Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label6.Location = New System.Drawing.Point(17, 128)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(80, 16)
        Me.Label6.TabIndex = 202
        Me.Label6.Text = "Importo"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.LightBlue
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label5.Location = New System.Drawing.Point(17, 159)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(93, 16)
        Me.Label5.TabIndex = 201
        Me.Label5.Text = "Operatore"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.LightBlue
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(17, 194)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(93, 16)
        Me.Label4.TabIndex = 200
        Me.Label4.Text = "Cambio "
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.LightBlue
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(17, 256)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(93, 32)
        Me.Label3.TabIndex = 199
        Me.Label3.Text = "Valore Storico PD/SD"
        '
        'txtImporto
        '
        Me.txtImporto.Location = New System.Drawing.Point(141, 128)
        Me.txtImporto.Name = "txtImporto"
        Me.txtImporto.Size = New System.Drawing.Size(159, 21)
        Me.txtImporto.TabIndex = 4
        '
        'txtImportoSD
        '
        Me.txtImportoSD.Location = New System.Drawing.Point(306, 261)
        Me.txtImportoSD.Name = "txtImportoSD"
        Me.txtImportoSD.Size = New System.Drawing.Size(159, 21)
        Me.txtImportoSD.TabIndex = 10
        '
        'txtImportoPD
        '
        Me.txtImportoPD.Location = New System.Drawing.Point(141, 261)
        Me.txtImportoPD.Name = "txtImportoPD"
        Me.txtImportoPD.Size = New System.Drawing.Size(159, 21)
        Me.txtImportoPD.TabIndex = 9
        '
        'luOperatore
        '
        Me.luOperatore.AccessibleDescription = "-"
        Me.luOperatore.Location = New System.Drawing.Point(141, 159)
        Me.luOperatore.Name = "luOperatore"
        Me.luOperatore.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(CType(-5, DorleMex.XtraEditors.Controls.ButtonPredefines)))
        Me.luOperatore.Properties.NullString = ""
        Me.luOperatore.Properties.PopupWidth = 212
        Me.luOperatore.Properties.ShowDropDown = DorleMex.XtraEditors.Controls.ShowDropDown.Never
        Me.luOperatore.Size = New System.Drawing.Size(159, 25)
        Me.luOperatore.TabIndex = 5
        '
        'txtCambio
        '
        Me.txtCambio.Location = New System.Drawing.Point(141, 194)
        Me.txtCambio.Name = "txtCambio"
        Me.txtCambio.Size = New System.Drawing.Size(159, 21)
        Me.txtCambio.TabIndex = 7
        '
        'LSDescConto
        '
        Me.LSDescConto.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LSDescConto.BackColor = System.Drawing.Color.FromArgb(CType(CType(107, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.LSDescConto.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.LSDescConto.ForeColor = System.Drawing.Color.White
        Me.LSDescConto.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.LSDescConto.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.LSDescConto.Location = New System.Drawing.Point(64, 35)
        Me.LSDescConto.Name = "LSDescConto"
        Me.LSDescConto.Size = New System.Drawing.Size(647, 32)
        Me.LSDescConto.TabIndex = 38
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.FromArgb(CType(CType(107, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.Label10.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label10.ForeColor = System.Drawing.Color.White
        Me.Label10.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Label10.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label10.Location = New System.Drawing.Point(16, 34)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(72, 16)
        Me.Label10.TabIndex = 40
        Me.Label10.Text = "Conto"
        '
        'Label9
        '
        Me.Label9.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label9.BackColor = System.Drawing.Color.FromArgb(CType(CType(107, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.Label9.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label9.Location = New System.Drawing.Point(0, 32)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(744, 40)
        Me.Label9.TabIndex = 39
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BackColor = System.Drawing.Color.DodgerBlue
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold)
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(764, 32)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "Dati Cambio Storico"
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.BackColor = System.Drawing.Color.LightBlue
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(0, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(126, 512)
        Me.Label2.TabIndex = 19
        '
        'DatiSottoconto
        '
        Me.DatiSottoconto._BorderTest = False
        Me.DatiSottoconto.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DatiSottoconto.AutoScroll = True
        Me.DatiSottoconto.BackColor = System.Drawing.Color.WhiteSmoke
        Me.DatiSottoconto.BorderColor = System.Drawing.Color.White
        Me.DatiSottoconto.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DatiSottoconto.Controls.Add(Me.Label12)
        Me.DatiSottoconto.Controls.Add(Me.txtDescrizione)
        Me.DatiSottoconto.Controls.Add(Me.Label11)
        Me.DatiSottoconto.Controls.Add(Me.beSottoconto)
        Me.DatiSottoconto.Controls.Add(Me.beConto)
        Me.DatiSottoconto.Controls.Add(Me.Label20)
        Me.DatiSottoconto.Controls.Add(Me.Label22)
        Me.DatiSottoconto.Controls.Add(Me.Label23)
        Me.DatiSottoconto.Location = New System.Drawing.Point(141, 76)
        Me.DatiSottoconto.Name = "DatiSottoconto"
        Me.DatiSottoconto.Size = New System.Drawing.Size(689, 216)
        Me.DatiSottoconto.TabIndex = 210
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.LightBlue
        Me.Label12.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label12.Location = New System.Drawing.Point(16, 121)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(80, 16)
        Me.Label12.TabIndex = 210
        Me.Label12.Text = "Descrizione"
        '
        'txtDescrizione
        '
        Me.txtDescrizione.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDescrizione.Location = New System.Drawing.Point(129, 121)
        Me.txtDescrizione.Name = "txtDescrizione"
        Me.txtDescrizione.Size = New System.Drawing.Size(348, 21)
        Me.txtDescrizione.TabIndex = 3
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.LightBlue
        Me.Label11.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label11.Location = New System.Drawing.Point(16, 53)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(80, 16)
        Me.Label11.TabIndex = 208
        Me.Label11.Text = "Conto"
        '
        'beSottoconto
        '
        Me.beSottoconto.Location = New System.Drawing.Point(129, 87)
        Me.beSottoconto.Name = "beSottoconto"
        Me.beSottoconto.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton())
        Me.beSottoconto.Size = New System.Drawing.Size(159, 22)
        Me.beSottoconto.TabIndex = 2
        '
        'beConto
        '
        Me.beConto.Location = New System.Drawing.Point(129, 53)
        Me.beConto.Name = "beConto"
        Me.beConto.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton())
        Me.beConto.Size = New System.Drawing.Size(159, 22)
        Me.beConto.TabIndex = 1
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.Color.LightBlue
        Me.Label20.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label20.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label20.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label20.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label20.Location = New System.Drawing.Point(16, 87)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(80, 16)
        Me.Label20.TabIndex = 37
        Me.Label20.Text = "Sottoconto"
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.Color.DodgerBlue
        Me.Label22.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label22.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold)
        Me.Label22.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label22.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label22.Location = New System.Drawing.Point(0, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(687, 32)
        Me.Label22.TabIndex = 18
        Me.Label22.Text = "Dati Sottoconto"
        '
        'Label23
        '
        Me.Label23.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label23.BackColor = System.Drawing.Color.LightBlue
        Me.Label23.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label23.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label23.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label23.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label23.Location = New System.Drawing.Point(0, 32)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(114, 200)
        Me.Label23.TabIndex = 19
        '
        'CambioStoricoDettaglio
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(736, 502)
        Me.Controls.Add(Me.DatiCambioStorico)
        Me.Controls.Add(Me.DatiSottoconto)
        Me.Name = "CambioStoricoDettaglio"
        Me.Text = "Cambio Storico Dettaglio"
        Me.Controls.SetChildIndex(Me.RicercaPanel, 0)
        Me.Controls.SetChildIndex(Me.CmdToolBar, 0)
        Me.Controls.SetChildIndex(Me.ConfToolBar, 0)
        Me.Controls.SetChildIndex(Me.BottonPanel, 0)
        Me.Controls.SetChildIndex(Me.FormStatusBar, 0)
        Me.Controls.SetChildIndex(Me.DatiSottoconto, 0)
        Me.Controls.SetChildIndex(Me.DatiCambioStorico, 0)
        Me.RicercaPanel.ResumeLayout(False)
        Me.BottonPanel.ResumeLayout(False)
        Me.DatiCambioStorico.ResumeLayout(False)
        CType(Me.txtValore, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.luMese, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.luAnno, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtImporto, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtImportoSD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtImportoPD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.luOperatore, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCambio, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DatiSottoconto.ResumeLayout(False)
        CType(Me.txtDescrizione, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.beSottoconto, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.beConto, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DatiCambioStorico As AppComponents.EnhPanel
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LSDescConto As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtImporto As DorleMex.XtraEditors.TextEdit
    Friend WithEvents txtImportoSD As DorleMex.XtraEditors.TextEdit
    Friend WithEvents txtImportoPD As DorleMex.XtraEditors.TextEdit
    Friend WithEvents luOperatore As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents txtCambio As DorleMex.XtraEditors.TextEdit
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents luMese As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents luAnno As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtValore As DorleMex.XtraEditors.TextEdit
    Friend WithEvents DatiSottoconto As AppComponents.EnhPanel
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtDescrizione As DorleMex.XtraEditors.TextEdit
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents beSottoconto As DorleMex.XtraEditors.ButtonEdit
    Public WithEvents beConto As DorleMex.XtraEditors.ButtonEdit
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
End Class
End Namespace
