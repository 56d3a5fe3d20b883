Partial Class GestioneRendiconto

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
    'Non modificarla mediante l'editor del codice sorgente.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GestioneRendiconto))
		CType(Me.chkPredefinito, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.LookUpTraduzione, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.ButtonEditDesc, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.chkSommaIntercompany, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.chkIntercompany, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.LookUpTipoBilancio, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.chkBloccaBilancio, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.LookUpEditHolding, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Panel1.SuspendLayout()
		Me.DataEntryPanel.SuspendLayout()
		Me.SuspendLayout()
		'
		'chkPredefinito
		'
		Me.chkPredefinito.Properties.BorderSides = DorleMex.XtraEditors.Controls.BorderSide.None
		Me.chkPredefinito.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.NoBorder
		Me.chkPredefinito.Properties.Caption = " Predefinito"
		Me.chkPredefinito.Properties.CheckStyle = DorleMex.XtraEditors.Controls.CheckStyles.Standard
		Me.chkPredefinito.Properties.FullFocusRect = False
		Me.chkPredefinito.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
		Me.chkPredefinito.Properties.ValueChecked = CType("T", Object)
		Me.chkPredefinito.Properties.ValueUnchecked = CType("F", Object)
		'
		'LookUpTraduzione
		'
		Me.LookUpTraduzione.Properties.PopupWidth = 237
		Me.LookUpTraduzione.Properties.ShowDropDown = DorleMex.XtraEditors.Controls.ShowDropDown.Never
		'
		'Label16
		'
		Me.Label16.Text = "Nome Rendiconto"
		'
		'Label17
		'
		Me.Label17.Text = "Divise Rendiconto"
		'
		'Label18
		'
		Me.Label18.Text = "Struttura Rendiconto"
		'
		'Label2
		'
		Me.Label2.Size = New System.Drawing.Size(132, 37)
		Me.Label2.Text = "Tipo Rendiconto / Traduzione"
		'
		'MICopiaBilancio
		'
		Me.MICopiaBilancio.Text = "Copia Rendiconto"
		'
		'MIElimina
		'
		Me.MIElimina.Text = "Elimina Rendiconto"
		'
		'MITDB
		'
		Me.MITDB.Text = "Trascodifica dati rendiconto"
		'
		'MIBT
		'
		Me.MIBT.Text = "Rediconto / Trascodifica"
		'
		'MIBilancio
		'
		Me.MIBilancio.Text = "Rendiconto"
		'
		'ToolBar1
		'
		Me.ToolBar1.Size = New System.Drawing.Size(992, 34)
		Me.ToolBar1.Visible = True
		'
		'Dettaglio
		'
		Me.Dettaglio.Text = "Dettaglio"
		'
		'DatiBilancio
		'
		Me.DatiBilancio.Text = "Dati Rendiconto"
		'
		'Nuovo
		'
		Me.Nuovo.Text = "Nuovo Rendiconto"
		'
		'Label6
		'
		Me.Label6.Size = New System.Drawing.Size(931, 32)
		Me.Label6.Text = "Definizione Rendiconto"
		'
		'MIEsporta
		'
		Me.MIEsporta.Text = "Esporta Rendiconto"
		'
		'chkSommaIntercompany
		'
		Me.chkSommaIntercompany.Properties.BorderSides = DorleMex.XtraEditors.Controls.BorderSide.None
		Me.chkSommaIntercompany.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.NoBorder
		Me.chkSommaIntercompany.Properties.Caption = " Intercompany sommate su conto"
		Me.chkSommaIntercompany.Properties.CheckStyle = DorleMex.XtraEditors.Controls.CheckStyles.Standard
		Me.chkSommaIntercompany.Properties.FullFocusRect = False
		Me.chkSommaIntercompany.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
		Me.chkSommaIntercompany.Properties.ValueChecked = CType("T", Object)
		Me.chkSommaIntercompany.Properties.ValueUnchecked = CType("F", Object)
		'
		'chkIntercompany
		'
		Me.chkIntercompany.Properties.BorderSides = DorleMex.XtraEditors.Controls.BorderSide.None
		Me.chkIntercompany.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.NoBorder
		Me.chkIntercompany.Properties.Caption = " Intercompany"
		Me.chkIntercompany.Properties.CheckStyle = DorleMex.XtraEditors.Controls.CheckStyles.Standard
		Me.chkIntercompany.Properties.FullFocusRect = False
		Me.chkIntercompany.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
		Me.chkIntercompany.Properties.ValueChecked = CType("T", Object)
		Me.chkIntercompany.Properties.ValueUnchecked = CType("F", Object)
		'
		'LookUpTipoBilancio
		'
		Me.LookUpTipoBilancio.Properties.DisabledBackColor = System.Drawing.SystemColors.Window
		Me.LookUpTipoBilancio.Properties.DisabledForeColor = System.Drawing.SystemColors.ControlText
		Me.LookUpTipoBilancio.Properties.PopupWidth = 237
		Me.LookUpTipoBilancio.Properties.ShowDropDown = DorleMex.XtraEditors.Controls.ShowDropDown.Never
		'
		'chkBloccaBilancio
		'
		Me.chkBloccaBilancio.Properties.BorderSides = DorleMex.XtraEditors.Controls.BorderSide.None
		Me.chkBloccaBilancio.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.NoBorder
		Me.chkBloccaBilancio.Properties.Caption = " Blocco Bilancio"
		Me.chkBloccaBilancio.Properties.CheckStyle = DorleMex.XtraEditors.Controls.CheckStyles.Standard
		Me.chkBloccaBilancio.Properties.FullFocusRect = False
		Me.chkBloccaBilancio.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
		Me.chkBloccaBilancio.Properties.ValueChecked = CType("T", Object)
		Me.chkBloccaBilancio.Properties.ValueUnchecked = CType("F", Object)
		'
		'LookUpEditHolding
		'
		Me.LookUpEditHolding.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(CType(-5, DorleMex.XtraEditors.Controls.ButtonPredefines)))
		Me.LookUpEditHolding.Properties.PopupWidth = 237
		Me.LookUpEditHolding.Properties.ShowDropDown = DorleMex.XtraEditors.Controls.ShowDropDown.Never
		'
		'FormStatusBar
		'
		Me.FormStatusBar.Location = New System.Drawing.Point(0, 463)
		'
		'ConfToolBar
		'
		Me.ConfToolBar.Location = New System.Drawing.Point(0, 71)
		'
		'Panel1
		'
		Me.Panel1.Size = New System.Drawing.Size(976, 407)
		'
		'CmdToolBar
		'
		Me.CmdToolBar.Location = New System.Drawing.Point(0, 34)
		Me.CmdToolBar.Size = New System.Drawing.Size(992, 37)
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
		Me.ListGrid.Size = New System.Drawing.Size(16, 407)
		'
		'DataEntryPanel
		'
		Me.DataEntryPanel.Size = New System.Drawing.Size(952, 407)
		'
		'Splitter1
		'
		Me.Splitter1.Size = New System.Drawing.Size(8, 407)
		'
		'GestioneRendiconto
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(992, 487)
		Me.Name = "GestioneRendiconto"
		Me.Text = "Rendiconto Fondo"
		CType(Me.chkPredefinito, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.LookUpTraduzione, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.ButtonEditDesc, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.chkSommaIntercompany, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.chkIntercompany, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.LookUpTipoBilancio, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.chkBloccaBilancio, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.LookUpEditHolding, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Panel1.ResumeLayout(False)
		Me.DataEntryPanel.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub

End Class
