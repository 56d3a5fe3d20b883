Namespace AppBase
    Partial Class StruttureRiclassificheTeste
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

        Friend WithEvents LDescrizione As System.Windows.Forms.Label
        Friend WithEvents Descrizione As DorleMex.XtraEditors.TextEdit
        Friend WithEvents LStrutturaSrc As System.Windows.Forms.Label
        Friend WithEvents StrutturaSrc As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents LStrutturaDest As System.Windows.Forms.Label
        Friend WithEvents StrutturaDest As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents LUsaSecondaDivisa As System.Windows.Forms.Label
        Friend WithEvents UsaSecondaDivisa As DorleMex.XtraEditors.CheckEdit

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.LDescrizione = New System.Windows.Forms.Label
            Me.Descrizione = New DorleMex.XtraEditors.TextEdit
            Me.LStrutturaSrc = New System.Windows.Forms.Label
            Me.StrutturaSrc = New DorleMex.XtraEditors.LookUpEdit
            Me.LStrutturaDest = New System.Windows.Forms.Label
            Me.StrutturaDest = New DorleMex.XtraEditors.LookUpEdit
            Me.LUsaSecondaDivisa = New System.Windows.Forms.Label
            Me.UsaSecondaDivisa = New DorleMex.XtraEditors.CheckEdit
            Me.SuspendLayout()
            '
            'LDescrizione
            '
            Me.LDescrizione.Location = New System.Drawing.Point(16, 19)
            Me.LDescrizione.Name = "LDescrizione"
            Me.LDescrizione.Size = New System.Drawing.Size(150, 16)
            Me.LDescrizione.Text = "Descrizione"
            '
            'Descrizione
            '
            Me.Descrizione.Location = New System.Drawing.Point(174, 16)
            Me.Descrizione.Name = "Descrizione"
            Me.Descrizione.Size = New System.Drawing.Size(260, 21)
            '
            'LStrutturaSrc
            '
            Me.LStrutturaSrc.Location = New System.Drawing.Point(16, 45)
            Me.LStrutturaSrc.Name = "LStrutturaSrc"
            Me.LStrutturaSrc.Size = New System.Drawing.Size(150, 16)
            Me.LStrutturaSrc.Text = "Struttura di origine"
            '
            'StrutturaSrc
            '
            Me.StrutturaSrc.Location = New System.Drawing.Point(174, 42)
            Me.StrutturaSrc.Name = "StrutturaSrc"
            Me.StrutturaSrc.Size = New System.Drawing.Size(260, 21)
            '
            'LStrutturaDest
            '
            Me.LStrutturaDest.Location = New System.Drawing.Point(16, 71)
            Me.LStrutturaDest.Name = "LStrutturaDest"
            Me.LStrutturaDest.Size = New System.Drawing.Size(150, 16)
            Me.LStrutturaDest.Text = "Struttura di destinazione"
            '
            'StrutturaDest
            '
            Me.StrutturaDest.Location = New System.Drawing.Point(174, 68)
            Me.StrutturaDest.Name = "StrutturaDest"
            Me.StrutturaDest.Size = New System.Drawing.Size(260, 21)
            '
            'LUsaSecondaDivisa
            '
            Me.LUsaSecondaDivisa.Location = New System.Drawing.Point(16, 97)
            Me.LUsaSecondaDivisa.Name = "LUsaSecondaDivisa"
            Me.LUsaSecondaDivisa.Size = New System.Drawing.Size(150, 16)
            Me.LUsaSecondaDivisa.Text = "Usa la seconda divisa"
            '
            'UsaSecondaDivisa
            '
            Me.UsaSecondaDivisa.Location = New System.Drawing.Point(174, 94)
            Me.UsaSecondaDivisa.Name = "UsaSecondaDivisa"
            Me.UsaSecondaDivisa.Properties.Caption = ""
            Me.UsaSecondaDivisa.Properties.ValueChecked = "T"
            Me.UsaSecondaDivisa.Properties.ValueUnchecked = "F"
            Me.UsaSecondaDivisa.Size = New System.Drawing.Size(24, 21)
            '
            'StruttureRiclassificheTeste
            '
            Me.DataEntryPanel.Controls.AddRange(New System.Windows.Forms.Control() {Me.LDescrizione, Me.Descrizione, Me.LStrutturaSrc, Me.StrutturaSrc, Me.LStrutturaDest, Me.StrutturaDest, Me.LUsaSecondaDivisa, Me.UsaSecondaDivisa})
            Me.ClientSize = New System.Drawing.Size(784, 414)
            Me.Name = "StruttureRiclassificheTeste"
            Me.Text = "Strutture di riclassifica"
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
