Namespace AppBase
Partial Class Aziende
    Inherits AppWindows.SinglePageForm

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents txtCapitaleSociale As DorleMex.XtraEditors.TextEdit
    Public WithEvents txtQuote As DorleMex.XtraEditors.TextEdit
    Public WithEvents txtValoreNominale As DorleMex.XtraEditors.TextEdit
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents txtRagioneSociale As DorleMex.XtraEditors.TextEdit
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents txtIndirizzo As DorleMex.XtraEditors.TextEdit
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents txtCittà As DorleMex.XtraEditors.TextEdit
    Public WithEvents txtProvincia As DorleMex.XtraEditors.TextEdit
    Public WithEvents txtCAP As DorleMex.XtraEditors.TextEdit
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents txtCodAzienda As DorleMex.XtraEditors.TextEdit
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents txtCodEsterno As DorleMex.XtraEditors.TextEdit
    Public WithEvents txtStato As DorleMex.XtraEditors.TextEdit
    Public WithEvents txtPartitaIVA As DorleMex.XtraEditors.TextEdit
    Public WithEvents Label2 As System.Windows.Forms.Label

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Aziende))
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtCapitaleSociale = New DorleMex.XtraEditors.TextEdit
        Me.txtQuote = New DorleMex.XtraEditors.TextEdit
        Me.txtValoreNominale = New DorleMex.XtraEditors.TextEdit
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtRagioneSociale = New DorleMex.XtraEditors.TextEdit
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtIndirizzo = New DorleMex.XtraEditors.TextEdit
        Me.txtStato = New DorleMex.XtraEditors.TextEdit
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtCittà = New DorleMex.XtraEditors.TextEdit
        Me.txtProvincia = New DorleMex.XtraEditors.TextEdit
        Me.txtCAP = New DorleMex.XtraEditors.TextEdit
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtCodAzienda = New DorleMex.XtraEditors.TextEdit
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtCodEsterno = New DorleMex.XtraEditors.TextEdit
        Me.txtPartitaIVA = New DorleMex.XtraEditors.TextEdit
        Me.Label2 = New System.Windows.Forms.Label
        Me.Panel1.SuspendLayout()
        Me.DataEntryPanel.SuspendLayout()
        CType(Me.txtCapitaleSociale, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtQuote, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtValoreNominale, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtRagioneSociale, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtIndirizzo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtStato, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCittà, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtProvincia, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCAP, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCodAzienda, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCodEsterno, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPartitaIVA, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.DataEntryPanel.Controls.Add(Me.txtPartitaIVA)
        Me.DataEntryPanel.Controls.Add(Me.Label2)
        Me.DataEntryPanel.Controls.Add(Me.txtCodEsterno)
        Me.DataEntryPanel.Controls.Add(Me.Label1)
        Me.DataEntryPanel.Controls.Add(Me.txtCapitaleSociale)
        Me.DataEntryPanel.Controls.Add(Me.txtQuote)
        Me.DataEntryPanel.Controls.Add(Me.txtValoreNominale)
        Me.DataEntryPanel.Controls.Add(Me.Label12)
        Me.DataEntryPanel.Controls.Add(Me.Label11)
        Me.DataEntryPanel.Controls.Add(Me.Label10)
        Me.DataEntryPanel.Controls.Add(Me.txtRagioneSociale)
        Me.DataEntryPanel.Controls.Add(Me.Label8)
        Me.DataEntryPanel.Controls.Add(Me.Label4)
        Me.DataEntryPanel.Controls.Add(Me.txtIndirizzo)
        Me.DataEntryPanel.Controls.Add(Me.txtStato)
        Me.DataEntryPanel.Controls.Add(Me.Label5)
        Me.DataEntryPanel.Controls.Add(Me.txtCittà)
        Me.DataEntryPanel.Controls.Add(Me.txtProvincia)
        Me.DataEntryPanel.Controls.Add(Me.txtCAP)
        Me.DataEntryPanel.Controls.Add(Me.Label3)
        Me.DataEntryPanel.Controls.Add(Me.Label9)
        Me.DataEntryPanel.Controls.Add(Me.txtCodAzienda)
        Me.DataEntryPanel.Controls.Add(Me.Label6)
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
        'txtCapitaleSociale
        '
        resources.ApplyResources(Me.txtCapitaleSociale, "txtCapitaleSociale")
        Me.txtCapitaleSociale.Name = "txtCapitaleSociale"
        Me.txtCapitaleSociale.Properties.Format = CType(resources.GetObject("resource.Format"), System.IFormatProvider)
        Me.txtCapitaleSociale.Properties.MaxLength = CType(resources.GetObject("resource.MaxLength2"), Integer)
        Me.txtCapitaleSociale.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.SystemColors.Window, System.Drawing.SystemColors.WindowText)
        '
        'txtQuote
        '
        resources.ApplyResources(Me.txtQuote, "txtQuote")
        Me.txtQuote.Name = "txtQuote"
        Me.txtQuote.Properties.Format = CType(resources.GetObject("resource.Format1"), System.IFormatProvider)
        Me.txtQuote.Properties.MaxLength = CType(resources.GetObject("resource.MaxLength3"), Integer)
        Me.txtQuote.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.SystemColors.Window, System.Drawing.SystemColors.WindowText)
        '
        'txtValoreNominale
        '
        resources.ApplyResources(Me.txtValoreNominale, "txtValoreNominale")
        Me.txtValoreNominale.Name = "txtValoreNominale"
        Me.txtValoreNominale.Properties.Format = CType(resources.GetObject("resource.Format2"), System.IFormatProvider)
        Me.txtValoreNominale.Properties.MaxLength = CType(resources.GetObject("resource.MaxLength4"), Integer)
        Me.txtValoreNominale.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.SystemColors.Window, System.Drawing.SystemColors.WindowText)
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.LightBlue
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.LightBlue
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.LightBlue
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'txtRagioneSociale
        '
        resources.ApplyResources(Me.txtRagioneSociale, "txtRagioneSociale")
        Me.txtRagioneSociale.Name = "txtRagioneSociale"
        Me.txtRagioneSociale.Properties.MaxLength = CType(resources.GetObject("resource.MaxLength5"), Integer)
        Me.txtRagioneSociale.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.SystemColors.Window, System.Drawing.SystemColors.WindowText)
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.LightBlue
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.LightBlue
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'txtIndirizzo
        '
        resources.ApplyResources(Me.txtIndirizzo, "txtIndirizzo")
        Me.txtIndirizzo.Name = "txtIndirizzo"
        Me.txtIndirizzo.Properties.MaxLength = CType(resources.GetObject("resource.MaxLength6"), Integer)
        Me.txtIndirizzo.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.SystemColors.Window, System.Drawing.SystemColors.WindowText)
        '
        'txtStato
        '
        resources.ApplyResources(Me.txtStato, "txtStato")
        Me.txtStato.Name = "txtStato"
        Me.txtStato.Properties.MaxLength = CType(resources.GetObject("resource.MaxLength7"), Integer)
        Me.txtStato.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.SystemColors.Window, System.Drawing.SystemColors.WindowText)
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.LightBlue
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'txtCittà
        '
        resources.ApplyResources(Me.txtCittà, "txtCittà")
        Me.txtCittà.Name = "txtCittà"
        Me.txtCittà.Properties.MaxLength = CType(resources.GetObject("resource.MaxLength8"), Integer)
        Me.txtCittà.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.SystemColors.Window, System.Drawing.SystemColors.WindowText)
        '
        'txtProvincia
        '
        resources.ApplyResources(Me.txtProvincia, "txtProvincia")
        Me.txtProvincia.Name = "txtProvincia"
        Me.txtProvincia.Properties.MaxLength = CType(resources.GetObject("resource.MaxLength9"), Integer)
        Me.txtProvincia.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.SystemColors.Window, System.Drawing.SystemColors.WindowText)
        '
        'txtCAP
        '
        resources.ApplyResources(Me.txtCAP, "txtCAP")
        Me.txtCAP.Name = "txtCAP"
        Me.txtCAP.Properties.MaxLength = CType(resources.GetObject("resource.MaxLength10"), Integer)
        Me.txtCAP.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.SystemColors.Window, System.Drawing.SystemColors.WindowText)
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.LightBlue
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.LightBlue
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'txtCodAzienda
        '
        resources.ApplyResources(Me.txtCodAzienda, "txtCodAzienda")
        Me.txtCodAzienda.Name = "txtCodAzienda"
        Me.txtCodAzienda.Properties.MaxLength = CType(resources.GetObject("resource.MaxLength11"), Integer)
        Me.txtCodAzienda.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.SystemColors.Window, System.Drawing.SystemColors.WindowText)
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.LightBlue
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'txtCodEsterno
        '
        resources.ApplyResources(Me.txtCodEsterno, "txtCodEsterno")
        Me.txtCodEsterno.Name = "txtCodEsterno"
        Me.txtCodEsterno.Properties.MaxLength = CType(resources.GetObject("resource.MaxLength1"), Integer)
        Me.txtCodEsterno.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.SystemColors.Window, System.Drawing.SystemColors.WindowText)
        '
        'txtPartitaIVA
        '
        resources.ApplyResources(Me.txtPartitaIVA, "txtPartitaIVA")
        Me.txtPartitaIVA.Name = "txtPartitaIVA"
        Me.txtPartitaIVA.Properties.MaxLength = CType(resources.GetObject("resource.MaxLength"), Integer)
        Me.txtPartitaIVA.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.SystemColors.Window, System.Drawing.SystemColors.WindowText)
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.LightBlue
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Aziende
        '
        resources.ApplyResources(Me, "$this")
        Me.Name = "Aziende"
        Me.Panel1.ResumeLayout(False)
        Me.DataEntryPanel.ResumeLayout(False)
        CType(Me.txtCapitaleSociale, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtQuote, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtValoreNominale, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtRagioneSociale, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtIndirizzo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtStato, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCittà, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtProvincia, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCAP, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCodAzienda, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCodEsterno, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPartitaIVA, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
End Namespace
