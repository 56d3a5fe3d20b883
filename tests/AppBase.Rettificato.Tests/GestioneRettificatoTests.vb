''' <summary>
''' The jobs of the Bilancio Rettificato screen: generation of the adjusted balance with the choice
''' of the adjustments, its detail, its deletion.
''' </summary>
<Collection("Programma")>
Public Class GestioneRettificatoTests
    Private ReadOnly Prg As Programma

    Public Sub New(ByVal Prg As Programma)
        Me.Prg = Prg
    End Sub

    <Fact>
    Public Sub Genera_ApplicaLeRettificheScelteEApreIlDettaglio()
        Dim Db As String = Programma.Database(Programma.Azienda)
        Rettificato.Crea(Prg, Db, 11)
        Dim Env As AppEnv = Prg.NuovoAppEnv(Programma.Azienda)
        Dim Main As Form = FinestraPrincipale()
        Dim f As GestioneRettificato = Rettificato.Apri(Env, Main)

        Dim Righe As Integer = -1
        QuandoAperta(Of SelezionaRettifiche)(Sub(s) Premi(s, "ConfToolBar", CType(Membro(s, "ConfToolBar"), ToolBar).Buttons(0)))
        QuandoAperta(Of DettaglioRettificato)(Sub(d)
                                                   Righe = d.ListGrid.MasterView.RowCount
                                                   d.Close()
                                               End Sub)
        Premi(f, "CmdToolBar", Membro(f, "btnGenera"))

        Assert.Equal(Bilancio.Conti, Righe)
        Assert.Equal({"110.40", "190.30"}, Prg.Righe(Db, "SELECT CAST(Importo AS DECIMAL(19,2)) FROM BilanciRigheRettificate WHERE BilancioID = 11 AND Conto IN ('10', '20') AND Sottoconto = '001' ORDER BY Conto"))
        f.Close()
        Main.Close()
    End Sub
End Class
