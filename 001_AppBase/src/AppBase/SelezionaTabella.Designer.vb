Namespace AppBase
    Partial Class SelezionaTabella
        Inherits AppWindows.ZoomForm

        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        Private components As System.ComponentModel.IContainer

        Friend WithEvents Panel1 As System.Windows.Forms.Panel
        Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
        Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
        Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.Panel1 = New System.Windows.Forms.Panel
            Me.CheckBox1 = New System.Windows.Forms.CheckBox
            Me.CheckBox2 = New System.Windows.Forms.CheckBox
            Me.CheckBox3 = New System.Windows.Forms.CheckBox
            Me.SuspendLayout()
            '
            'Panel1
            '
            Me.Panel1.Location = New System.Drawing.Point(0, 0)
            Me.Panel1.Name = "Panel1"
            Me.Panel1.Size = New System.Drawing.Size(560, 30)
            '
            'CheckBox1
            '
            Me.CheckBox1.Location = New System.Drawing.Point(8, 6)
            Me.CheckBox1.Name = "CheckBox1"
            Me.CheckBox1.Size = New System.Drawing.Size(160, 20)
            Me.CheckBox1.Text = "Stampa orizzontale"
            '
            'CheckBox2
            '
            Me.CheckBox2.Location = New System.Drawing.Point(176, 6)
            Me.CheckBox2.Name = "CheckBox2"
            Me.CheckBox2.Size = New System.Drawing.Size(160, 20)
            Me.CheckBox2.Text = "Adatta alla pagina"
            '
            'CheckBox3
            '
            Me.CheckBox3.Location = New System.Drawing.Point(344, 6)
            Me.CheckBox3.Name = "CheckBox3"
            Me.CheckBox3.Size = New System.Drawing.Size(160, 20)
            Me.CheckBox3.Text = "Tabella HTML"
            '
            'SelezionaTabella
            '
            Me.Controls.Add(Me.Panel1)
            Me.Controls.Add(Me.CheckBox1)
            Me.Controls.Add(Me.CheckBox2)
            Me.Controls.Add(Me.CheckBox3)
            Me.ClientSize = New System.Drawing.Size(560, 420)
            Me.Name = "SelezionaTabella"
            Me.Text = "Seleziona Tabella"
            Me.Controls.Remove(Me.CheckBox1)
            Me.Controls.Remove(Me.CheckBox2)
            Me.Controls.Remove(Me.CheckBox3)
            Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.CheckBox1, Me.CheckBox2, Me.CheckBox3})
            Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
