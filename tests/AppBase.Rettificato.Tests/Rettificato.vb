''' <summary>
''' The Bilancio Rettificato screen as the main window's F26 opens it, on a company balance whose
''' figures the balance screen has generated and that has one enabled adjustment of the adjusted
''' balance's group.
''' </summary>
Friend Module Rettificato

    ''' <summary>What F26 of the main window does.</summary>
    Public Function Apri(ByVal Env As AppEnv, ByVal Main As Form) As GestioneRettificato
        Env.ApplContainer = Main
        Dim f As New GestioneRettificato(Env.EnvLanguage)
        f.MdiParent = Env.ApplContainer
        f.AppEnv = Env
        f.Show()
        Attendi()
        Return f
    End Function

    ''' <summary>
    ''' Balance Codice with its figures generated as the balance screen's Genera button does, and
    ''' adjustment 1 (type 0, enabled): 10 on the receivables 10/001 against the payables 20/001.
    ''' </summary>
    Public Sub Crea(ByVal Prg As Programma, ByVal Db As String, ByVal Codice As Integer)
        Bilancio.Crea(Prg, Db, Codice, TipoArrotondamento.Su_Conto, 2, "EUR")
        Dim Env As AppEnv = Prg.NuovoAppEnv(Programma.Azienda)
        Dim Teste As New AppDBBaseClass.BilanciTeste(Env.EnvConnLocal.Conn, "BilanciTeste")
        Teste.WhereString = "Codice = " & Codice
        Teste.GetTable()
        Dim BilSocieta As New BilancioSocietà
        BilSocieta.AppEnv = Env
        BilSocieta.BilancioID = Codice
        BilSocieta.CodiceTraduzione = Teste.Item("CodTradDef")
        BilSocieta.TipoArrotondamento = Teste.Item("ArrotondaPD")
        BilSocieta.CifreDecimaliC = Teste.Item("DecimaliContoPD")
        BilSocieta.CifreDecimaliSC = Teste.Item("DecimaliSottocontoPD")
        BilSocieta.GeneraPD()
        Dim C As String = Codice.ToString
        Prg.Esegui(Db, "DELETE FROM BilanciRigheRettificate WHERE BilancioID = " & C,
                   "INSERT INTO RettificheTeste (BilancioID, Numero, Tipo, Descrizione, Abilita, TotaleDare, TotaleAvere, EffettoSuPN, EffettoSuU) VALUES (" & C & ", 1, 0, 'Fattura da ricevere', 'T', 10, 10, 0, 0)",
                   "INSERT INTO RettificheRighe (BilancioID, Numero, Codice, Conto, Sottoconto, TipoConto, Dare, Avere) VALUES (" & C & ", 1, " & C & "01, '10', '001', 'A', 10, 0)",
                   "INSERT INTO RettificheRighe (BilancioID, Numero, Codice, Conto, Sottoconto, TipoConto, Dare, Avere) VALUES (" & C & ", 1, " & C & "02, '20', '001', 'P', 0, 10)")
    End Sub
End Module
