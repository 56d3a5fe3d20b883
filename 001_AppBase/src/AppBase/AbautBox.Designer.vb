Namespace AppBase
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AbautBox
    Inherits System.Windows.Forms.Form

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
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AbautBox))
        Me.LabelPathBCK = New System.Windows.Forms.Label()
        Me.LabelPathDoc = New System.Windows.Forms.Label()
        Me.LabelInfoSQL = New System.Windows.Forms.Label()
        Me.LabelVersionDB = New System.Windows.Forms.Label()
        Me.LabelVersion = New System.Windows.Forms.Label()
        Me.TextBoxDescription = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.LabelProductName = New System.Windows.Forms.Label()
        Me.LabelCompanyDescription = New System.Windows.Forms.Label()
        Me.LabelCompanyName = New System.Windows.Forms.Label()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelPathBCK
        '
        resources.ApplyResources(Me.LabelPathBCK, "LabelPathBCK")
        Me.LabelPathBCK.Name = "LabelPathBCK"
        '
        'LabelPathDoc
        '
        resources.ApplyResources(Me.LabelPathDoc, "LabelPathDoc")
        Me.LabelPathDoc.Name = "LabelPathDoc"
        '
        'LabelInfoSQL
        '
        resources.ApplyResources(Me.LabelInfoSQL, "LabelInfoSQL")
        Me.LabelInfoSQL.Name = "LabelInfoSQL"
        '
        'LabelVersionDB
        '
        resources.ApplyResources(Me.LabelVersionDB, "LabelVersionDB")
        Me.LabelVersionDB.Name = "LabelVersionDB"
        '
        'LabelVersion
        '
        resources.ApplyResources(Me.LabelVersion, "LabelVersion")
        Me.LabelVersion.Name = "LabelVersion"
        '
        'TextBoxDescription
        '
        resources.ApplyResources(Me.TextBoxDescription, "TextBoxDescription")
        Me.TextBoxDescription.Name = "TextBoxDescription"
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'LabelProductName
        '
        resources.ApplyResources(Me.LabelProductName, "LabelProductName")
        Me.LabelProductName.Name = "LabelProductName"
        '
        'LabelCompanyDescription
        '
        resources.ApplyResources(Me.LabelCompanyDescription, "LabelCompanyDescription")
        Me.LabelCompanyDescription.Name = "LabelCompanyDescription"
        '
        'LabelCompanyName
        '
        resources.ApplyResources(Me.LabelCompanyName, "LabelCompanyName")
        Me.LabelCompanyName.Name = "LabelCompanyName"
        '
        'AbautBox
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.LabelCompanyName)
        Me.Controls.Add(Me.LabelCompanyDescription)
        Me.Controls.Add(Me.LabelProductName)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.TextBoxDescription)
        Me.Controls.Add(Me.LabelVersion)
        Me.Controls.Add(Me.LabelVersionDB)
        Me.Controls.Add(Me.LabelPathDoc)
        Me.Controls.Add(Me.LabelInfoSQL)
        Me.Controls.Add(Me.LabelPathBCK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AbautBox"
        Me.ShowInTaskbar = False
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LabelPathBCK As System.Windows.Forms.Label
    Friend WithEvents LabelPathDoc As System.Windows.Forms.Label
    Friend WithEvents LabelInfoSQL As System.Windows.Forms.Label
    Friend WithEvents LabelVersionDB As System.Windows.Forms.Label
    Friend WithEvents LabelVersion As System.Windows.Forms.Label
    Friend WithEvents TextBoxDescription As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents LabelProductName As System.Windows.Forms.Label
    Friend WithEvents LabelCompanyDescription As System.Windows.Forms.Label
    Friend WithEvents LabelCompanyName As System.Windows.Forms.Label

End Class
End Namespace
