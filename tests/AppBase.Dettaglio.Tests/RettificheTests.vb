''' <summary>
''' Adjustment entries of a balance, on the screen the balance screen's Rettifiche button opens for
''' a group: a header and its account rows, picked from the balance's accounts.
''' </summary>
<Collection("Programma")>
Public Class RettificheTests
    Private ReadOnly Prg As Programma

    Public Sub New(ByVal Prg As Programma)
        Me.Prg = Prg
    End Sub

    ''' <summary>What OpenFormRettifiche of the balance screen sets before Show.</summary>
    Friend Shared Function Apri(ByVal Env As AppEnv, ByVal Main As Form, ByVal Codice As Integer, ByVal Gruppo As DERettificheTeste.GruppiRettifiche) As Rettifiche
        Dim f As New Rettifiche
        f.AppEnv = Env
        f.BilancioID = Codice
        f.CodiceStruttura = 1
        f.CodiceTraduzione = 1
        f.GruppoRettifiche = Gruppo
        f.BloccaBilancio = False
        f.MdiParent = Main
        f.Show()
        Attendi()
        Return f
    End Function

    ''' <summary>Picks a sub-account in the account picker the screen opens.</summary>
    Friend Shared Sub ScegliSottoconto(ByVal Conto As Integer, ByVal Sottoconto As Integer)
        QuandoAperta(Of SelezionaConto)(Sub(s)
                                            s.ListGrid.MasterView.FocusedRowHandle = Conto
                                            s.ListGrid.MasterView.SetMasterRowExpanded(Conto, True)
                                            Attendi()
                                            s.ListGrid.ChildView("Conti_Sottoconti").FocusedRowHandle = Sottoconto
                                            Focus(s.ListGrid, 1)
                                            DoppioClic(s.ListGrid, 1)
                                        End Sub)
    End Sub

    <Fact>
    Public Sub NuovaRettifica_TestataERigheSalvate()
        Dim Db As String = Programma.Database(Programma.Azienda)
        Bilancio.Crea(Prg, Db, 4, TipoArrotondamento.Su_Conto, 0, "EUR")
        Dim Env As AppEnv = Prg.NuovoAppEnv(Programma.Azienda)
        Dim Main As Form = FinestraPrincipale()
        Dim f As Rettifiche = Apri(Env, Main, 4, DERettificheTeste.GruppiRettifiche.Società)

        ' The header: number and type are proposed, the user writes the description.
        Premi(f, "CmdToolBar", Membro(f, "Inserisci"))
        Scrivi(Membro(f, "txtDescrizione"), "Storno crediti")
        Premi(f, "ConfToolBar", Membro(f, "Conferma"))
        Assert.Equal({"4 1 0 Storno crediti T"}, Prg.Righe(Db, "SELECT BilancioID, Numero, Tipo, Descrizione, Abilita FROM RettificheTeste WHERE BilancioID = 4"))

        ' Two rows in it: the insert on the header asks whether rows are meant, then the rows come
        ' from the account picker and take their amounts in the grid.
        RispondiAlMessaggio(DialogResult.Yes)
        Premi(f, "CmdToolBar", Membro(f, "Inserisci"))
        ScegliSottoconto(0, 0)
        Premi(f, "ConfToolBar", Membro(f, "btnRettifiche"))
        ScegliSottoconto(3, 0)
        Premi(f, "ConfToolBar", Membro(f, "btnRettifiche"))
        Dim Righe As DataTable = CType(Membro(f, "RettificheRighe"), DERettificheRighe).GetDataTable
        Assert.Equal(2, Righe.Rows.Count)
        Righe.Rows(0)("Dare") = 50
        Righe.Rows(1)("Avere") = 50
        Premi(f, "ConfToolBar", Membro(f, "Conferma"))

        Assert.Equal({"10 001 A 50.00 0.00", "20 001 P 0.00 50.00"},
                     Prg.Righe(Db, "SELECT Conto, Sottoconto, TipoConto, CAST(Dare AS DECIMAL(19,2)), CAST(Avere AS DECIMAL(19,2)) FROM RettificheRighe WHERE BilancioID = 4 AND Numero = 1 ORDER BY Codice"))
        f.Close()
        Main.Close()
    End Sub
End Class
