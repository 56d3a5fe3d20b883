Imports XBRLTassonomieTeste = AppBase.XBRLTassonomieTeste
Imports XBRLTassonomieDatiAnagrafici = AppBase.XBRLTassonomieDatiAnagrafici
Imports TassonomieDatiAnagraficiAziende = AppBase.TassonomieDatiAnagraficiAziende

<Collection("Programma")>
Public Class TassonomieTests
    Inherits Prova

    Public Sub New(ByVal Prg As Programma)
        MyBase.New(Prg)
        ' Two taxonomies of master data: the current one and an older one whose line codes have no
        ' prefix, with the values of one company.
        Programma.Esegui(Programma.Catalogo, "DELETE FROM XBRLTassonomieTeste", "DELETE FROM XBRLTassonomieRighe", "DELETE FROM XBRLTassonomieRigheTrad", "DELETE FROM XBRLTassonomieDatiAnagrafici", "DELETE FROM Aziende", _
                 "INSERT INTO Aziende (Codice, CodAzienda, RagioneSociale, TabellaGlobale, EntitaLocale) VALUES (5, 'S1', 'Società Uno', 'T', 'T')", _
                 "INSERT INTO Aziende (Codice, CodAzienda, RagioneSociale, TabellaGlobale, EntitaLocale) VALUES (6, 'S2', 'Società Due', 'T', 'T')", _
                 "INSERT INTO XBRLTassonomieTeste (Codice, DescTassonomia, Descrizione, Versione, Tipo, TipoDati, CodTradDef) VALUES (3, 'Informazioni', 'Informazioni 2018', 'itcc-ci-2018-11-04', 'info', 1, 1)", _
                 "INSERT INTO XBRLTassonomieTeste (Codice, DescTassonomia, Descrizione, Versione, Tipo, TipoDati, CodTradDef) VALUES (4, 'Informazioni', 'Informazioni 2011', 'itcc-ci-2011-01-04', 'info', 1, 1)", _
                 "INSERT INTO XBRLTassonomieRighe (Codice, TassonomiaID, Ordine, TipoDati, TipoContenuto) VALUES (4, 'DatiAnagraficiDenominazione', 1, 2, 'S')", _
                 "INSERT INTO XBRLTassonomieDatiAnagrafici (AziendaID, Codice, TassonomiaID, TipoContenuto, Valore) VALUES (5, 4, 'DatiAnagraficiDenominazione', 'S', 'Società Uno S.p.A.')")
    End Sub

    ''' <summary>
    ''' The window of the menu's Tassonomie_XBRL (AppMain.F27).
    ''' </summary>
    Private Function ApriTassonomie() As XBRLTassonomieTeste
        Principale.Comando(27)
        Return Figlia(Of XBRLTassonomieTeste)(Principale)
    End Function

    ''' <summary>
    ''' A taxonomy's header is changed; its master data lines, opened with Dati anagrafici, get a
    ''' new line with its description in the taxonomy's language; Dettaglio, Aggiorna gives every
    ''' company a value for each line, a value entered for a company is saved, and Copia takes the
    ''' values of another taxonomy.
    ''' </summary>
    <Fact>
    Public Sub DatiAnagraficiDiUnaTassonomiaPerSocieta()
        Dim f As XBRLTassonomieTeste = ApriTassonomie()
        ' The taxonomies are read as the archives list them: the current one first.
        f.ListGrid.GridView2.FocusedRowHandle = 0
        Application.DoEvents()
        Clicca(f, "Modifica")
        Scrivi(f, "DescTassonomia", "Informazioni generali")
        Clicca(f, "Conferma")
        Assert.Equal({"3 Informazioni generali itcc-ci-2018-11-04 info"}, Programma.Righe(Programma.Catalogo, "SELECT Codice, DescTassonomia, Versione, Tipo FROM XBRLTassonomieTeste WHERE Codice = 3"))

        Clicca(f, "Dati anagrafici")
        Dim d As XBRLTassonomieDatiAnagrafici = Figlia(Of XBRLTassonomieDatiAnagrafici)(Principale)
        Assert.Equal(3, d.Codice)
        Clicca(d, "Inserisci")
        Scrivi(d, "txtTassonomia", "itcc-ci_DatiAnagraficiDenominazione")
        Scrivi(d, "txtDescrizione", "Denominazione")
        Scrivi(d, "SEOrdine", 1)
        Scrivi(d, "LETipoContenuto", "S")
        Clicca(d, "Conferma")
        Assert.Equal({"3 itcc-ci_DatiAnagraficiDenominazione 2 S 1"}, Programma.Righe(Programma.Catalogo, "SELECT Codice, TassonomiaID, TipoDati, TipoContenuto, Ordine FROM XBRLTassonomieRighe WHERE Codice = 3"))
        Assert.Equal({"3 itcc-ci_DatiAnagraficiDenominazione 1 Denominazione"}, Programma.Righe(Programma.Catalogo, "SELECT Codice, TassonomiaID, CodTraduzione, Descrizione FROM XBRLTassonomieRigheTrad"))

        Clicca(d, "Dettaglio")
        Dim a As TassonomieDatiAnagraficiAziende = Figlia(Of TassonomieDatiAnagraficiAziende)(Principale)
        Clicca(a, "Aggiorna")
        Assert.Equal({"5 3 itcc-ci_DatiAnagraficiDenominazione S ", "6 3 itcc-ci_DatiAnagraficiDenominazione S "}, Programma.Righe(Programma.Catalogo, "SELECT AziendaID, Codice, TassonomiaID, TipoContenuto, Valore FROM XBRLTassonomieDatiAnagrafici WHERE Codice = 3 ORDER BY AziendaID"))

        Clicca(a, "Modifica")
        Dim Tabella As DataTable = CType(Campo(a, "XBRLDatiAnagrafici"), AppDb.AppDbTable).GetDefaultView.Table
        Tabella.Select("AziendaID = 6")(0)("Valore") = "Società Due S.r.l."
        Clicca(a, "Conferma")
        Assert.Equal({"Società Due S.r.l."}, Programma.Righe(Programma.Catalogo, "SELECT Valore FROM XBRLTassonomieDatiAnagrafici WHERE Codice = 3 AND AziendaID = 6"))
        ' Copia: the values of another taxonomy of master data replace them all, the older
        ' taxonomy's lines being found without the prefix of the newer ones.
        Dim Offerte As String = ""
        AlProssimo("SelezionaAnagraficaXBRL", Sub(z As Form)
                                                  Dim Lista As AppComponents.AppGrid = Campo(z, "ZoomGrid")
                                                  Offerte = String.Join(",", From i In Enumerable.Range(0, Lista.GridView2.RowCount) Select CStr(Lista.GridView2.GetDataRow(i)("Descrizione")))
                                                  Lista.GridView2.FocusedRowHandle = 0
                                                  Invoca(z, "SelectFocusedRow")
                                              End Sub)
        Dim Testi As New List(Of String)
        RispondiInOrdine(Testi, DialogResult.Yes)
        Clicca(a, "Copia")
        Attendi(300)
        Assert.Equal("Informazioni 2011", Offerte)
        Assert.Equal({"5 Società Uno S.p.A.", "6 "}, Programma.Righe(Programma.Catalogo, "SELECT AziendaID, Valore FROM XBRLTassonomieDatiAnagrafici WHERE Codice = 3 ORDER BY AziendaID"))
        Assert.Empty(Inattesi)
        Assert.Empty(Eccezioni)
    End Sub

    ''' <summary>
    ''' Dettaglio of the older taxonomy of master data: after Aggiorna, Modifica lets a company's
    ''' value be typed in its cell (Enter opens the cell's editor) and Conferma saves it.
    ''' </summary>
    <Fact>
    Public Sub DatiAnagraficiScrittiInModifica()
        Dim f As XBRLTassonomieTeste = ApriTassonomie()
        f.ListGrid.GridView2.FocusedRowHandle = 1
        Application.DoEvents()
        Clicca(f, "Dati anagrafici")
        Clicca(Figlia(Of XBRLTassonomieDatiAnagrafici)(Principale), "Dettaglio")
        Dim a As TassonomieDatiAnagraficiAziende = Figlia(Of TassonomieDatiAnagraficiAziende)(Principale)
        Clicca(a, "Aggiorna")
        Clicca(a, "Modifica")
        Dim Vista As DevExpress.XtraGrid.Views.Grid.GridView = a.ListGrid.GridView2
        Vista.FocusedRowHandle = Enumerable.Range(0, Vista.RowCount).First(Function(h) CInt(Vista.GetDataRow(h)("AziendaID")) = 6)
        Vista.FocusedColumn = Vista.Columns("Valore")
        Dim Griglia As DataGridView = Campo(Campo(Vista, "host"), "grid")
        GetType(DataGridView).GetMethod("ProcessDialogKey", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Griglia, {Keys.Enter})
        Vista.ActiveEditor.EditValue = "Società Due S.r.l."
        Clicca(a, "Conferma")
        Assert.Equal({"5 Società Uno S.p.A.", "6 Società Due S.r.l."}, Programma.Righe(Programma.Catalogo, "SELECT AziendaID, Valore FROM XBRLTassonomieDatiAnagrafici WHERE Codice = 4 ORDER BY AziendaID"))
        Assert.Empty(Inattesi)
        Assert.Empty(Eccezioni)
    End Sub

    ''' <summary>
    ''' The lines of a non-standard schedule, each with its own translation found by the line's
    ''' ID: a description changed is saved, one cleared is deleted, and a line added or deleted
    ''' takes its translation along.
    ''' </summary>
    <Fact>
    Public Sub DescrizioniDelleRigheNonStandard()
        Programma.Esegui(Programma.Catalogo, "DELETE FROM XBRLTassonomieRigheNI", _
                 "INSERT INTO XBRLTassonomieRigheNI (Codice, ID, TassonomiaID, TipoContenuto) VALUES (3, 7, 'DatiAnagraficiSede', 'S'), (3, 8, 'DatiAnagraficiCapitale', 'S')", _
                 "INSERT INTO XBRLTassonomieRigheTrad (Codice, TassonomiaID, CodTraduzione, Descrizione, ID) VALUES (3, 'DatiAnagraficiSede', 1, 'Sede', 7), (3, 'DatiAnagraficiCapitale', 1, 'Capitale', 8)")
        Dim t As New DETassonomieRighe_NI(Prg.Env.EnvConnGlobal.Conn, "RigheNI", 3, 1)
        t.GetTable()
        Dim Righe As DataTable = t.GetDefaultView.Table
        Righe.Rows(0)("Descrizione") = "Sede legale"
        Righe.Rows(1)("Descrizione") = ""
        t.Update()
        Assert.Equal({"7 DatiAnagraficiSede Sede legale"}, Programma.Righe(Programma.Catalogo, "SELECT ID, TassonomiaID, Descrizione FROM XBRLTassonomieRigheTrad"))
        Righe.Rows(0).Delete()
        Righe.Rows.Add(3, 9, "DatiAnagraficiPartitaIva", Nothing, Nothing, "Partita IVA", "S")
        t.Update()
        Assert.Equal({"9 DatiAnagraficiPartitaIva Partita IVA"}, Programma.Righe(Programma.Catalogo, "SELECT ID, TassonomiaID, Descrizione FROM XBRLTassonomieRigheTrad"))
    End Sub

    ''' <summary>
    ''' A taxonomy line with no translation in the language gets one when a description is typed
    ''' for it, as a line added with a description does (with the ID 0 of every standard line's
    ''' translation); a second description typed before the lines are read again replaces it.
    ''' </summary>
    <Fact>
    Public Sub DescrizioneDiUnaRigaSenzaTraduzione()
        Dim t As New DETassonomieRighe(Prg.Env.EnvConnGlobal.Conn, "Righe", 4, 2, 1)
        t.GetTable()
        Dim Righe As DataTable = t.GetDefaultView.Table
        Righe.Rows(0)("Descrizione") = "Denominazione"
        Righe.Rows.Add(4, "DatiAnagraficiSede", 2, "Sede", 2)
        t.Update()
        Righe.Rows(0)("Descrizione") = "Ragione sociale"
        Righe.Rows(1)("Descrizione") = "Sede legale"
        t.Update()
        Assert.Equal({"0 DatiAnagraficiDenominazione Ragione sociale", "0 DatiAnagraficiSede Sede legale"}, Programma.Righe(Programma.Catalogo, "SELECT ID, TassonomiaID, Descrizione FROM XBRLTassonomieRigheTrad ORDER BY TassonomiaID"))
    End Sub
End Class
