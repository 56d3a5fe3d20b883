Namespace AppBase
Partial Class ParametriLayout
    Inherits System.Windows.Forms.Form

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

	Friend WithEvents CheckEdit1 As DorleMex.XtraEditors.CheckEdit
	Friend WithEvents CheckEdit2 As DorleMex.XtraEditors.CheckEdit
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents CheckEdit5 As DorleMex.XtraEditors.CheckEdit
	Friend WithEvents CheckEdit7 As DorleMex.XtraEditors.CheckEdit
	Friend WithEvents CheckEdit8 As DorleMex.XtraEditors.CheckEdit
	Friend WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents LookUpDati As DorleMex.XtraEditors.LookUpEdit
	Public WithEvents LTipoConto As System.Windows.Forms.Label
	Public WithEvents Button1 As System.Windows.Forms.Button
	Public WithEvents Button2 As System.Windows.Forms.Button
	Public WithEvents TxtBil As DorleMex.XtraEditors.TextEdit
	Friend WithEvents CEOrientamento As DorleMex.XtraEditors.CheckEdit

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ParametriLayout))
		Me.Button1 = New System.Windows.Forms.Button
		Me.Button2 = New System.Windows.Forms.Button
		Me.CheckEdit1 = New DorleMex.XtraEditors.CheckEdit
		Me.CheckEdit2 = New DorleMex.XtraEditors.CheckEdit
		Me.LTipoConto = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.CheckEdit5 = New DorleMex.XtraEditors.CheckEdit
		Me.CheckEdit7 = New DorleMex.XtraEditors.CheckEdit
		Me.CheckEdit8 = New DorleMex.XtraEditors.CheckEdit
		Me.LookUpDati = New DorleMex.XtraEditors.LookUpEdit
		Me.Label6 = New System.Windows.Forms.Label
		Me.TxtBil = New DorleMex.XtraEditors.TextEdit
		Me.CEOrientamento = New DorleMex.XtraEditors.CheckEdit
		CType(Me.CheckEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.CheckEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.CheckEdit5, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.CheckEdit7, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.CheckEdit8, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.LookUpDati, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.TxtBil, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.CEOrientamento, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Button1
		'
		resources.ApplyResources(Me.Button1, "Button1")
		Me.Button1.BackColor = System.Drawing.SystemColors.Control
		Me.Button1.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.Button1.Name = "Button1"
		Me.Button1.UseVisualStyleBackColor = False
		'
		'Button2
		'
		resources.ApplyResources(Me.Button2, "Button2")
		Me.Button2.BackColor = System.Drawing.SystemColors.Control
		Me.Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.Button2.Name = "Button2"
		Me.Button2.UseVisualStyleBackColor = False
		'
		'CheckEdit1
		'
		resources.ApplyResources(Me.CheckEdit1, "CheckEdit1")
		Me.CheckEdit1.Name = "CheckEdit1"
		Me.CheckEdit1.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle"), DorleMex.XtraEditors.Controls.BorderStyles)
		Me.CheckEdit1.Properties.Caption = " Importo prima divisa"
		Me.CheckEdit1.Properties.CheckStyle = CType(resources.GetObject("resource.CheckStyle"), DorleMex.XtraEditors.Controls.CheckStyles)
		Me.CheckEdit1.Properties.FullFocusRect = CType(resources.GetObject("resource.FullFocusRect"), Boolean)
		Me.CheckEdit1.Properties.RadioGroupIndex = CType(resources.GetObject("resource.RadioGroupIndex"), Integer)
		Me.CheckEdit1.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", CType(8, Single)), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
		'
		'CheckEdit2
		'
		resources.ApplyResources(Me.CheckEdit2, "CheckEdit2")
		Me.CheckEdit2.Name = "CheckEdit2"
		Me.CheckEdit2.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle1"), DorleMex.XtraEditors.Controls.BorderStyles)
		Me.CheckEdit2.Properties.Caption = " Importo seconda divisa"
		Me.CheckEdit2.Properties.CheckStyle = CType(resources.GetObject("resource.CheckStyle1"), DorleMex.XtraEditors.Controls.CheckStyles)
		Me.CheckEdit2.Properties.FullFocusRect = CType(resources.GetObject("resource.FullFocusRect1"), Boolean)
		Me.CheckEdit2.Properties.RadioGroupIndex = CType(resources.GetObject("resource.RadioGroupIndex1"), Integer)
		Me.CheckEdit2.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", CType(8, Single)), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
		'
		'LTipoConto
		'
		Me.LTipoConto.BackColor = System.Drawing.Color.LightBlue
		Me.LTipoConto.FlatStyle = System.Windows.Forms.FlatStyle.System
		resources.ApplyResources(Me.LTipoConto, "LTipoConto")
		Me.LTipoConto.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LTipoConto.Name = "LTipoConto"
		'
		'Label1
		'
		resources.ApplyResources(Me.Label1, "Label1")
		Me.Label1.BackColor = System.Drawing.Color.LightBlue
		Me.Label1.Name = "Label1"
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.Color.LightBlue
		Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
		resources.ApplyResources(Me.Label2, "Label2")
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Name = "Label2"
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.Color.DodgerBlue
		resources.ApplyResources(Me.Label3, "Label3")
		Me.Label3.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
		Me.Label3.Name = "Label3"
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.Color.LightBlue
		Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.System
		resources.ApplyResources(Me.Label4, "Label4")
		Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label4.Name = "Label4"
		'
		'CheckEdit5
		'
		resources.ApplyResources(Me.CheckEdit5, "CheckEdit5")
		Me.CheckEdit5.Name = "CheckEdit5"
		Me.CheckEdit5.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle2"), DorleMex.XtraEditors.Controls.BorderStyles)
		Me.CheckEdit5.Properties.Caption = " Escludi i commenti"
		Me.CheckEdit5.Properties.CheckStyle = CType(resources.GetObject("resource.CheckStyle2"), DorleMex.XtraEditors.Controls.CheckStyles)
		Me.CheckEdit5.Properties.FullFocusRect = CType(resources.GetObject("resource.FullFocusRect2"), Boolean)
		Me.CheckEdit5.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", CType(8, Single)), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
		'
		'CheckEdit7
		'
		resources.ApplyResources(Me.CheckEdit7, "CheckEdit7")
		Me.CheckEdit7.Name = "CheckEdit7"
		Me.CheckEdit7.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle3"), DorleMex.XtraEditors.Controls.BorderStyles)
		Me.CheckEdit7.Properties.Caption = " Visualizza generazione"
		Me.CheckEdit7.Properties.CheckStyle = CType(resources.GetObject("resource.CheckStyle3"), DorleMex.XtraEditors.Controls.CheckStyles)
		Me.CheckEdit7.Properties.FullFocusRect = CType(resources.GetObject("resource.FullFocusRect3"), Boolean)
		Me.CheckEdit7.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", CType(8, Single)), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
		'
		'CheckEdit8
		'
		resources.ApplyResources(Me.CheckEdit8, "CheckEdit8")
		Me.CheckEdit8.Name = "CheckEdit8"
		Me.CheckEdit8.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle4"), DorleMex.XtraEditors.Controls.BorderStyles)
		Me.CheckEdit8.Properties.Caption = " Usa formato tabelle predefinito"
		Me.CheckEdit8.Properties.CheckStyle = CType(resources.GetObject("resource.CheckStyle4"), DorleMex.XtraEditors.Controls.CheckStyles)
		Me.CheckEdit8.Properties.FullFocusRect = CType(resources.GetObject("resource.FullFocusRect4"), Boolean)
		Me.CheckEdit8.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", CType(8, Single)), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
		'
		'LookUpDati
		'
		resources.ApplyResources(Me.LookUpDati, "LookUpDati")
		Me.LookUpDati.Name = "LookUpDati"
		Me.LookUpDati.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
		Me.LookUpDati.Properties.LookUpData.DisplayField = "Descrizione"
		Me.LookUpDati.Properties.LookUpData.KeyField = "Descrizione"
		Me.LookUpDati.Properties.LookUpData.ListFields.Add(New DorleMex.XtraEditors.Controls.LookUpColumnInfo("Descrizione", 84, "Descrizione"))
		Me.LookUpDati.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth"), Integer)
		Me.LookUpDati.Properties.ShowDropDown = CType(resources.GetObject("resource.ShowDropDown"), DorleMex.XtraEditors.Controls.ShowDropDown)
		'
		'Label6
		'
		Me.Label6.BackColor = System.Drawing.Color.LightBlue
		Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.System
		resources.ApplyResources(Me.Label6, "Label6")
		Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label6.Name = "Label6"
		'
		'TxtBil
		'
		resources.ApplyResources(Me.TxtBil, "TxtBil")
		Me.TxtBil.Name = "TxtBil"
		'
		'CEOrientamento
		'
		resources.ApplyResources(Me.CEOrientamento, "CEOrientamento")
		Me.CEOrientamento.Name = "CEOrientamento"
		Me.CEOrientamento.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle5"), DorleMex.XtraEditors.Controls.BorderStyles)
		Me.CEOrientamento.Properties.Caption = " Orientamento orizzontale"
		Me.CEOrientamento.Properties.CheckStyle = CType(resources.GetObject("resource.CheckStyle5"), DorleMex.XtraEditors.Controls.CheckStyles)
		Me.CEOrientamento.Properties.FullFocusRect = CType(resources.GetObject("resource.FullFocusRect5"), Boolean)
		Me.CEOrientamento.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", CType(8, Single)), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
		'
		'ParametriLayout
		'
		Me.AcceptButton = Me.Button1
		resources.ApplyResources(Me, "$this")
		Me.BackColor = System.Drawing.Color.WhiteSmoke
		Me.CancelButton = Me.Button2
		Me.Controls.Add(Me.CEOrientamento)
		Me.Controls.Add(Me.TxtBil)
		Me.Controls.Add(Me.LookUpDati)
		Me.Controls.Add(Me.Label6)
		Me.Controls.Add(Me.CheckEdit8)
		Me.Controls.Add(Me.CheckEdit7)
		Me.Controls.Add(Me.CheckEdit5)
		Me.Controls.Add(Me.Label4)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.LTipoConto)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.Button1)
		Me.Controls.Add(Me.Button2)
		Me.Controls.Add(Me.CheckEdit2)
		Me.Controls.Add(Me.CheckEdit1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
		Me.Name = "ParametriLayout"
		CType(Me.CheckEdit1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.CheckEdit2, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.CheckEdit5, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.CheckEdit7, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.CheckEdit8, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.LookUpDati, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.TxtBil, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.CEOrientamento, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub

End Class
End Namespace
