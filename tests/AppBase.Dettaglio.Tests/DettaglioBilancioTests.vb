''' <summary>
''' The balance detail screen, opened as the balance screen's Dettaglio button opens it: accounts
''' with their sub-accounts, and the balance check of its Quadratura button.
''' </summary>
<Collection("Programma")>
Public Class DettaglioBilancioTests
    Private ReadOnly Prg As Programma

    Public Sub New(ByVal Prg As Programma)
        Me.Prg = Prg
    End Sub

    ''' <summary>What OpenFormDettaglioBilancio of the balance screen sets before Show.</summary>
    Friend Shared Function Apri(ByVal Env As AppEnv, ByVal Main As Form, ByVal Codice As Integer) As DettaglioBilancio
        Dim Teste As New AppDBBaseClass.BilanciTeste(Env.EnvConnLocal.Conn, "BilanciTeste")
        Teste.WhereString = "Codice = " & Codice
        Teste.GetTable()
        Dim f As New DettaglioBilancio
        f.AppEnv = Env
        f.PeriodoID = Teste.Item("Periodo")
        f.BilancioID = Teste.Item("Codice")
        f.StrutturaBilancioID = Teste.Item("CodStruttura")
        f.CodiceTraduzione = Teste.Item("CodTradDef")
        f.OrigineBilancio = Teste.Item("Origine")
        f.Ambito = Teste.Item("Ambito")
        f.CodPrimaDivisa = Teste.Item("CodPrimaDivisa")
        f.TipoArrotondamentoPD = Teste.Item("ArrotondaPD")
        f.CifreDecimaliCPD = Teste.Item("DecimaliContoPD")
        f.CifreDecimaliSCPD = Teste.Item("DecimaliSottoContoPD")
        f.CodSecondaDivisa = Teste.Item("CodSecondaDivisa")
        f.TipoArrotondamentoSD = Teste.Item("ArrotondaSD")
        f.CifreDecimaliCSD = Teste.Item("DecimaliContoSD")
        f.CifreDecimaliSCSD = Teste.Item("DecimaliSottoContoSD")
        f.DivisaPercRif = Teste.Item("DivisaPercRif")
        f.DecimaliPerc = Teste.Item("DecimaliPerc")
        f.BloccaBilancio = (Teste.Item("BloccaBilancio") & "" = "T")
        f.DescBilancio = Teste.Item("DescBilancio")
        f.MdiParent = Main
        f.Show()
        Attendi()
        Return f
    End Function

    <Fact>
    Public Sub Quadratura_GeneraLaSecondaDivisaEMostraLaVerifica()
        Dim Db As String = Programma.Database(Programma.Azienda)
        Bilancio.Crea(Prg, Db, 2, TipoArrotondamento.Su_Conto, 0, "EUR")
        Dim Env As AppEnv = Prg.NuovoAppEnv(Programma.Azienda)
        GeneraBilancioTests.Genera(Env, 2)
        Dim Main As Form = FinestraPrincipale()
        Dim f As DettaglioBilancio = Apri(Env, Main, 2)

        Assert.Equal(Bilancio.Righe.GetLength(0) - 12, f.ListGrid.MasterView.RowCount)
        Dim Totali As String = ""
        QuandoAperta(Of QuadraturaLayout)(Sub(q)
                                               Totali = Membro(q, "txtTotaleAttivitàPD").Text & " " & Membro(q, "txtTotalePassivitàPD").Text & " " &
                                                        Membro(q, "txtTotaleAttivitàSD").Text & " " & CStr(Membro(q, "txtCongrSPPD").Visible)
                                           End Sub)
        Premi(f, "CmdToolBar", Membro(f, "btnQuadratura"))

        Assert.Equal("301 301 301 False", Totali)
        ' Same currency and rounding in both columns: the second one is a copy of the first.
        Assert.Equal("301.00 301.00", Bilancio.Importi(Prg, Db, 2, "91", "000"))
        f.Close()
        Main.Close()
    End Sub
End Class
