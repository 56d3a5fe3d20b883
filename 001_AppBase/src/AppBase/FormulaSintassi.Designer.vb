Namespace AppBase
Partial Class FormulaSintassi
	Inherits System.Windows.Forms.Form

	'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Richiesto da Progress Designer
	Private components As System.ComponentModel.IContainer
	Public WithEvents ZoomGrid As AppComponents.AppGrid
	Friend WithEvents MemoEdit1 As DorleMex.XtraEditors.MemoEdit
	Friend WithEvents Button1 As System.Windows.Forms.Button
	Public WithEvents AppGrid1 As AppComponents.AppGrid
	Friend WithEvents RepositoryItemAnno As DorleMex.XtraEditors.Repository.RepositoryItemComboBox
	Friend WithEvents RepositoryItemConto As DorleMex.XtraEditors.Repository.RepositoryItemButtonEdit
	Friend WithEvents RepositoryItemPeriodo As DorleMex.XtraEditors.Repository.RepositoryItemComboBox
	Friend WithEvents RepositoryItemMese As DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit
	Friend WithEvents MemoEdit2 As DorleMex.XtraEditors.MemoEdit
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
	Friend WithEvents Panel2 As System.Windows.Forms.Panel
	Friend WithEvents RepositoryItemExtra As DorleMex.XtraEditors.Repository.RepositoryItemButtonEdit
	Friend WithEvents RepositoryItemTesto As DorleMex.XtraEditors.Repository.RepositoryItemTextEdit
	Friend WithEvents RepositoryItemDecimali As DorleMex.XtraEditors.Repository.RepositoryItemSpinEdit
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Button3 As System.Windows.Forms.Button
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents CheckEdit4 As DorleMex.XtraEditors.CheckEdit
	Friend WithEvents CheckEdit3 As DorleMex.XtraEditors.CheckEdit
	Friend WithEvents CheckEdit1 As DorleMex.XtraEditors.CheckEdit
	Friend WithEvents CheckEdit2 As DorleMex.XtraEditors.CheckEdit
	Public WithEvents PersistentRepository1 As DorleMex.XtraEditors.Repository.PersistentRepository
	Public WithEvents RepositoryItemTipoBil As DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit
	Public WithEvents RepositoryItemAmbito As DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit
	Protected WithEvents RepositoryItemAzienda As DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit
	Friend WithEvents RepositoryItemTabelle As DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit
	Friend WithEvents RepositoryItemRigaCol As DorleMex.XtraEditors.Repository.RepositoryItemSpinEdit
	Friend WithEvents RepositoryItemCellaABTRC As DorleMex.XtraEditors.Repository.RepositoryItemButtonEdit
	Friend WithEvents RepositoryItemCodPeriodo As DorleMex.XtraEditors.Repository.RepositoryItemComboBox
	'NOTA: la procedura che segue è richiesta da Progress Designer
	'Può essere modificata in Progress Designer.
	'Non modificarla nell'editor del codice.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ZoomGrid = New AppComponents.AppGrid
        Me.MemoEdit1 = New DorleMex.XtraEditors.MemoEdit
        Me.Button1 = New System.Windows.Forms.Button
        Me.PersistentRepository1 = New DorleMex.XtraEditors.Repository.PersistentRepository
        Me.RepositoryItemTipoBil = New DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit
        Me.RepositoryItemDecimali = New DorleMex.XtraEditors.Repository.RepositoryItemSpinEdit
        Me.RepositoryItemAnno = New DorleMex.XtraEditors.Repository.RepositoryItemComboBox
        Me.RepositoryItemConto = New DorleMex.XtraEditors.Repository.RepositoryItemButtonEdit
        Me.RepositoryItemPeriodo = New DorleMex.XtraEditors.Repository.RepositoryItemComboBox
        Me.RepositoryItemMese = New DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit
        Me.RepositoryItemExtra = New DorleMex.XtraEditors.Repository.RepositoryItemButtonEdit
        Me.RepositoryItemTesto = New DorleMex.XtraEditors.Repository.RepositoryItemTextEdit
        Me.RepositoryItemCodPeriodo = New DorleMex.XtraEditors.Repository.RepositoryItemComboBox
        Me.RepositoryItemAmbito = New DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit
        Me.RepositoryItemAzienda = New DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit
        Me.RepositoryItemTabelle = New DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit
        Me.RepositoryItemRigaCol = New DorleMex.XtraEditors.Repository.RepositoryItemSpinEdit
        Me.AppGrid1 = New AppComponents.AppGrid
        Me.MemoEdit2 = New DorleMex.XtraEditors.MemoEdit
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.Label1 = New System.Windows.Forms.Label
        Me.Button3 = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.CheckEdit2 = New DorleMex.XtraEditors.CheckEdit
        Me.CheckEdit1 = New DorleMex.XtraEditors.CheckEdit
        Me.CheckEdit4 = New DorleMex.XtraEditors.CheckEdit
        Me.CheckEdit3 = New DorleMex.XtraEditors.CheckEdit
        Me.RepositoryItemCellaABTRC = New DorleMex.XtraEditors.Repository.RepositoryItemButtonEdit
        CType(Me.MemoEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTipoBil, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemDecimali, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemAnno, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemConto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemPeriodo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemMese, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemExtra, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTesto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCodPeriodo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemAmbito, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemAzienda, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTabelle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemRigaCol, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MemoEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.CheckEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCellaABTRC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ZoomGrid
        '
        Me.ZoomGrid.AutoCellStyle = False
        Me.ZoomGrid.AutoCellStyleColumnIndex = 0
        Me.ZoomGrid.AutoRowHeight = False
        Me.ZoomGrid.DataSource = Nothing
        Me.ZoomGrid.Dock = System.Windows.Forms.DockStyle.Left
        Me.ZoomGrid.Location = New System.Drawing.Point(0, 0)
        Me.ZoomGrid.Name = "ZoomGrid"
        Me.ZoomGrid.ShowSearchBar = False
        Me.ZoomGrid.Size = New System.Drawing.Size(368, 288)
        Me.ZoomGrid.StyleColumnName = "CodStile"
        Me.ZoomGrid.TabIndex = 21
        Me.ZoomGrid.UseFilterMenu = True
        Me.ZoomGrid.UseNativeGridMenu = False
        Me.ZoomGrid.ViewContextMenu = Nothing
        '
        'MemoEdit1
        '
        Me.MemoEdit1.Location = New System.Drawing.Point(0, 0)
        Me.MemoEdit1.Name = "MemoEdit1"
        Me.MemoEdit1.Size = New System.Drawing.Size(0, 0)
        Me.MemoEdit1.TabIndex = 20
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.BackColor = System.Drawing.SystemColors.Control
        Me.Button1.Location = New System.Drawing.Point(552, 494)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(96, 26)
        Me.Button1.TabIndex = 16
        Me.Button1.Text = "Espressione"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'PersistentRepository1
        '
        Me.PersistentRepository1.Items.AddRange(New DorleMex.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemTipoBil, Me.RepositoryItemDecimali, Me.RepositoryItemAnno, Me.RepositoryItemConto, Me.RepositoryItemPeriodo, Me.RepositoryItemMese, Me.RepositoryItemExtra, Me.RepositoryItemTesto, Me.RepositoryItemCodPeriodo, Me.RepositoryItemAmbito, Me.RepositoryItemAzienda, Me.RepositoryItemTabelle, Me.RepositoryItemRigaCol, Me.RepositoryItemCellaABTRC})
        '
        'RepositoryItemTipoBil
        '
        Me.RepositoryItemTipoBil.Name = "RepositoryItemTipoBil"
        Me.RepositoryItemTipoBil.Properties.AllowFocused = False
        Me.RepositoryItemTipoBil.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.NoBorder
        Me.RepositoryItemTipoBil.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.RepositoryItemTipoBil.Properties.ButtonsBorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.RepositoryItemTipoBil.Properties.NullString = ""
        Me.RepositoryItemTipoBil.Properties.ShowDropDown = DorleMex.XtraEditors.Controls.ShowDropDown.SingleClick
        '
        'RepositoryItemDecimali
        '
        Me.RepositoryItemDecimali.Name = "RepositoryItemDecimali"
        Me.RepositoryItemDecimali.Properties.AllowFocused = False
        Me.RepositoryItemDecimali.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.NoBorder
        Me.RepositoryItemDecimali.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton())
        Me.RepositoryItemDecimali.Properties.ButtonsBorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.RepositoryItemDecimali.Properties.MaxValue = New Decimal(New Integer() {5, 0, 0, 0})
        Me.RepositoryItemDecimali.Properties.UseCtrlIncrement = True
        '
        'RepositoryItemAnno
        '
        Me.RepositoryItemAnno.Name = "RepositoryItemAnno"
        Me.RepositoryItemAnno.Properties.AllowFocused = False
        Me.RepositoryItemAnno.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.NoBorder
        Me.RepositoryItemAnno.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.RepositoryItemAnno.Properties.ButtonsBorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.RepositoryItemAnno.Properties.UseCtrlScroll = True
        '
        'RepositoryItemConto
        '
        Me.RepositoryItemConto.Name = "RepositoryItemConto"
        Me.RepositoryItemConto.Properties.AllowFocused = False
        Me.RepositoryItemConto.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.NoBorder
        Me.RepositoryItemConto.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton())
        Me.RepositoryItemConto.Properties.ButtonsBorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.UltraFlat
        '
        'RepositoryItemPeriodo
        '
        Me.RepositoryItemPeriodo.Name = "RepositoryItemPeriodo"
        Me.RepositoryItemPeriodo.Properties.AllowFocused = False
        Me.RepositoryItemPeriodo.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.NoBorder
        Me.RepositoryItemPeriodo.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.RepositoryItemPeriodo.Properties.ButtonsBorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.RepositoryItemPeriodo.Properties.Items.Add(New DorleMex.XtraEditors.Controls.ComboBoxItem("'A'"))
        Me.RepositoryItemPeriodo.Properties.Items.Add(New DorleMex.XtraEditors.Controls.ComboBoxItem("'B'"))
        Me.RepositoryItemPeriodo.Properties.Items.Add(New DorleMex.XtraEditors.Controls.ComboBoxItem("'C'"))
        Me.RepositoryItemPeriodo.Properties.UseCtrlScroll = True
        '
        'RepositoryItemMese
        '
        Me.RepositoryItemMese.Name = "RepositoryItemMese"
        Me.RepositoryItemMese.Properties.AllowFocused = False
        Me.RepositoryItemMese.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.NoBorder
        Me.RepositoryItemMese.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.RepositoryItemMese.Properties.ButtonsBorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.RepositoryItemMese.Properties.NullString = ""
        Me.RepositoryItemMese.Properties.ShowDropDown = DorleMex.XtraEditors.Controls.ShowDropDown.SingleClick
        '
        'RepositoryItemExtra
        '
        Me.RepositoryItemExtra.Name = "RepositoryItemExtra"
        Me.RepositoryItemExtra.Properties.AllowFocused = False
        Me.RepositoryItemExtra.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.NoBorder
        Me.RepositoryItemExtra.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton())
        Me.RepositoryItemExtra.Properties.ButtonsBorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.UltraFlat
        '
        'RepositoryItemTesto
        '
        Me.RepositoryItemTesto.Name = "RepositoryItemTesto"
        Me.RepositoryItemTesto.Properties.AllowFocused = False
        Me.RepositoryItemTesto.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.NoBorder
        '
        'RepositoryItemCodPeriodo
        '
        Me.RepositoryItemCodPeriodo.Name = "RepositoryItemCodPeriodo"
        Me.RepositoryItemCodPeriodo.Properties.AllowFocused = False
        Me.RepositoryItemCodPeriodo.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.NoBorder
        Me.RepositoryItemCodPeriodo.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.RepositoryItemCodPeriodo.Properties.ButtonsBorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.RepositoryItemCodPeriodo.Properties.Items.Add(New DorleMex.XtraEditors.Controls.ComboBoxItem("Periodo('A')"))
        Me.RepositoryItemCodPeriodo.Properties.Items.Add(New DorleMex.XtraEditors.Controls.ComboBoxItem("Periodo('B')"))
        Me.RepositoryItemCodPeriodo.Properties.Items.Add(New DorleMex.XtraEditors.Controls.ComboBoxItem("Periodo('C')"))
        Me.RepositoryItemCodPeriodo.Properties.UseCtrlScroll = True
        '
        'RepositoryItemAmbito
        '
        Me.RepositoryItemAmbito.Name = "RepositoryItemAmbito"
        Me.RepositoryItemAmbito.Properties.AllowFocused = False
        Me.RepositoryItemAmbito.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.NoBorder
        Me.RepositoryItemAmbito.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.RepositoryItemAmbito.Properties.ButtonsBorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.RepositoryItemAmbito.Properties.NullString = ""
        Me.RepositoryItemAmbito.Properties.ShowDropDown = DorleMex.XtraEditors.Controls.ShowDropDown.SingleClick
        '
        'RepositoryItemAzienda
        '
        Me.RepositoryItemAzienda.Name = "RepositoryItemAzienda"
        Me.RepositoryItemAzienda.Properties.AllowFocused = False
        Me.RepositoryItemAzienda.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.NoBorder
        Me.RepositoryItemAzienda.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.RepositoryItemAzienda.Properties.ButtonsBorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.RepositoryItemAzienda.Properties.NullString = ""
        Me.RepositoryItemAzienda.Properties.ShowDropDown = DorleMex.XtraEditors.Controls.ShowDropDown.SingleClick
        '
        'RepositoryItemTabelle
        '
        Me.RepositoryItemTabelle.Name = "RepositoryItemTabelle"
        Me.RepositoryItemTabelle.Properties.AllowFocused = False
        Me.RepositoryItemTabelle.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.NoBorder
        Me.RepositoryItemTabelle.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.RepositoryItemTabelle.Properties.ButtonsBorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.RepositoryItemTabelle.Properties.ShowDropDown = DorleMex.XtraEditors.Controls.ShowDropDown.SingleClick
        '
        'RepositoryItemRigaCol
        '
        Me.RepositoryItemRigaCol.Name = "RepositoryItemRigaCol"
        Me.RepositoryItemRigaCol.Properties.AllowFocused = False
        Me.RepositoryItemRigaCol.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.NoBorder
        Me.RepositoryItemRigaCol.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton())
        Me.RepositoryItemRigaCol.Properties.ButtonsBorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.RepositoryItemRigaCol.Properties.MaxValue = New Decimal(New Integer() {99, 0, 0, 0})
        Me.RepositoryItemRigaCol.Properties.UseCtrlIncrement = True
        '
        'AppGrid1
        '
        Me.AppGrid1.AutoCellStyle = False
        Me.AppGrid1.AutoCellStyleColumnIndex = 0
        Me.AppGrid1.AutoRowHeight = False
        Me.AppGrid1.DataSource = Nothing
        Me.AppGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AppGrid1.Location = New System.Drawing.Point(0, 0)
        Me.AppGrid1.Name = "AppGrid1"
        Me.AppGrid1.ShowSearchBar = False
        Me.AppGrid1.Size = New System.Drawing.Size(368, 288)
        Me.AppGrid1.StyleColumnName = "CodStile"
        Me.AppGrid1.TabIndex = 24
        Me.AppGrid1.UseFilterMenu = True
        Me.AppGrid1.UseNativeGridMenu = False
        Me.AppGrid1.ViewContextMenu = Nothing
        '
        'MemoEdit2
        '
        Me.MemoEdit2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MemoEdit2.Location = New System.Drawing.Point(8, 29)
        Me.MemoEdit2.Name = "MemoEdit2"
        Me.MemoEdit2.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 10.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.SystemColors.Window, System.Drawing.SystemColors.WindowText)
        Me.MemoEdit2.Size = New System.Drawing.Size(744, 99)
        Me.MemoEdit2.TabIndex = 23
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.Splitter1)
        Me.Panel1.Controls.Add(Me.ZoomGrid)
        Me.Panel1.Location = New System.Drawing.Point(8, 192)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(744, 288)
        Me.Panel1.TabIndex = 24
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.AppGrid1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(376, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(368, 288)
        Me.Panel2.TabIndex = 24
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(368, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(8, 288)
        Me.Splitter1.TabIndex = 23
        Me.Splitter1.TabStop = False
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label1.Location = New System.Drawing.Point(10, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(160, 23)
        Me.Label1.TabIndex = 26
        Me.Label1.Text = "Espressione:"
        '
        'Button3
        '
        Me.Button3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button3.BackColor = System.Drawing.SystemColors.Control
        Me.Button3.Location = New System.Drawing.Point(656, 494)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(96, 26)
        Me.Button3.TabIndex = 27
        Me.Button3.Text = "Ok"
        Me.Button3.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.CheckEdit2)
        Me.GroupBox1.Controls.Add(Me.CheckEdit1)
        Me.GroupBox1.Controls.Add(Me.CheckEdit4)
        Me.GroupBox1.Controls.Add(Me.CheckEdit3)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 136)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(745, 50)
        Me.GroupBox1.TabIndex = 29
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Tipo Risultato"
        '
        'CheckEdit2
        '
        Me.CheckEdit2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckEdit2.Location = New System.Drawing.Point(10, 24)
        Me.CheckEdit2.Name = "CheckEdit2"
        Me.CheckEdit2.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.NoBorder
        Me.CheckEdit2.Properties.Caption = "  Nessuno"
        Me.CheckEdit2.Properties.CheckStyle = CType(-1, DorleMex.XtraEditors.Controls.CheckStyles)
        Me.CheckEdit2.Properties.RadioGroupIndex = 2
        Me.CheckEdit2.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
        Me.CheckEdit2.Size = New System.Drawing.Size(72, 15)
        Me.CheckEdit2.TabIndex = 156
        '
        'CheckEdit1
        '
        Me.CheckEdit1.CheckState = System.Windows.Forms.CheckState.Unchecked
        Me.CheckEdit1.Location = New System.Drawing.Point(256, 23)
        Me.CheckEdit1.Name = "CheckEdit1"
        Me.CheckEdit1.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.NoBorder
        Me.CheckEdit1.Properties.Caption = "  Data"
        Me.CheckEdit1.Properties.CheckStyle = CType(-1, DorleMex.XtraEditors.Controls.CheckStyles)
        Me.CheckEdit1.Properties.RadioGroupIndex = 2
        Me.CheckEdit1.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
        Me.CheckEdit1.Size = New System.Drawing.Size(72, 15)
        Me.CheckEdit1.TabIndex = 155
        '
        'CheckEdit4
        '
        Me.CheckEdit4.CheckState = System.Windows.Forms.CheckState.Unchecked
        Me.CheckEdit4.Location = New System.Drawing.Point(174, 23)
        Me.CheckEdit4.Name = "CheckEdit4"
        Me.CheckEdit4.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.NoBorder
        Me.CheckEdit4.Properties.Caption = "  Testo"
        Me.CheckEdit4.Properties.CheckStyle = CType(-1, DorleMex.XtraEditors.Controls.CheckStyles)
        Me.CheckEdit4.Properties.RadioGroupIndex = 2
        Me.CheckEdit4.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
        Me.CheckEdit4.Size = New System.Drawing.Size(72, 15)
        Me.CheckEdit4.TabIndex = 154
        '
        'CheckEdit3
        '
        Me.CheckEdit3.CheckState = System.Windows.Forms.CheckState.Unchecked
        Me.CheckEdit3.Location = New System.Drawing.Point(92, 23)
        Me.CheckEdit3.Name = "CheckEdit3"
        Me.CheckEdit3.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.NoBorder
        Me.CheckEdit3.Properties.Caption = "  Valuta"
        Me.CheckEdit3.Properties.CheckStyle = CType(-1, DorleMex.XtraEditors.Controls.CheckStyles)
        Me.CheckEdit3.Properties.RadioGroupIndex = 2
        Me.CheckEdit3.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
        Me.CheckEdit3.Size = New System.Drawing.Size(72, 15)
        Me.CheckEdit3.TabIndex = 153
        '
        'RepositoryItemCellaABTRC
        '
        Me.RepositoryItemCellaABTRC.Name = "RepositoryItemCellaABTRC"
        Me.RepositoryItemCellaABTRC.Properties.AllowFocused = False
        Me.RepositoryItemCellaABTRC.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.NoBorder
        Me.RepositoryItemCellaABTRC.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton())
        Me.RepositoryItemCellaABTRC.Properties.ButtonsBorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.UltraFlat
        '
        'FormulaSintassi
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(760, 534)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.MemoEdit1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.MemoEdit2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "FormulaSintassi"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Generatore di espressioni"
        CType(Me.MemoEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTipoBil, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemDecimali, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemAnno, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemConto, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemPeriodo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemMese, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemExtra, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTesto, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCodPeriodo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemAmbito, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemAzienda, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTabelle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemRigaCol, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MemoEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.CheckEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckEdit4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckEdit3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCellaABTRC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

	End Sub

End Class
End Namespace
