Namespace AppBase
    Partial Class ParametriBilancio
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
        Friend WithEvents LStrutturaBilancio As System.Windows.Forms.Label
        Friend WithEvents StrutturaBilancio As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents LPrimaDivisa As System.Windows.Forms.Label
        Friend WithEvents PrimaDivisa As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents LArrotondaPD As System.Windows.Forms.Label
        Friend WithEvents ArrotondaPD As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents LDecimaliContoPD As System.Windows.Forms.Label
        Friend WithEvents DecimaliContoPD As DorleMex.XtraEditors.SpinEdit
        Friend WithEvents LDecimaliSottocontoPD As System.Windows.Forms.Label
        Friend WithEvents DecimaliSottocontoPD As DorleMex.XtraEditors.SpinEdit
        Friend WithEvents LSecondaDivisa As System.Windows.Forms.Label
        Friend WithEvents SecondaDivisa As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents LArrotondaSD As System.Windows.Forms.Label
        Friend WithEvents ArrotondaSD As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents LDecimaliContoSD As System.Windows.Forms.Label
        Friend WithEvents DecimaliContoSD As DorleMex.XtraEditors.SpinEdit
        Friend WithEvents LDecimaliSottocontoSD As System.Windows.Forms.Label
        Friend WithEvents DecimaliSottocontoSD As DorleMex.XtraEditors.SpinEdit
        Friend WithEvents LIntercompany As System.Windows.Forms.Label
        Friend WithEvents Intercompany As DorleMex.XtraEditors.CheckEdit
        Friend WithEvents LSommaIntercompany As System.Windows.Forms.Label
        Friend WithEvents SommaIntercompany As DorleMex.XtraEditors.CheckEdit

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.LDescrizione = New System.Windows.Forms.Label
            Me.Descrizione = New DorleMex.XtraEditors.TextEdit
            Me.LStrutturaBilancio = New System.Windows.Forms.Label
            Me.StrutturaBilancio = New DorleMex.XtraEditors.LookUpEdit
            Me.LPrimaDivisa = New System.Windows.Forms.Label
            Me.PrimaDivisa = New DorleMex.XtraEditors.LookUpEdit
            Me.LArrotondaPD = New System.Windows.Forms.Label
            Me.ArrotondaPD = New DorleMex.XtraEditors.LookUpEdit
            Me.LDecimaliContoPD = New System.Windows.Forms.Label
            Me.DecimaliContoPD = New DorleMex.XtraEditors.SpinEdit
            Me.LDecimaliSottocontoPD = New System.Windows.Forms.Label
            Me.DecimaliSottocontoPD = New DorleMex.XtraEditors.SpinEdit
            Me.LSecondaDivisa = New System.Windows.Forms.Label
            Me.SecondaDivisa = New DorleMex.XtraEditors.LookUpEdit
            Me.LArrotondaSD = New System.Windows.Forms.Label
            Me.ArrotondaSD = New DorleMex.XtraEditors.LookUpEdit
            Me.LDecimaliContoSD = New System.Windows.Forms.Label
            Me.DecimaliContoSD = New DorleMex.XtraEditors.SpinEdit
            Me.LDecimaliSottocontoSD = New System.Windows.Forms.Label
            Me.DecimaliSottocontoSD = New DorleMex.XtraEditors.SpinEdit
            Me.LIntercompany = New System.Windows.Forms.Label
            Me.Intercompany = New DorleMex.XtraEditors.CheckEdit
            Me.LSommaIntercompany = New System.Windows.Forms.Label
            Me.SommaIntercompany = New DorleMex.XtraEditors.CheckEdit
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
            'LStrutturaBilancio
            '
            Me.LStrutturaBilancio.Location = New System.Drawing.Point(16, 45)
            Me.LStrutturaBilancio.Name = "LStrutturaBilancio"
            Me.LStrutturaBilancio.Size = New System.Drawing.Size(150, 16)
            Me.LStrutturaBilancio.Text = "Struttura di bilancio"
            '
            'StrutturaBilancio
            '
            Me.StrutturaBilancio.Location = New System.Drawing.Point(174, 42)
            Me.StrutturaBilancio.Name = "StrutturaBilancio"
            Me.StrutturaBilancio.Size = New System.Drawing.Size(260, 21)
            '
            'LPrimaDivisa
            '
            Me.LPrimaDivisa.Location = New System.Drawing.Point(16, 71)
            Me.LPrimaDivisa.Name = "LPrimaDivisa"
            Me.LPrimaDivisa.Size = New System.Drawing.Size(150, 16)
            Me.LPrimaDivisa.Text = "Prima divisa"
            '
            'PrimaDivisa
            '
            Me.PrimaDivisa.Location = New System.Drawing.Point(174, 68)
            Me.PrimaDivisa.Name = "PrimaDivisa"
            Me.PrimaDivisa.Size = New System.Drawing.Size(260, 21)
            '
            'LArrotondaPD
            '
            Me.LArrotondaPD.Location = New System.Drawing.Point(16, 97)
            Me.LArrotondaPD.Name = "LArrotondaPD"
            Me.LArrotondaPD.Size = New System.Drawing.Size(150, 16)
            Me.LArrotondaPD.Text = "Arrotondamento"
            '
            'ArrotondaPD
            '
            Me.ArrotondaPD.Location = New System.Drawing.Point(174, 94)
            Me.ArrotondaPD.Name = "ArrotondaPD"
            Me.ArrotondaPD.Size = New System.Drawing.Size(260, 21)
            '
            'LDecimaliContoPD
            '
            Me.LDecimaliContoPD.Location = New System.Drawing.Point(16, 123)
            Me.LDecimaliContoPD.Name = "LDecimaliContoPD"
            Me.LDecimaliContoPD.Size = New System.Drawing.Size(150, 16)
            Me.LDecimaliContoPD.Text = "Decimali conti"
            '
            'DecimaliContoPD
            '
            Me.DecimaliContoPD.Location = New System.Drawing.Point(174, 120)
            Me.DecimaliContoPD.Name = "DecimaliContoPD"
            Me.DecimaliContoPD.Size = New System.Drawing.Size(260, 21)
            '
            'LDecimaliSottocontoPD
            '
            Me.LDecimaliSottocontoPD.Location = New System.Drawing.Point(16, 149)
            Me.LDecimaliSottocontoPD.Name = "LDecimaliSottocontoPD"
            Me.LDecimaliSottocontoPD.Size = New System.Drawing.Size(150, 16)
            Me.LDecimaliSottocontoPD.Text = "Decimali sottoconti"
            '
            'DecimaliSottocontoPD
            '
            Me.DecimaliSottocontoPD.Location = New System.Drawing.Point(174, 146)
            Me.DecimaliSottocontoPD.Name = "DecimaliSottocontoPD"
            Me.DecimaliSottocontoPD.Size = New System.Drawing.Size(260, 21)
            '
            'LSecondaDivisa
            '
            Me.LSecondaDivisa.Location = New System.Drawing.Point(16, 175)
            Me.LSecondaDivisa.Name = "LSecondaDivisa"
            Me.LSecondaDivisa.Size = New System.Drawing.Size(150, 16)
            Me.LSecondaDivisa.Text = "Seconda divisa"
            '
            'SecondaDivisa
            '
            Me.SecondaDivisa.Location = New System.Drawing.Point(174, 172)
            Me.SecondaDivisa.Name = "SecondaDivisa"
            Me.SecondaDivisa.Size = New System.Drawing.Size(260, 21)
            '
            'LArrotondaSD
            '
            Me.LArrotondaSD.Location = New System.Drawing.Point(16, 201)
            Me.LArrotondaSD.Name = "LArrotondaSD"
            Me.LArrotondaSD.Size = New System.Drawing.Size(150, 16)
            Me.LArrotondaSD.Text = "Arrotondamento"
            '
            'ArrotondaSD
            '
            Me.ArrotondaSD.Location = New System.Drawing.Point(174, 198)
            Me.ArrotondaSD.Name = "ArrotondaSD"
            Me.ArrotondaSD.Size = New System.Drawing.Size(260, 21)
            '
            'LDecimaliContoSD
            '
            Me.LDecimaliContoSD.Location = New System.Drawing.Point(16, 227)
            Me.LDecimaliContoSD.Name = "LDecimaliContoSD"
            Me.LDecimaliContoSD.Size = New System.Drawing.Size(150, 16)
            Me.LDecimaliContoSD.Text = "Decimali conti"
            '
            'DecimaliContoSD
            '
            Me.DecimaliContoSD.Location = New System.Drawing.Point(174, 224)
            Me.DecimaliContoSD.Name = "DecimaliContoSD"
            Me.DecimaliContoSD.Size = New System.Drawing.Size(260, 21)
            '
            'LDecimaliSottocontoSD
            '
            Me.LDecimaliSottocontoSD.Location = New System.Drawing.Point(16, 253)
            Me.LDecimaliSottocontoSD.Name = "LDecimaliSottocontoSD"
            Me.LDecimaliSottocontoSD.Size = New System.Drawing.Size(150, 16)
            Me.LDecimaliSottocontoSD.Text = "Decimali sottoconti"
            '
            'DecimaliSottocontoSD
            '
            Me.DecimaliSottocontoSD.Location = New System.Drawing.Point(174, 250)
            Me.DecimaliSottocontoSD.Name = "DecimaliSottocontoSD"
            Me.DecimaliSottocontoSD.Size = New System.Drawing.Size(260, 21)
            '
            'LIntercompany
            '
            Me.LIntercompany.Location = New System.Drawing.Point(16, 279)
            Me.LIntercompany.Name = "LIntercompany"
            Me.LIntercompany.Size = New System.Drawing.Size(150, 16)
            Me.LIntercompany.Text = "Intercompany"
            '
            'Intercompany
            '
            Me.Intercompany.Location = New System.Drawing.Point(174, 276)
            Me.Intercompany.Name = "Intercompany"
            Me.Intercompany.Properties.Caption = ""
            Me.Intercompany.Properties.ValueChecked = "T"
            Me.Intercompany.Properties.ValueUnchecked = "F"
            Me.Intercompany.Size = New System.Drawing.Size(24, 21)
            '
            'LSommaIntercompany
            '
            Me.LSommaIntercompany.Location = New System.Drawing.Point(16, 305)
            Me.LSommaIntercompany.Name = "LSommaIntercompany"
            Me.LSommaIntercompany.Size = New System.Drawing.Size(150, 16)
            Me.LSommaIntercompany.Text = "Somma intercompany"
            '
            'SommaIntercompany
            '
            Me.SommaIntercompany.Location = New System.Drawing.Point(174, 302)
            Me.SommaIntercompany.Name = "SommaIntercompany"
            Me.SommaIntercompany.Properties.Caption = ""
            Me.SommaIntercompany.Properties.ValueChecked = "T"
            Me.SommaIntercompany.Properties.ValueUnchecked = "F"
            Me.SommaIntercompany.Size = New System.Drawing.Size(24, 21)
            '
            'ParametriBilancio
            '
            Me.DataEntryPanel.Controls.AddRange(New System.Windows.Forms.Control() {Me.LDescrizione, Me.Descrizione, Me.LStrutturaBilancio, Me.StrutturaBilancio, Me.LPrimaDivisa, Me.PrimaDivisa, Me.LArrotondaPD, Me.ArrotondaPD, Me.LDecimaliContoPD, Me.DecimaliContoPD, Me.LDecimaliSottocontoPD, Me.DecimaliSottocontoPD, Me.LSecondaDivisa, Me.SecondaDivisa, Me.LArrotondaSD, Me.ArrotondaSD, Me.LDecimaliContoSD, Me.DecimaliContoSD, Me.LDecimaliSottocontoSD, Me.DecimaliSottocontoSD, Me.LIntercompany, Me.Intercompany, Me.LSommaIntercompany, Me.SommaIntercompany})
            Me.ClientSize = New System.Drawing.Size(784, 414)
            Me.Name = "ParametriBilancio"
            Me.Text = "Parametri di Bilancio"
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
