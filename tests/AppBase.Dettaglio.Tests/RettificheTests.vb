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
        Dim f As New Rettifiche(Env.EnvLanguage)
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
        Bilancio.Crea(Db, 4, TipoArrotondamento.Su_Conto, 0, "EUR")
        Dim Env As AppEnv = Prg.NuovoAppEnv(Programma.Azienda)
        Dim Main As Form = FinestraPrincipale()
        Dim f As Rettifiche = Apri(Env, Main, 4, DERettificheTeste.GruppiRettifiche.Società)

        ' The header: number and type are proposed, the user writes the description.
        Premi(f, "CmdToolBar", Membro(f, "Inserisci"))
        Scrivi(Membro(f, "txtDescrizione"), "Storno crediti")
        Premi(f, "ConfToolBar", Membro(f, "Conferma"))
        Assert.Equal({"4 1 0 Storno crediti T"}, Programma.Righe(Db, "SELECT BilancioID, Numero, Tipo, Descrizione, Abilita FROM RettificheTeste WHERE BilancioID = 4"))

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
                     Programma.Righe(Db, "SELECT Conto, Sottoconto, TipoConto, CAST(Dare AS DECIMAL(19,2)), CAST(Avere AS DECIMAL(19,2)) FROM RettificheRighe WHERE BilancioID = 4 AND Numero = 1 ORDER BY Codice"))

        ' A row added on a row focused in the rows list: once confirmed the list shows it focused.
        f.ListGrid.MasterView.SetMasterRowExpanded(0, True)
        Dim Vista As DevExpress.XtraGrid.Views.Grid.GridView = f.ListGrid.MasterView.GetDetailView(0, 0)
        Vista.FocusedRowHandle = 0
        Focus(f.ListGrid, 1)
        Premi(f, "CmdToolBar", Membro(f, "Inserisci"))
        ScegliSottoconto(0, 1)
        Premi(f, "ConfToolBar", Membro(f, "btnRettifiche"))
        Premi(f, "ConfToolBar", Membro(f, "Conferma"))
        Assert.Equal("10 002", Vista.GetRowCellValue(Vista.FocusedRowHandle, "Conto") & " " & Vista.GetRowCellValue(Vista.FocusedRowHandle, "Sottoconto"))
        f.Close()
        Main.Close()
    End Sub

    ''' <summary>
    ''' The account picker of a balance, limited to two parameters, lists the balance's accounts that carry them,
    ''' not an account whose sub-account carries one in another balance.
    ''' </summary>
    <Fact>
    Public Sub SelezionaConto_ContiDelBilancioConIParametri()
        Bilancio.Crea(Programma.Database(Programma.Azienda), 14, TipoArrotondamento.Su_Conto, 0, "EUR")
        Programma.Esegui(Programma.Database(Programma.Azienda), "DELETE FROM BilanciRighe WHERE BilancioID = 13", "INSERT INTO BilanciRighe (BilancioID, Conto, Sottoconto, Parametro) VALUES (13, '10', '001', 19)")
        Using s As New SelezionaConto
            s.AppEnv = Prg.NuovoAppEnv(Programma.Azienda)
            s.BilancioID = 14
            s.CodiceTraduzione = 1
            s.SwitchParametro = "19,20"
            s.Show()
            Attendi()
            Assert.Equal({"15 000", "25 000"}, CType(Membro(s, "RigheConti"), DESelezionaConto).GetDataTable.Rows.Cast(Of DataRow).Select(Function(r) r("Conto") & " " & r("Sottoconto")).ToArray)
        End Using
    End Sub

    ''' <summary>
    ''' An adjustment copied from a balance of another company: the balance is picked among the
    ''' companies' balances, the adjustment among that balance's ones, and it comes in under a new
    ''' number with its rows.
    ''' </summary>
    <Fact>
    Public Sub CopiaDaAltroBilancio_TestataERigheConNuovoNumero()
        Dim Db As String = Programma.Database(Programma.Azienda)
        Dim Altro As String = Programma.Database(Programma.AltraAzienda)
        Bilancio.Crea(Altro, 24, TipoArrotondamento.Su_Conto, 0, "EUR")
        Programma.Esegui(Altro, "INSERT INTO RettificheTeste (BilancioID, Numero, Tipo, Descrizione, TotaleDare, TotaleAvere, EffettoSuPN, EffettoSuU, EffettoSuPNTotale, EffettoSuUTotale, Abilita) VALUES (24, 1, 3, 'Riclassifica crediti', 30, 30, 0, 0, 0, 0, 'T')",
                   "INSERT INTO RettificheRighe (Codice, BilancioID, Numero, Conto, Sottoconto, TipoConto, Dare, Avere, Escludi) VALUES (9001, 24, 1, '10', '001', 'A', 30, 0, 'F')",
                   "INSERT INTO RettificheRighe (Codice, BilancioID, Numero, Conto, Sottoconto, TipoConto, Dare, Avere, Escludi) VALUES (9002, 24, 1, '10', '002', 'A', 0, 30, 'F')")
        Bilancio.Crea(Db, 25, TipoArrotondamento.Su_Conto, 0, "EUR")
        Programma.Esegui(Db, "INSERT INTO RettificheTeste (BilancioID, Numero, Tipo, Descrizione, Abilita) VALUES (25, 1, 0, 'Giro scorte', 'T')")
        Dim Env As AppEnv = Prg.NuovoAppEnv(Programma.Azienda)
        Dim Main As Form = FinestraPrincipale()
        Dim f As Rettifiche = Apri(Env, Main, 25, DERettificheTeste.GruppiRettifiche.Società)

        QuandoAperta(Of SelezionaBilancio)(Sub(b)
                                                Dim Griglia As AppComponents.AppGrid = Membro(b, "AppGrid1")
                                                Dim Aziende As DevExpress.XtraGrid.Views.Grid.GridView = Griglia.MasterView
                                                Aziende.SetMasterRowExpanded(1, True)
                                                Attendi()
                                                Dim Periodi As DevExpress.XtraGrid.Views.Grid.GridView = Griglia.ChildView("AziendePeriodi")
                                                Periodi.SetMasterRowExpanded(0, True)
                                                Attendi()
                                                Dim Bilanci As DevExpress.XtraGrid.Views.Grid.GridView = Griglia.ChildView("PeriodiBilanci")
                                                For Riga As Integer = 0 To Bilanci.RowCount - 1
                                                    If Bilanci.GetRowCellValue(Riga, Bilanci.Columns("DescBilancio")) = "Bilancio 24" Then Bilanci.FocusedRowHandle = Riga
                                                Next
                                                QuandoAperta(Of SelezionaRettifiche)(Sub(r)
                                                                                         r.ListGrid.MasterView.SetRowCellValue(0, r.ListGrid.MasterView.Columns("Selezione"), True)
                                                                                         Premi(r, "CmdToolBar", Membro(r, "btnConferma"))
                                                                                     End Sub)
                                                Focus(Griglia, 2)
                                                DoppioClic(Griglia, 2)
                                            End Sub)
        Clicca(Membro(f, "MenuItem2"))

        Assert.Equal({"1 0 Giro scorte", "2 3 Riclassifica crediti"}, Programma.Righe(Db, "SELECT Numero, Tipo, Descrizione FROM RettificheTeste WHERE BilancioID = 25 ORDER BY Numero"))
        Assert.Equal({"2 10 001 30.00 0.00", "2 10 002 0.00 30.00"},
                     Programma.Righe(Db, "SELECT Numero, Conto, Sottoconto, CAST(Dare AS DECIMAL(19,2)), CAST(Avere AS DECIMAL(19,2)) FROM RettificheRighe WHERE BilancioID = 25 ORDER BY Codice"))
        f.Close()
        Main.Close()
    End Sub

    ''' <summary>
    ''' The choice of the adjustments that make up the adjusted balance: a cleared Abilita is saved
    ''' and the adjusted balance is asked for; leaving without saving asks for nothing.
    ''' </summary>
    <Fact>
    Public Sub ScelteRettificheDelRettificato_SalvaEChiedeLaGenerazione()
        Dim Db As String = Programma.Database(Programma.Azienda)
        Bilancio.Crea(Db, 26, TipoArrotondamento.Su_Conto, 0, "EUR")
        Programma.Esegui(Db, "INSERT INTO RettificheTeste (BilancioID, Numero, Tipo, Descrizione, Abilita) VALUES (26, 1, 0, 'Giro scorte', 'T')",
                   "INSERT INTO RettificheTeste (BilancioID, Numero, Tipo, Descrizione, Abilita) VALUES (26, 2, 1, 'Rettifica fondi', 'T')")
        Dim Env As AppEnv = Prg.NuovoAppEnv(Programma.Azienda)
        Dim Richieste As New List(Of Boolean)

        For Each Comando As String In New String() {"Conferma", "Annulla"}
            Dim s As New SelezionaRettifiche
            AddHandler s.GeneraRettificato, Sub(Valore As Boolean) Richieste.Add(Valore)
            s.AppEnv = Env
            s.Conn = Env.EnvConnLocal.Conn
            s.BilancioID = 26
            s.GruppoRettifiche = DERettificheTeste.GruppiRettifiche.Genera_RettificatoSocietà
            s.TipoSelezione = 0
            QuandoAperta(Of SelezionaRettifiche)(Sub(f)
                                                     ' The adjustments are grouped by type: the first one is under the first group.
                                                     f.ListGrid.MasterView.ExpandAllGroups()
                                                     ClicCella(f.ListGrid, 0, 1, "Abilita")
                                                     Premi(f, "ConfToolBar", Membro(f, Comando))
                                                 End Sub)
            s.ShowDialog()
        Next

        Assert.Equal({True, False}, Richieste)
        Assert.Equal({"1 F", "2 T"}, Programma.Righe(Db, "SELECT Numero, Abilita FROM RettificheTeste WHERE BilancioID = 26 ORDER BY Numero"))
    End Sub
End Class
