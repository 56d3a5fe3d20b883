Namespace AppBase
Partial Class Intercompany
    Inherits AppWindows.SinglePageForm

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents LookUpAziende As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtImporto As DorleMex.XtraEditors.TextEdit
    Friend WithEvents txtImportoSD As DorleMex.XtraEditors.TextEdit
    Friend WithEvents LookUpValuta As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents txtImportoVal As DorleMex.XtraEditors.TextEdit
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Intercompany))
		Me.Label6 = New System.Windows.Forms.Label
		Me.Label7 = New System.Windows.Forms.Label
		Me.LookUpAziende = New DorleMex.XtraEditors.LookUpEdit
		Me.txtImporto = New DorleMex.XtraEditors.TextEdit
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.txtImportoSD = New DorleMex.XtraEditors.TextEdit
		Me.LookUpValuta = New DorleMex.XtraEditors.LookUpEdit
		Me.txtImportoVal = New DorleMex.XtraEditors.TextEdit
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label5 = New System.Windows.Forms.Label
		Me.Panel1.SuspendLayout()
		Me.DataEntryPanel.SuspendLayout()
		CType(Me.LookUpAziende, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.txtImporto, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.txtImportoSD, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.LookUpValuta, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.txtImportoVal, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'FormStatusBar
		'
		resources.ApplyResources(Me.FormStatusBar, "FormStatusBar")
		'
		'ConfToolBar
		'
		resources.ApplyResources(Me.ConfToolBar, "ConfToolBar")
		'
		'Panel1
		'
		resources.ApplyResources(Me.Panel1, "Panel1")
		'
		'CmdToolBar
		'
		resources.ApplyResources(Me.CmdToolBar, "CmdToolBar")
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
		'ListGrid
		'
		resources.ApplyResources(Me.ListGrid, "ListGrid")
		'
		'DataEntryPanel
		'
		Me.DataEntryPanel.BackColor = System.Drawing.Color.WhiteSmoke
		Me.DataEntryPanel.Controls.Add(Me.Label5)
		Me.DataEntryPanel.Controls.Add(Me.Label4)
		Me.DataEntryPanel.Controls.Add(Me.Label3)
		Me.DataEntryPanel.Controls.Add(Me.txtImportoVal)
		Me.DataEntryPanel.Controls.Add(Me.LookUpValuta)
		Me.DataEntryPanel.Controls.Add(Me.txtImportoSD)
		Me.DataEntryPanel.Controls.Add(Me.Label2)
		Me.DataEntryPanel.Controls.Add(Me.Label1)
		Me.DataEntryPanel.Controls.Add(Me.txtImporto)
		Me.DataEntryPanel.Controls.Add(Me.Label6)
		Me.DataEntryPanel.Controls.Add(Me.LookUpAziende)
		Me.DataEntryPanel.Controls.Add(Me.Label7)
		resources.ApplyResources(Me.DataEntryPanel, "DataEntryPanel")
		'
		'Splitter1
		'
		resources.ApplyResources(Me.Splitter1, "Splitter1")
		'
		'Label6
		'
		Me.Label6.BackColor = System.Drawing.Color.DodgerBlue
		resources.ApplyResources(Me.Label6, "Label6")
		Me.Label6.ForeColor = System.Drawing.SystemColors.ControlLightLight
		Me.Label6.Name = "Label6"
		'
		'Label7
		'
		resources.ApplyResources(Me.Label7, "Label7")
		Me.Label7.BackColor = System.Drawing.Color.LightBlue
		Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label7.Name = "Label7"
		'
		'LookUpAziende
		'
		resources.ApplyResources(Me.LookUpAziende, "LookUpAziende")
		Me.LookUpAziende.Name = "LookUpAziende"
		Me.LookUpAziende.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
		Me.LookUpAziende.Properties.LookUpData.DisplayField = "Descrizione"
		Me.LookUpAziende.Properties.LookUpData.KeyField = "Descrizione"
		Me.LookUpAziende.Properties.LookUpData.ListFields.Add(New DorleMex.XtraEditors.Controls.LookUpColumnInfo("Descrizione", 84, "Descrizione"))
		Me.LookUpAziende.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth1"), Integer)
		'
		'txtImporto
		'
		resources.ApplyResources(Me.txtImporto, "txtImporto")
		Me.txtImporto.Name = "txtImporto"
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.Color.LightBlue
		resources.ApplyResources(Me.Label1, "Label1")
		Me.Label1.Name = "Label1"
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.Color.LightBlue
		resources.ApplyResources(Me.Label2, "Label2")
		Me.Label2.Name = "Label2"
		'
		'txtImportoSD
		'
		resources.ApplyResources(Me.txtImportoSD, "txtImportoSD")
		Me.txtImportoSD.Name = "txtImportoSD"
		'
		'LookUpValuta
		'
		resources.ApplyResources(Me.LookUpValuta, "LookUpValuta")
		Me.LookUpValuta.Name = "LookUpValuta"
		Me.LookUpValuta.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
		Me.LookUpValuta.Properties.LookUpData.DisplayField = "Descrizione"
		Me.LookUpValuta.Properties.LookUpData.KeyField = "Descrizione"
		Me.LookUpValuta.Properties.LookUpData.ListFields.Add(New DorleMex.XtraEditors.Controls.LookUpColumnInfo("Descrizione", 84, "Descrizione"))
		Me.LookUpValuta.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth"), Integer)
		'
		'txtImportoVal
		'
		resources.ApplyResources(Me.txtImportoVal, "txtImportoVal")
		Me.txtImportoVal.Name = "txtImportoVal"
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.Color.LightBlue
		resources.ApplyResources(Me.Label3, "Label3")
		Me.Label3.Name = "Label3"
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.Color.LightBlue
		resources.ApplyResources(Me.Label4, "Label4")
		Me.Label4.Name = "Label4"
		'
		'Label5
		'
		Me.Label5.BackColor = System.Drawing.Color.LightBlue
		resources.ApplyResources(Me.Label5, "Label5")
		Me.Label5.Name = "Label5"
		'
		'Intercompany
		'
		resources.ApplyResources(Me, "$this")
		Me.Name = "Intercompany"
		Me.Panel1.ResumeLayout(False)
		Me.DataEntryPanel.ResumeLayout(False)
		CType(Me.LookUpAziende, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.txtImporto, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.txtImportoSD, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.LookUpValuta, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.txtImportoVal, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub

End Class
End Namespace
