''' <summary>
''' The intercompany entries of a sub-account: the part of its amount due to or from another
''' company of the group, never more than the sub-account itself.
''' </summary>
<Collection("Programma")>
Public Class IntercompanyTests
    Private ReadOnly Prg As Programma

    Public Sub New(ByVal Prg As Programma)
        Me.Prg = Prg
    End Sub

    ''' <summary>What the detail screen's Intercompany button sets before Show, on sub-account 10 001.</summary>
    Private Function Apri(ByVal Env As AppEnv, ByVal Main As Form, ByVal Codice As Integer) As Intercompany
        Dim f As New Intercompany
        f.AppEnv = Env
        f.BilancioID = Codice
        f.Conto = "10"
        f.SottoConto = "001"
        f.TipoConto = "A"
        f.Escludi = "F"c
        f.TotaleConto = 100
        f.TipoIntercompany = 0
        f.BloccaBilancio = False
        f.MdiParent = Main
        f.Show()
        Attendi()
        Return f
    End Function

    <Fact>
    Public Sub PostaVersoAltraSocieta_NonOltreIlSottoconto()
        Dim Db As String = Programma.Database(Programma.Azienda)
        Bilancio.Crea(Db, 5, TipoArrotondamento.Su_Conto, 0, "EUR")
        Dim Env As AppEnv = Prg.NuovoAppEnv(Programma.Azienda)
        Dim Main As Form = FinestraPrincipale()
        Dim f As Intercompany = Apri(Env, Main, 5)

        Premi(f, "CmdToolBar", Membro(f, "Inserisci"))
        Scrivi(Membro(f, "LookUpAziende"), Programma.AltraAzienda)
        Scrivi(Membro(f, "txtImporto"), 40D)
        Premi(f, "ConfToolBar", Membro(f, "Conferma"))
        Assert.Equal({"10 001 A 771 772 0 40.00 F"}, Programma.Righe(Db, "SELECT Conto, Sottoconto, TipoConto, AziendaSrcID, AziendaDestID, TipoIntercompany, CAST(Importo AS DECIMAL(19,2)), DiArea FROM Intercompany WHERE BilancioID = 5"))

        ' 150 of the 100 of the sub-account: the save is refused and the form stays in edit mode.
        Premi(f, "CmdToolBar", Membro(f, "Modifica"))
        Scrivi(Membro(f, "txtImporto"), 150D)
        Dim Messaggio As Text.StringBuilder = RispondiAlMessaggio(DialogResult.OK)
        Premi(f, "ConfToolBar", Membro(f, "Conferma"))
        Assert.Contains("supera", Messaggio.ToString)
        Assert.True(CType(Membro(f, "ConfToolBar"), ToolBar).Visible)
        Premi(f, "ConfToolBar", Membro(f, "Annulla"))
        Assert.Equal({"40.00"}, Programma.Righe(Db, "SELECT CAST(Importo AS DECIMAL(19,2)) FROM Intercompany WHERE BilancioID = 5"))
        f.Close()
        Main.Close()
    End Sub
End Class
