Imports StruttureRiclassificheTeste = AppBase.StruttureRiclassificheTeste
Imports ParametriBilancio = AppBase.ParametriBilancio

<Collection("Programma")>
Public Class RiclassificheTests
    Inherits Prova

    Public Sub New(ByVal Prg As Programma)
        MyBase.New(Prg)
        Programma.Esegui(Programma.Catalogo, "DELETE FROM StruttureTeste", "DELETE FROM StruttureRiclassificheTeste", "DELETE FROM ParametriBilancio", "DELETE FROM Aziende_ParametriBilancio", "DELETE FROM Aziende", _
                 "UPDATE Contatori SET Valore = 20 WHERE ID = 16", "UPDATE Contatori SET Valore = 30 WHERE ID = 3", _
                 "INSERT INTO StruttureTeste (Codice, CodStruttura, DescStruttura, TipoCE, CodTradDef, TabellaGlobale, EntitaLocale, TipoStruttura) VALUES (1, 'CIV', 'Bilancio civilistico', 0, 1, 'T', 'T', 0)", _
                 "INSERT INTO StruttureTeste (Codice, CodStruttura, DescStruttura, TipoCE, CodTradDef, TabellaGlobale, EntitaLocale, TipoStruttura) VALUES (2, 'GRP', 'Bilancio di gruppo', 0, 2, 'T', 'T', 0)", _
                 "INSERT INTO Aziende (Codice, CodAzienda, RagioneSociale, TabellaGlobale, EntitaLocale) VALUES (5, 'S1', 'Società Uno', 'T', 'T')", _
                 "INSERT INTO Aziende (Codice, CodAzienda, RagioneSociale, TabellaGlobale, EntitaLocale) VALUES (6, 'S2', 'Società Due', 'T', 'T')", _
                 "DELETE FROM Divise WHERE Codice = 'USD'", _
                 "INSERT INTO Divise (Codice, Descrizione, Simbolo, NumeroDecimali, TabellaGlobale, EntitaLocale) VALUES ('USD', 'Dollaro', '$', 2, 'T', 'T')")
    End Sub

    ''' <summary>
    ''' The reclassification structures of the menu's Riclassifiche (AppMain.F19): a new
    ''' one takes its code from the Riclassifiche counter; Regole opens its rules on the lines of
    ''' its two structures, each in its own translation.
    ''' </summary>
    <Fact>
    Public Sub StrutturaDiRiclassificaERegole()
        Principale.Comando(19)
        Dim f As StruttureRiclassificheTeste = Figlia(Of StruttureRiclassificheTeste)(Principale)

        Clicca(f, "Inserisci")
        Scrivi(f, "Descrizione", "Da civilistico a gruppo")
        Scrivi(f, "StrutturaSrc", 1)
        Scrivi(f, "StrutturaDest", 2)
        Scrivi(f, "UsaSecondaDivisa", "T")
        Clicca(f, "Conferma")
        Assert.Equal({"21 Da civilistico a gruppo 1 2 T"}, Programma.Righe(Programma.Catalogo, "SELECT Codice, Descrizione, StrutturaSrc, StrutturaDest, UsaSecondaDivisa FROM StruttureRiclassificheTeste"))

        Clicca(f, "Regole")
        Dim Regole As AppBase.Riclassifica = Figlia(Of AppBase.Riclassifica)(Principale)
        Assert.True(Regole.SoloStruttura)
        Assert.Equal({21, 1, 2, 1, 2}, {Regole.CodiceRiclassifica, Regole.CodiceOrigine, Regole.CodiceDestinazione, Regole.CodiceTraduzioneSrc, Regole.CodiceTraduzione})
        Assert.Empty(Inattesi)
        Assert.Empty(Eccezioni)
    End Sub

    ''' <summary>
    ''' The window of the menu's Parametri_Bilancio (AppMain.F3).
    ''' </summary>
    Private Function ApriParametri() As ParametriBilancio
        Principale.Comando(3)
        Return Figlia(Of ParametriBilancio)(Principale)
    End Function

    ''' <summary>
    ''' The first change of a company's balance parameters gives it a set of its own, coded from
    ''' the Parametri Bilancio counter with the defaults of the set, and makes it the company's
    ''' default set for new balances; a later change writes the same set.
    ''' </summary>
    <Fact>
    Public Sub ParametriDiBilancioDiUnaSocieta()
        Dim f As ParametriBilancio = ApriParametri()
        ' The companies are listed by name.
        Assert.Equal(2, f.ListGrid.GridView2.RowCount)
        f.ListGrid.GridView2.FocusedRowHandle = 1
        Application.DoEvents()
        Clicca(f, "Modifica")
        Scrivi(f, "StrutturaBilancio", 1)
        Scrivi(f, "PrimaDivisa", "EUR")
        Scrivi(f, "SecondaDivisa", "USD")
        Scrivi(f, "DecimaliContoPD", 2)
        Clicca(f, "Conferma")
        Assert.Equal({"31 5 Società Uno 1 EUR 1 2 0 USD 1 0 0 F F T"}, Programma.Righe(Programma.Catalogo, "SELECT Codice, AziendaID, Descrizione, StrutturaBilancio, PrimaDivisa, ArrotondaPD, DecimaliContoPD, DecimaliSottocontoPD, SecondaDivisa, ArrotondaSD, DecimaliContoSD, DecimaliSottocontoSD, Intercompany, SommaIntercompany, TabellaGlobale FROM ParametriBilancio"))
        Assert.Equal({"5 31 T"}, Programma.Righe(Programma.Catalogo, "SELECT AziendaID, ParametroID, Predefinito FROM Aziende_ParametriBilancio"))

        Clicca(f, "Modifica")
        Scrivi(f, "ArrotondaPD", CShort(TipoArrotondamento.Su_Sottoconto))
        Clicca(f, "Conferma")
        Assert.Equal({"31 3"}, Programma.Righe(Programma.Catalogo, "SELECT Codice, ArrotondaPD FROM ParametriBilancio"))
        Assert.Equal({"1"}, Programma.Righe(Programma.Catalogo, "SELECT COUNT(*) FROM Aziende_ParametriBilancio"))
        Assert.Empty(Inattesi)
        Assert.Empty(Eccezioni)
    End Sub

    ''' <summary>
    ''' A set without the structure or a currency, or with more than five decimals, is refused
    ''' with its message and nothing is written.
    ''' </summary>
    <Fact>
    Public Sub ParametriNonValidiRifiutati()
        Dim f As ParametriBilancio = ApriParametri()
        f.ListGrid.GridView2.FocusedRowHandle = 0
        Application.DoEvents()
        Dim Testi As New List(Of String)
        Clicca(f, "Modifica")
        Scrivi(f, "StrutturaBilancio", 2)
        Scrivi(f, "PrimaDivisa", "EUR")
        RispondiInOrdine(Testi, DialogResult.OK, DialogResult.OK)
        Clicca(f, "Conferma")
        Scrivi(f, "SecondaDivisa", "EUR")
        Scrivi(f, "DecimaliSottocontoSD", 6)
        Clicca(f, "Conferma")
        Attendi(300)
        Assert.Equal({"La struttura di bilancio e le due divise sono obbligatorie.", "Il numero di decimali deve essere compreso tra 0 e 5."}, Testi.ToArray)
        Assert.Equal({"0"}, Programma.Righe(Programma.Catalogo, "SELECT COUNT(*) FROM ParametriBilancio"))
        Clicca(f, "Annulla")
        Assert.Empty(Eccezioni)
    End Sub
End Class
