Namespace AppBase
    Partial Class InitRestore
        Inherits System.Windows.Forms.Form

        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        Private components As System.ComponentModel.IContainer

        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents lblServer As System.Windows.Forms.Label
        Friend WithEvents Label2 As System.Windows.Forms.Label
        Friend WithEvents lblDatabase As System.Windows.Forms.Label
        Friend WithEvents lblStato As System.Windows.Forms.Label
        Friend WithEvents btnCrea As System.Windows.Forms.Button
        Friend WithEvents btnChiudi As System.Windows.Forms.Button

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.Label1 = New System.Windows.Forms.Label
            Me.lblServer = New System.Windows.Forms.Label
            Me.Label2 = New System.Windows.Forms.Label
            Me.lblDatabase = New System.Windows.Forms.Label
            Me.lblStato = New System.Windows.Forms.Label
            Me.btnCrea = New System.Windows.Forms.Button
            Me.btnChiudi = New System.Windows.Forms.Button
            Me.SuspendLayout()
            '
            'Label1
            '
            Me.Label1.Location = New System.Drawing.Point(16, 16)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(120, 16)
            Me.Label1.Text = "Server"
            '
            'lblServer
            '
            Me.lblServer.Location = New System.Drawing.Point(140, 16)
            Me.lblServer.Name = "lblServer"
            Me.lblServer.Size = New System.Drawing.Size(280, 16)
            Me.lblServer.Text = ""
            '
            'Label2
            '
            Me.Label2.Location = New System.Drawing.Point(16, 40)
            Me.Label2.Name = "Label2"
            Me.Label2.Size = New System.Drawing.Size(120, 16)
            Me.Label2.Text = "Database"
            '
            'lblDatabase
            '
            Me.lblDatabase.Location = New System.Drawing.Point(140, 40)
            Me.lblDatabase.Name = "lblDatabase"
            Me.lblDatabase.Size = New System.Drawing.Size(280, 16)
            Me.lblDatabase.Text = ""
            '
            'lblStato
            '
            Me.lblStato.Location = New System.Drawing.Point(16, 72)
            Me.lblStato.Name = "lblStato"
            Me.lblStato.Size = New System.Drawing.Size(404, 32)
            Me.lblStato.Text = ""
            '
            'btnCrea
            '
            Me.btnCrea.Location = New System.Drawing.Point(236, 112)
            Me.btnCrea.Name = "btnCrea"
            Me.btnCrea.Size = New System.Drawing.Size(90, 24)
            Me.btnCrea.Text = "Crea"
            '
            'btnChiudi
            '
            Me.btnChiudi.Location = New System.Drawing.Point(332, 112)
            Me.btnChiudi.Name = "btnChiudi"
            Me.btnChiudi.Size = New System.Drawing.Size(90, 24)
            Me.btnChiudi.Text = "Chiudi"
            '
            'InitRestore
            '
            Me.Controls.Add(Me.Label1)
            Me.Controls.Add(Me.lblServer)
            Me.Controls.Add(Me.Label2)
            Me.Controls.Add(Me.lblDatabase)
            Me.Controls.Add(Me.lblStato)
            Me.Controls.Add(Me.btnCrea)
            Me.Controls.Add(Me.btnChiudi)
            Me.ClientSize = New System.Drawing.Size(436, 148)
            Me.Name = "InitRestore"
            Me.Text = "Creazione Archivi Base"
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
