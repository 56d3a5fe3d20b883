''' <summary>
''' Generation of a company balance's figures, as the Genera button of the balance screen runs it:
''' the transcoded source figures onto the sub-accounts, the rounding with the balance's criterion,
''' the totals by formula.
''' </summary>
<Collection("Programma")>
Public Class GeneraBilancioTests
    Private ReadOnly Prg As Programma

    Public Sub New(ByVal Prg As Programma)
        Me.Prg = Prg
    End Sub

    ''' <summary>What the balance screen's Genera button does for a balance of origin 0.</summary>
    Friend Shared Sub Genera(ByVal Env As AppEnv, ByVal Codice As Integer)
        Dim Teste As New AppDBBaseClass.BilanciTeste(Env.EnvConnLocal.Conn, "BilanciTeste")
        Teste.WhereString = "Codice = " & Codice
        Teste.GetTable()
        Dim BilSocieta As New BilancioSocietà
        BilSocieta.AppEnv = Env
        BilSocieta.BilancioID = Teste.Item("Codice")
        BilSocieta.CodiceTraduzione = Teste.Item("CodTradDef")
        BilSocieta.TipoArrotondamento = Teste.Item("ArrotondaPD")
        BilSocieta.CifreDecimaliC = Teste.Item("DecimaliContoPD")
        BilSocieta.CifreDecimaliSC = Teste.Item("DecimaliSottocontoPD")
        BilSocieta.AzzeraImporti = False
        BilSocieta.PrelevaIntercompany = IIf(Teste.Item("Intercompany") & "" = "T", True, False)
        BilSocieta.SommaIntercompany = IIf(Teste.Item("SommaIntercompany") & "" = "T", True, False)
        BilSocieta.GeneraPD()
    End Sub

    <Fact>
    Public Sub GeneraPD_ArrotondaSulContoEPareggiaLoStatoPatrimoniale()
        Dim Db As String = Programma.Database(Programma.Azienda)
        Bilancio.Crea(Db, 1, TipoArrotondamento.Su_Conto, 0, "EUR")
        Dim Env As AppEnv = Prg.NuovoAppEnv(Programma.Azienda)

        Genera(Env, 1)

        ' Sub-accounts rounded to units (half up), accounts as the signed sum of their sub-accounts.
        Assert.Equal("100.00 0.00", Bilancio.Importi(Db, 1, "10", "001"))
        Assert.Equal("300.00 0.00", Bilancio.Importi(Db, 1, "10", "000"))
        Assert.Equal("21.00 0.00", Bilancio.Importi(Db, 1, "30", "002"))
        ' Assets 300 against liabilities 301: the difference of the roundings goes to the debit
        ' rounding row of the balance sheet, the one of the income statement (a result 1 too high)
        ' to its debit (cost) row.
        Assert.Equal("1.00 0.00", Bilancio.Importi(Db, 1, "15", "001"))
        Assert.Equal("1.00 0.00", Bilancio.Importi(Db, 1, "45", "001"))
        Assert.Equal("301.00 0.00", Bilancio.Importi(Db, 1, "91", "000"))
        Assert.Equal("301.00 0.00", Bilancio.Importi(Db, 1, "92", "000"))
        Assert.Equal("20.00 0.00", Bilancio.Importi(Db, 1, "93", "000"))
    End Sub

    ''' <summary>
    ''' Figures transcoded with another company of the group become intercompany entries of the
    ''' sub-account, taken out of it unless the balance adds them up; a new generation replaces them.
    ''' </summary>
    <Fact>
    Public Sub GeneraPD_PosteIntercompanyDallaTrascodifica()
        Dim Db As String = Programma.Database(Programma.Azienda)
        Dim Env As AppEnv = Prg.NuovoAppEnv(Programma.Azienda)
        For Each Somma As String In New String() {"F", "T"}
            Bilancio.Crea(Db, 9, TipoArrotondamento.Su_Conto, 0, "EUR")
            Programma.Esegui(Db, "UPDATE BilanciTeste SET Intercompany = 'T', SommaIntercompany = '" & Somma & "' WHERE Codice = 9",
                       "UPDATE Trascodifica SET CodSocietaPoste = 772 WHERE CodiceBilancio = 9 AND ContoDatiBil = 'C101'")
            Genera(Env, 9)
            Genera(Env, 9)

            Assert.Equal({"10 001 771 772 0 100.40 1"}, Programma.Righe(Db, "SELECT Conto, Sottoconto, AziendaSrcID, AziendaDestID, TipoIntercompany, CAST(Importo AS DECIMAL(19,2)), Origine FROM Intercompany WHERE BilancioID = 9"))
            Assert.Equal(IIf(Somma = "T", "100.00 0.00", "0.00 0.00"), Bilancio.Importi(Db, 9, "10", "001"))
        Next
    End Sub

    ''' <summary>A mapping deleted and not yet saved is left out of the totals by sub-account.</summary>
    <Fact>
    Public Sub CalcolaTotali_TrascodificaEliminataNonSalvata()
        Dim Db As String = Programma.Database(Programma.Azienda)
        Bilancio.Crea(Db, 9, TipoArrotondamento.Su_Conto, 0, "EUR")
        Dim Env As AppEnv = Prg.NuovoAppEnv(Programma.Azienda)
        Dim Trascodifica As New TrascodificaValorizzata(Env.EnvConnLocal.Conn, "Trascodifica", 9)
        Trascodifica.GetTable()
        Trascodifica.SelectRow("ContoDatiBil = 'C102'")(0).Delete()

        Dim Totali As DataTable = Trascodifica.CalcolaTotali(Env.EnvConnGlobal.Conn)
        Assert.Equal({"10 001 100.40", "20 001 180.30", "30 001 100.00", "30 002 20.50", "40 001 60.25", "50 001 80.75"}, _
                     Array.ConvertAll(Totali.Select(), Function(r) r("Conto") & " " & r("SottoConto") & " " & CDec(r("Importo")).ToString("0.00", Globalization.CultureInfo.InvariantCulture)))
    End Sub

    ''' <summary>An entry of another origin for the same companies stays as it was entered, however often the figures are generated.</summary>
    <Fact>
    Public Sub GeneraPD_PosteIntercompany_VoceDiAltraOrigineResta()
        Dim Db As String = Programma.Database(Programma.Azienda)
        Dim Env As AppEnv = Prg.NuovoAppEnv(Programma.Azienda)
        Bilancio.Crea(Db, 9, TipoArrotondamento.Su_Conto, 0, "EUR")
        Programma.Esegui(Db, "UPDATE BilanciTeste SET Intercompany = 'T' WHERE Codice = 9",
                   "UPDATE Trascodifica SET CodSocietaPoste = 772 WHERE CodiceBilancio = 9 AND ContoDatiBil = 'C101'",
                   "INSERT INTO Intercompany (BilancioID, Conto, Sottoconto, AziendaSrcID, AziendaDestID, TipoIntercompany, Origine, Importo) VALUES (9, '10', '001', 771, 772, 0, 0, 40)")
        Genera(Env, 9)
        Genera(Env, 9)

        Assert.Equal({"40.00 0"}, Programma.Righe(Db, "SELECT CAST(Importo AS DECIMAL(19,2)), Origine FROM Intercompany WHERE BilancioID = 9"))
    End Sub
End Class
