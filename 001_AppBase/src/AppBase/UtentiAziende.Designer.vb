Namespace AppBase
    Partial Class UtentiAziende
        Inherits AppWindows.SinglePageForm

        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        Private components As System.ComponentModel.IContainer

        Friend WithEvents lblAziendaID As System.Windows.Forms.Label
        Friend WithEvents txtAziendaID As DorleMex.XtraEditors.TextEdit

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.lblAziendaID = New System.Windows.Forms.Label
            Me.txtAziendaID = New DorleMex.XtraEditors.TextEdit
            Me.SuspendLayout()
            '
            'lblAziendaID
            '
            Me.lblAziendaID.Location = New System.Drawing.Point(16, 19)
            Me.lblAziendaID.Name = "lblAziendaID"
            Me.lblAziendaID.Size = New System.Drawing.Size(150, 16)
            Me.lblAziendaID.Text = "Azienda"
            '
            'txtAziendaID
            '
            Me.txtAziendaID.Location = New System.Drawing.Point(174, 16)
            Me.txtAziendaID.Name = "txtAziendaID"
            Me.txtAziendaID.Size = New System.Drawing.Size(260, 21)
            '
            'UtentiAziende
            '
            Me.DataEntryPanel.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblAziendaID, Me.txtAziendaID})
            Me.ClientSize = New System.Drawing.Size(600, 440)
            Me.Name = "UtentiAziende"
            Me.Text = "Aziende dell'utente"
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
