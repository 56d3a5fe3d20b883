''' <summary>
''' The XBRL notes of the XBRL balance 11, as GestioneRettificato opens them with its Nota XBRL button:
''' a new note gets the rows of the note taxonomy and the tables linked to it, its rows are edited
''' and a schedule shows its values and its HTML table.
''' </summary>
<Collection("Ambiente")>
Public Class XBRLTests
    Private ReadOnly Amb As Ambiente

    Public Sub New(ByVal Amb As Ambiente)
        Me.Amb = Amb
        Ambiente.Esegui(Ambiente.Azienda, "DELETE FROM Nota", "DELETE FROM XBRLNotaRighe", "DELETE FROM XBRLTabelleCelle", "DELETE FROM TabelleTesta", "DELETE FROM TabelleCelleContNum", "DELETE FROM TabelleCelleContTesto")
        Ambiente.Esegui(Ambiente.Azienda, "INSERT INTO Nota (Codice, Descrizione, CodEntitaColl, NomeFile, Tipo, TipoBilRif, DivisaTabRif) VALUES (700, 'Nota 2024', 10, '\Strutture Base\Nota\NT1\BN700.rtf', 1, 1, 1)")
    End Sub

    ''' <summary>
    ''' The window as the Nota XBRL button of GestioneRettificato fills it for balance 11.
    ''' </summary>
    Private Function ApriNoteXBRL(ByVal Env As AppEnv) As frmNotaXBRL
        Dim Finestra As New frmNotaXBRL()
        Finestra.AppEnv = Env
        Finestra.CodTassonomia = AppDBBaseClass.StruttureTeste.GetCodTassonomiaNI(Env.EnvConnGlobal.Conn, 2)
        Finestra.CodTraduzione = 1
        Finestra.CodBilSrcRicl = AppDBBaseClass.BilanciTeste.GetBilSrcRiclassifica(Env.EnvConnLocal.Conn, 11)
        Finestra.TipoNota = AppDBBaseClass.Nota.TipoNota.XBRL
        Finestra.CodEntitaColl = 11
        Finestra.TipoBilancio = 1
        Finestra.TestaBilancioColl = Amb.TestaBilancio(Env, 11)
        Finestra.Show()
        Attendi()
        Return Finestra
    End Function

    <Fact>
    Public Sub NuovaNotaXBRL_RigheETabelleDallaTassonomia()
        Dim Env As AppEnv = Amb.NuovoAppEnv()
        Using Finestra As frmNotaXBRL = ApriNoteXBRL(Env)
            AllaProssima("Nota XBRL", Sub(f)
                                         Controlli(Of TextBox)(f)(0).Text = "Nota XBRL 2024"
                                         Controlli(Of Button)(f).Find(Function(b) b.Text = "OK").PerformClick()
                                     End Sub)
            Campo(Of Button)(Finestra, "btnNuova").PerformClick()
        End Using

        Dim Codice As String = Ambiente.Righe(Ambiente.Catalogo, "SELECT Valore FROM Contatori WHERE ID = 10")(0)
        Assert.Equal({Codice & " Nota XBRL 2024 11 3 700"}, Ambiente.Righe(Ambiente.Azienda, "SELECT Codice, Descrizione, CodEntitaColl, Tipo, CodNotaColl FROM Nota WHERE Tipo = 3"))
        Assert.Equal({"INTRO 0 Introduzione ", "CRITERI 0 Commento ", "PROSP 0 Prospetto IMMXBRL", "COLVAL 1 Colonna ", "TERRENI 1 Cella ", "FABBRICATI 1 Cella "}, _
                     Ambiente.Righe(Ambiente.Azienda, "SELECT TassonomiaID, Colonna, TipoTassonomia, LinkTabella FROM XBRLNotaRighe WHERE NotaID = " & Codice & " ORDER BY ID"))
        Assert.Equal({"TERRENI IMMXBRL 1 2", "FABBRICATI IMMXBRL 2 2"}, Ambiente.Righe(Ambiente.Azienda, "SELECT TassonomiaID, CodInterno, PosRiga, PosCol FROM XBRLTabelleCelle WHERE NotaID = " & Codice & " ORDER BY PosRiga"))
        Assert.Equal({"IMMXBRL 11 1 6"}, Ambiente.Righe(Ambiente.Azienda, "SELECT CodInterno, CodEntitaColl, Tipo, Natura FROM TabelleTesta"))
    End Sub

    ''' <summary>
    ''' Deleting an XBRL note takes its rows and its cell links with it; the balance's tables stay.
    ''' </summary>
    <Fact>
    Public Sub NotaXBRLEliminata_ConRigheECelle()
        Dim Env As AppEnv = Amb.NuovoAppEnv()
        Using Finestra As frmNotaXBRL = ApriNoteXBRL(Env)
            Finestra.NuovaNota("Nota XBRL 2024")
            Rispondi(DialogResult.Yes)
            Campo(Of Button)(Finestra, "btnElimina").PerformClick()
        End Using

        Assert.Empty(Ambiente.Righe(Ambiente.Azienda, "SELECT Codice FROM Nota WHERE Tipo = 3"))
        Assert.Empty(Ambiente.Righe(Ambiente.Azienda, "SELECT NotaID FROM XBRLNotaRighe"))
        Assert.Empty(Ambiente.Righe(Ambiente.Azienda, "SELECT NotaID FROM XBRLTabelleCelle"))
        Assert.Equal({"IMMXBRL"}, Ambiente.Righe(Ambiente.Azienda, "SELECT CodInterno FROM TabelleTesta"))
    End Sub

    ''' <summary>
    ''' The rows of a new note: a comment written as HTML is kept with its ampersands escaped; the schedule
    ''' PROSP opens on its two cells, whose edited values are saved and shown in its HTML table.
    ''' </summary>
    <Fact>
    Public Sub RigheEProspetto_ModificatiESalvati()
        Dim Env As AppEnv = Amb.NuovoAppEnv()
        Dim Codice As Integer
        Using Finestra As frmNotaXBRL = ApriNoteXBRL(Env)
            Codice = Finestra.NuovaNota("Nota XBRL 2024")
            Finestra.Close()
        End Using
        Using Finestra As frmNotaXBRL = ApriNoteXBRL(Env)
            Dim Righe As frmNotaXBRLRighe = Finestra.ApriRighe()
            Attendi()
            Dim Vista As DevExpress.XtraGrid.Views.Grid.GridView = Righe.ListGrid.GridView2
            Vista.FocusedRowHandle = Riga(Vista, "CRITERI")
            Clicca(Righe, "Modifica")
            Scrivi(Campo(Of DorleMex.XtraEditors.BaseEdit)(Righe, "meContenuto"), "<p>Costi & ricavi per competenza</p>")
            Clicca(Righe, "Conferma")

            Vista.FocusedRowHandle = Riga(Vista, "PROSP")
            Clicca(Righe, "Prospetto")
            Dim Prospetto As frmNotaXBRLProspetto = Application.OpenForms.OfType(Of frmNotaXBRLProspetto).Single
            Attendi()
            Dim Celle As DataTable = Campo(Of AppComponents.AppGrid)(Prospetto, "AppGrid1").DataSource
            Assert.Equal({"TERRENI", "FABBRICATI"}, Array.ConvertAll(Celle.Select("", "ID"), Function(r) r("TassonomiaID").ToString))
            Celle.Select("TassonomiaID = 'TERRENI'")(0)("Contenuto") = "1500"
            Celle.Select("TassonomiaID = 'FABBRICATI'")(0)("Contenuto") = "2300"
            Campo(Of Button)(Prospetto, "btnSalva").PerformClick()
            Dim Html As String = Prospetto.TabellaHTML()
            Prospetto.Close()
            Righe.Close()

            Assert.Contains(Format(1500, "#,##0"), Html)
            Assert.Contains(Format(2300, "#,##0"), Html)
        End Using

        Assert.Equal({"<p>Costi &amp; ricavi per competenza</p>"}, Ambiente.Righe(Ambiente.Azienda, "SELECT Contenuto FROM XBRLNotaRighe WHERE NotaID = " & Codice & " AND TassonomiaID = 'CRITERI'"))
        Assert.Equal({"TERRENI 1500", "FABBRICATI 2300"}, Ambiente.Righe(Ambiente.Azienda, "SELECT TassonomiaID, Contenuto FROM XBRLNotaRighe WHERE NotaID = " & Codice & " AND TipoTassonomia = 'Cella' ORDER BY ID"))
    End Sub

    ''' <summary>
    ''' The texts marked for manual values in another XBRL note of the company, picked from the list of its
    ''' notes, replace those of the note whose rows are open.
    ''' </summary>
    <Fact>
    Public Sub ValoriManuali_CopiatiDaUnAltraNota()
        Dim Env As AppEnv = Amb.NuovoAppEnv()
        Dim Precedente, Corrente As Integer
        Using Finestra As frmNotaXBRL = ApriNoteXBRL(Env)
            Precedente = Finestra.NuovaNota("Nota XBRL 2023")
            Corrente = Finestra.NuovaNota("Nota XBRL 2024")
            Finestra.Close()
        End Using
        Ambiente.Esegui(Ambiente.Azienda, "UPDATE XBRLNotaRighe SET Contenuto = '<p>Criteri invariati</p>', UsaValoriManuali = 'T' WHERE NotaID = " & Precedente & " AND TassonomiaID = 'CRITERI'")
        Using Finestra As frmNotaXBRL = ApriNoteXBRL(Env)
            Campo(Of AppComponents.AppGrid)(Finestra, "AppGrid1").GridView2.FocusedRowHandle = 1
            Dim Righe As frmNotaXBRLRighe = Finestra.ApriRighe()
            Attendi()
            AllaProssima("SelezionaNota", Sub(f)
                                              Dim Griglia As AppComponents.AppGrid = Campo(Of AppComponents.AppGrid)(f, "AppGrid1")
                                              Griglia.GridView2.FocusedRowHandle = 0
                                              Rispondi(DialogResult.Yes, DialogResult.OK)
                                              DoppioClic(Griglia)
                                          End Sub)
            Voce(Of MenuItem)(Righe, "MenuItem12").PerformClick()
            Righe.Close()
        End Using

        Assert.Equal({"<p>Criteri invariati</p> T"}, Ambiente.Righe(Ambiente.Azienda, "SELECT Contenuto, UsaValoriManuali FROM XBRLNotaRighe WHERE NotaID = " & Corrente & " AND TassonomiaID = 'CRITERI'"))
    End Sub

    ''' <summary>
    ''' Valorizza fills the schedule's cells from the balance's table and the texts from the tagged parts of
    ''' the linked balance note.
    ''' </summary>
    <Fact>
    Public Sub Valorizza_CelleDallaTabellaETestiDallaNota()
        Dim Codice As Integer = NotaValorizzata("{\rtf1\ansi\deff0{\fonttbl{\f0 Arial;}}\f0\fs20 Premessa.\par <CRITERI>Valutazione al costo.</CRITERI>\par}")

        Assert.Equal({"PROSP Prospetto valorizzato.", "TERRENI 1500", "FABBRICATI 2300"}, Ambiente.Righe(Ambiente.Azienda, "SELECT TassonomiaID, Contenuto FROM XBRLNotaRighe WHERE NotaID = " & Codice & " AND TassonomiaID IN ('PROSP', 'TERRENI', 'FABBRICATI') ORDER BY ID"))
        Assert.Contains("Valutazione al costo.", Ambiente.Righe(Ambiente.Azienda, "SELECT Contenuto FROM XBRLNotaRighe WHERE NotaID = " & Codice & " AND TassonomiaID = 'CRITERI'")(0))
    End Sub

    ''' <summary>
    ''' A text that opens with its table tag gets the table, its cells' apostrophes and ampersands kept as written.
    ''' </summary>
    <Fact>
    Public Sub Valorizza_TestoCheApreConUnaTabella()
        Ambiente.Esegui(Ambiente.Azienda, "DELETE FROM TabelleCelle WHERE Codice = 9100", _
            "INSERT INTO TabelleTesta (Codice, CodInterno, CodEntitaColl, Descrizione, Tipo, Natura, NumRighe, NumColonne, RiduzioneCifre, TraduzioneDefault, TipoBilRif) VALUES (9100, 'TABA', 10, 'Costi', 1, 1, 1, 1, 0, 1, 1)", _
            "INSERT INTO TabelleCelle (Codice, PosRiga, PosCol, TipoContenuto, NumeroDecimali, AppCambioRidDec, Bordo) VALUES (9100, 1, 1, 1, -1, 'T', 0)", _
            "INSERT INTO TabelleCelleContTesto (Codice, PosRiga, PosCol, CodTraduzione, Contenuto) VALUES (9100, 1, 1, 1, 'Costo d''acquisto & altro')")
        Dim Codice As Integer = NotaValorizzata("{\rtf1\ansi <CRITERI>< Tabella_HTML : TABA ></CRITERI>\par}")

        Assert.Contains(">Costo d'acquisto &amp; altro</p></td>", Ambiente.Righe(Ambiente.Azienda, "SELECT Contenuto FROM XBRLNotaRighe WHERE NotaID = " & Codice & " AND TassonomiaID = 'CRITERI'")(0))
    End Sub

    ''' <summary>
    ''' Two schedules valued in turn: the first takes its column offset 2 from the structure, the second has
    ''' none there and takes its cell's value with the offset 1.
    ''' </summary>
    <Fact>
    Public Sub Valorizza_SecondoProspettoSenzaOffset()
        Ambiente.Esegui(Ambiente.Catalogo, "DELETE FROM TabelleTassonomieNI WHERE CodTassonomia = 99", _
            "INSERT INTO TabelleTassonomieNI (Codice, CodTassonomia, ID, TassonomiaID, CodStruttura, ColonnaOffset) VALUES (9301, 99, 1, 'P1', 2, 2)")
        Ambiente.Esegui(Ambiente.Azienda, _
            "INSERT INTO XBRLNotaRighe (NotaID, CodTassonomia, ID, TassonomiaID, Colonna, TipoTassonomia, LinkTabella) VALUES (800, 99, 1, 'P1', 0, 'Prospetto', 'T1'), (800, 99, 2, 'P2', 0, 'Prospetto', 'T2'), (800, 99, 3, 'C1', 1, 'Cella', NULL), (800, 99, 4, 'C2', 1, 'Cella', NULL)", _
            "INSERT INTO XBRLTabelleCelle (NotaID, CodTassonomia, ID, TassonomiaID, CodInterno, PosRiga, PosCol) VALUES (800, 99, 3, 'C1', 'T1', 1, 3), (800, 99, 4, 'C2', 'T2', 1, 2)", _
            "INSERT INTO TabelleTesta (Codice, CodInterno, CodEntitaColl, Descrizione, Tipo, Natura, NumRighe, NumColonne, RiduzioneCifre, TraduzioneDefault) VALUES (9301, 'T1', 11, 'T1', 1, 6, 1, 3, 0, 1), (9302, 'T2', 11, 'T2', 1, 6, 1, 2, 0, 1)", _
            "INSERT INTO TabelleCelleContNum (Codice, PosRiga, PosCol, Valore1, Valore2) VALUES (9301, 1, 3, 10, 0), (9302, 1, 2, 20, 0)")
        Dim Env As AppEnv = Amb.NuovoAppEnv()
        Call New DENotaRigheXBRL(Env.EnvConnGlobal.Conn, Env.EnvConnLocal.Conn, "Righe", 800, 99, 1).ValorizzaProspetto(Env, 800, 99, 11, Analizzatore.TipiImporto.PRIMA_DIVISA, 2)

        Assert.Equal({"C1 10", "C2 20"}, Ambiente.Righe(Ambiente.Azienda, "SELECT TassonomiaID, Contenuto FROM XBRLNotaRighe WHERE NotaID = 800 AND TipoTassonomia = 'Cella' ORDER BY ID"))
    End Sub

    ''' <summary>
    ''' The HTML of a note is written in the company's documents of the period, with the texts of its rows.
    ''' </summary>
    <Fact>
    Public Sub NotaHTML_ScrittaNeiDocumenti()
        Assert.Contains("font-weight:bold"">Criteri costanti<", NotaHTML("CRITERI", "<b>Criteri costanti</b>"))
    End Sub

    ''' <summary>
    ''' The HTML of a note holds the table of its schedule, which is among the tables of the note's balance.
    ''' </summary>
    <Fact>
    Public Sub NotaHTML_ConLaTabellaDelProspetto()
        Assert.Contains(Format(1500, "#,##0"), NotaHTML("TERRENI", "1500"))
    End Sub

    ''' <summary>
    ''' A new note with that content in its row of that taxonomy item, taken to HTML with the button of its
    ''' rows: the file written in the company's documents of the period.
    ''' </summary>
    Private Function NotaHTML(ByVal TassonomiaID As String, ByVal Contenuto As String) As String
        Dim Codice As Integer
        Using Finestra As frmNotaXBRL = ApriNoteXBRL(Amb.NuovoAppEnv())
            Codice = Finestra.NuovaNota("Nota XBRL 2024")
            Ambiente.Esegui(Ambiente.Azienda, "UPDATE XBRLNotaRighe SET Contenuto = '" & Contenuto & "' WHERE NotaID = " & Codice & " AND TassonomiaID = '" & TassonomiaID & "'")
            Dim Righe As frmNotaXBRLRighe = Finestra.ApriRighe()
            Attendi()
            Rispondi(DialogResult.OK)
            Clicca(Righe, "HTML")
            Righe.Close()
        End Using
        Return File.ReadAllText(Path.Combine(Amb.Cartella, "Documenti", "NT1", "2024 12", "Nota XBRL 2024 (" & Codice & ").html"))
    End Function

    ''' <summary>
    ''' A schedule row with no linked table (LinkTabella NULL, as a copied note leaves it) opens the schedule
    ''' on its cells, and its HTML button answers that no table is linked.
    ''' </summary>
    <Fact>
    Public Sub ProspettoSenzaTabella_CelleEMessaggio()
        Dim Env As AppEnv = Amb.NuovoAppEnv()
        Dim Messaggio As String = Nothing
        Using Finestra As frmNotaXBRL = ApriNoteXBRL(Env)
            Dim Codice As Integer = Finestra.NuovaNota("Nota XBRL 2024")
            Ambiente.Esegui(Ambiente.Azienda, "UPDATE XBRLNotaRighe SET LinkTabella = NULL WHERE NotaID = " & Codice)
            Dim Righe As frmNotaXBRLRighe = Finestra.ApriRighe()
            Attendi()
            Righe.ListGrid.GridView2.FocusedRowHandle = Riga(Righe.ListGrid.GridView2, "PROSP")
            Clicca(Righe, "Prospetto")
            Dim Prospetto As frmNotaXBRLProspetto = Application.OpenForms.OfType(Of frmNotaXBRLProspetto).Single
            Attendi()
            Dim Celle As DataTable = Campo(Of AppComponents.AppGrid)(Prospetto, "AppGrid1").DataSource
            Assert.Equal({"TERRENI", "FABBRICATI"}, Array.ConvertAll(Celle.Select("", "ID"), Function(r) r("TassonomiaID").ToString))
            AllaProssima("MessageBox", Sub(f)
                                           Messaggio = TestoMessaggio(f)
                                           f.DialogResult = DialogResult.OK
                                       End Sub)
            Campo(Of Button)(Prospetto, "btnHTML").PerformClick()
            Prospetto.Close()
            Righe.Close()
        End Using

        Assert.Equal("Nessuna tabella  collegata al prospetto.", Messaggio)
    End Sub

    ''' <summary>
    ''' A company name with an ampersand comes out of the XBRL instance as it was written.
    ''' </summary>
    <Fact>
    Public Sub IstanzaXBRL_DenominazioneConEcommerciale()
        Dim Tassonomia As New DataTable
        Tassonomia.Columns.Add("TassonomiaID")
        Tassonomia.Columns.Add("TipoContenuto")
        Tassonomia.Rows.Add("itcc-ci_DatiAnagraficiDenominazione", "A")
        Dim Anagrafica As New DataTable
        Anagrafica.Columns.Add("itcc-ci_DatiAnagraficiDenominazione")
        Dim Istanza As New xbrl With {.TassonomiaBilancio = "itcc-ci", .ns_itcc_bilancio = "http://www.infocamere.it/itnn/fr/itcc/ci/2018-11-04", .TassonomiaBilancioTipo = "itcc-ci-t", .ns_itcc_bilancio_tipo = "http://t", _
            .TassonomiaUnit = "iso4217", .ns_unit = "http://u", .UnitId = "EUR", .TassonomieRighe = Tassonomia, .RigheConti_A = New DataTable, .RigheConti_B = New DataTable, .DatiAnagrafici = Anagrafica.Rows.Add("Alfa & Beta Spa")}
        Dim NomeFile As String = Path.Combine(Amb.Cartella, "Anagrafica.xbrl")
        Istanza.createXBRL(NomeFile)

        Dim Xml As New System.Xml.XmlDocument
        Xml.Load(NomeFile)
        Assert.Equal("Alfa & Beta Spa", Xml.DocumentElement.LastChild.InnerText)
    End Sub

    ''' <summary>
    ''' A new XBRL note of balance 11, with Testo as the linked balance note's text, filled by
    ''' Valorizza; its code.
    ''' </summary>
    Private Function NotaValorizzata(ByVal Testo As String) As Integer
        File.WriteAllText(Path.Combine(Amb.Cartella, "Strutture Base", "Nota", "NT1", "BN700.rtf"), Testo)
        Using Finestra As frmNotaXBRL = ApriNoteXBRL(Amb.NuovoAppEnv())
            NotaValorizzata = Finestra.NuovaNota("Nota XBRL 2024")
            Dim Righe As frmNotaXBRLRighe = Finestra.ApriRighe()
            Attendi()
            Rispondi(DialogResult.Yes, DialogResult.OK)
            Clicca(Righe, "Valorizza")
            Righe.Close()
        End Using
    End Function

    ''' <summary>
    ''' The handle of the grid row of the taxonomy item TassonomiaID.
    ''' </summary>
    Private Function Riga(ByVal Vista As DevExpress.XtraGrid.Views.Grid.GridView, ByVal TassonomiaID As String) As Integer
        For i As Integer = 0 To Vista.RowCount - 1
            Dim r As DataRow = Vista.GetDataRow(i)
            If r IsNot Nothing AndAlso r("TassonomiaID").ToString = TassonomiaID Then Return i
        Next
        Throw New ArgumentException(TassonomiaID)
    End Function

End Class
