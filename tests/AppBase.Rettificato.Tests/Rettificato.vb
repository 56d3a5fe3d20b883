''' <summary>
''' The Bilancio Rettificato screen as the main window's F26 opens it, on a company balance whose
''' figures the balance screen has generated and that has one enabled adjustment of the adjusted
''' balance's group.
''' </summary>
Friend Module Rettificato

    ''' <summary>What F26 of the main window does.</summary>
    Public Function Apri(ByVal Env As AppEnv, ByVal Main As Form, ByVal Codice As Integer) As GestioneRettificato
        Env.ApplContainer = Main
        Dim f As New GestioneRettificato(Env.EnvLanguage)
        f.MdiParent = Env.ApplContainer
        f.AppEnv = Env
        f.Show()
        Attendi()
        ' The balance Codice is chosen in the list, as a user clicks its row.
        Dim Vista As DevExpress.XtraGrid.Views.Grid.GridView = f.ListGrid.GridView2
        For i As Integer = 0 To Vista.RowCount - 1
            If CInt(Vista.GetDataRow(i)("Codice")) = Codice Then Vista.FocusedRowHandle = i
        Next
        Attendi()
        Return f
    End Function

    ''' <summary>
    ''' Genera as a user runs it: the adjustments are confirmed as listed, the detail that opens is closed.
    ''' </summary>
    Public Sub Genera(ByVal f As GestioneRettificato)
        QuandoAperta(Of SelezionaRettifiche)(Sub(s) Premi(s, "ConfToolBar", CType(Membro(s, "ConfToolBar"), ToolBar).Buttons(0)))
        QuandoAperta(Of DettaglioRettificato)(Sub(d) d.Close())
        Premi(f, "CmdToolBar", Membro(f, "btnGenera"))
    End Sub

    ''' <summary>
    ''' Balance Codice with its figures generated as the balance screen's Genera button does, and
    ''' adjustment 1 (type 0, enabled): 10 on the receivables 10/001 against the payables 20/001.
    ''' </summary>
    Public Sub Crea(ByVal Prg As Programma, ByVal Db As String, ByVal Codice As Integer, Optional ByVal Azienda As Integer = Programma.Azienda)
        Bilancio.Crea(Db, Codice, TipoArrotondamento.Su_Conto, 2, "EUR")
        Dim Env As AppEnv = Prg.NuovoAppEnv(Azienda)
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
        ' PerConsolidare "F" as the balance screen gives a new balance.
        Programma.Esegui(Db, "UPDATE BilanciTeste SET PerConsolidare = 'F', Predefinito = 'T' WHERE Codice = " & C,
                   "DELETE FROM BilanciRigheRettificate WHERE BilancioID = " & C,
                   "INSERT INTO RettificheTeste (BilancioID, Numero, Tipo, Descrizione, Abilita, TotaleDare, TotaleAvere, EffettoSuPN, EffettoSuU) VALUES (" & C & ", 1, 0, 'Fattura da ricevere', 'T', 10, 10, 0, 0)",
                   "INSERT INTO RettificheRighe (BilancioID, Numero, Codice, Conto, Sottoconto, TipoConto, Dare, Avere) VALUES (" & C & ", 1, " & C & "01, '10', '001', 'A', 10, 0)",
                   "INSERT INTO RettificheRighe (BilancioID, Numero, Codice, Conto, Sottoconto, TipoConto, Dare, Avere) VALUES (" & C & ", 1, " & C & "02, '20', '001', 'P', 0, 10)")
    End Sub
End Module
