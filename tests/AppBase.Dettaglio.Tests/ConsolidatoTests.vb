''' <summary>
''' The first-currency figures of a consolidated balance built from unrounded aggregated amounts:
''' rounded, with the income statement's rounding difference against the result of the unrounded
''' amounts posted to the aggregate's rounding rows, the result carried to equity and the balance
''' sheet evened out on the aggregate's rounding rows.
''' </summary>
<Collection("Programma")>
Public Class ConsolidatoTests
    Private ReadOnly Prg As Programma

    Public Sub New(ByVal Prg As Programma)
        Me.Prg = Prg
    End Sub

    <Fact>
    Public Sub GeneraPD_ArrotondamentiDellAggregato()
        Dim Db As String = Programma.Database(Programma.Azienda)
        Bilancio.Crea(Db, 32, TipoArrotondamento.Su_Conto, 0, "EUR")
        Dim Sql As New List(Of String)
        For Each Riga As String() In {New String() {"17", "000", "A", "0"}, New String() {"17", "001", "A", "28"}, New String() {"57", "000", "R", "0"}, New String() {"57", "001", "R", "27"}}
            Sql.Add("INSERT INTO BilanciRighe (BilancioID, Conto, Sottoconto, NaturaConto, TipoConto, Parametro, Importo, ImportoSD, Cambio, Decimali, DecimaliSD, Percentuale, Escludi, Rettifiche, Somma, CodStile, RettificaImporto, RettificaImportoSD) VALUES (32, '" &
                    Riga(0) & "', '" & Riga(1) & "', 'S', '" & Riga(2) & "', " & Riga(3) & ", 0, 0, 0, -1, -1, 0, 'F', 'F', '+', 0, 0, 0)")
            Sql.Add("INSERT INTO BilanciTraduzioni (BilancioID, Conto, SottoConto, CodTraduzione, Descrizione) VALUES (32, '" & Riga(0) & "', '" & Riga(1) & "', 1, 'Arrotondamenti aggregato')")
        Next
        Sql.Add("UPDATE BilanciFormule SET Formula = 'CONTO(''10'')+CONTO(''15'')+CONTO(''16'')+CONTO(''17'')' WHERE BilancioID = 32 AND Conto = '91'")
        Sql.Add("UPDATE BilanciFormule SET Formula = 'CONTO(''50'')+CONTO(''55'')+CONTO(''56'')+CONTO(''57'')-CONTO(''40'')-CONTO(''45'')-CONTO(''46'')' WHERE BilancioID = 32 AND (Conto = '93' OR Conto = '94')")
        ' The aggregated amounts, not rounded, and an old result on the loss line.
        For Each Importo As String() In {New String() {"10", "001", "100.40"}, New String() {"10", "002", "200.40"}, New String() {"20", "001", "180.30"}, New String() {"30", "001", "100.00"},
                                          New String() {"30", "002", "20.50"}, New String() {"30", "003", "7"}, New String() {"40", "001", "60.60"}, New String() {"50", "001", "81.20"}}
            Sql.Add("UPDATE BilanciRighe SET Importo = " & Importo(2) & " WHERE BilancioID = 32 AND Conto = '" & Importo(0) & "' AND Sottoconto = '" & Importo(1) & "'")
        Next
        Programma.Esegui(Db, Sql.ToArray)
        Dim Env As AppEnv = Prg.NuovoAppEnv(Programma.Azienda)
        Dim SottoConti As New DEBilanciSottoconti(Env.EnvConnLocal.Conn, "SottoConti", 32, 1)
        SottoConti.GetTable()
        Dim Conti As New DEBilanciConti(Env.EnvConnLocal.Conn, "Conti", 32, 1, SottoConti)
        Conti.GetTable()
        Dim Formule As New AppDBBaseClass.BilanciFormule(Env.EnvConnLocal.Conn, "BilanciFormule", 32, AppDBBaseClass.BilanciFormule.TipoFormula.Conto)
        Formule.GetTable()

        Dim Cons As New BilancioConsolidato
        Cons.AppEnv = Env
        Cons.BilancioID = 32
        Cons.CodiceTraduzione = 1
        Cons.TipoArrotondamento = TipoArrotondamento.Su_Conto
        Cons.CifreDecimaliC = 0
        Cons.CifreDecimaliSC = 0
        Cons.AzzeraImporti = False
        Cons.RigheConti = Conti
        Cons.RigheSottoConti = SottoConti
        Cons.BilanciFormule = Formule
        Cons.ParametriRigheBilancio = New ParametriRigheBilancio(Env.EnvConnLocal.Conn, "BilanciRighe_Paramatro", 32)
        Cons.TotaliBilancio = New AnalizzatoreBilancio(Env)
        Cons.GeneraPD()
        SottoConti.UpdateFieldsList("Importo")
        Conti.UpdateFieldsList("Importo")

        ' The result of the unrounded amounts is 20.60, that is 21; the rounded ones give 81 - 61 = 20.
        Assert.Equal("61.00 0.00", Bilancio.Importi(Db, 32, "40", "000"))
        Assert.Equal("1.00 0.00", Bilancio.Importi(Db, 32, "57", "001"))
        Assert.Equal("21.00 0.00", Bilancio.Importi(Db, 32, "93", "000"))
        Assert.Equal("21.00 0.00", Bilancio.Importi(Db, 32, "30", "002"))
        Assert.Equal("121.00 0.00", Bilancio.Importi(Db, 32, "30", "000"))
        ' Assets 300 against 301: the aggregate's debit rounding row of the balance sheet takes 1.
        Assert.Equal("1.00 0.00", Bilancio.Importi(Db, 32, "17", "001"))
        Assert.Equal("301.00 0.00", Bilancio.Importi(Db, 32, "91", "000"))
        Assert.Equal("301.00 0.00", Bilancio.Importi(Db, 32, "92", "000"))
    End Sub
End Class
