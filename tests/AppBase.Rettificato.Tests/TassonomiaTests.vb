''' <summary>
''' The XBRL taxonomies of the script's first data, on balance 28 of structure 3, which names the
''' balance taxonomy 1: the XBRL note that the Nota XBRL button of the Bilancio Rettificato screen
''' makes from the notes taxonomy of that version, and the XBRL instance exported with it.
''' </summary>
<Collection("Programma")>
Public Class TassonomiaTests
    Private ReadOnly Prg As Programma
    Private ReadOnly Db As String = Programma.Database(Programma.Azienda)

    Public Sub New(ByVal Prg As Programma)
        Me.Prg = Prg
        ' The structure's table of the tangible assets is linked to the schedule of the notes taxonomy 2.
        Programma.Esegui(Programma.Catalogo, "DELETE FROM StruttureTeste WHERE Codice = 3", "DELETE FROM TabelleTesta WHERE Codice = 9281", "DELETE FROM TabelleTassonomieNI WHERE Codice = 9281",
                   "INSERT INTO StruttureTeste (Codice, CodStruttura, DescStruttura, CodTradDef, TabellaGlobale, CodTassonomia) VALUES (3, 'XB3', 'Schema XBRL', 1, 'T', 1)",
                   "INSERT INTO TabelleTesta (Codice, CodInterno, CodEntitaColl, Descrizione, Tipo, Natura, NumRighe, NumColonne, RiduzioneCifre, TraduzioneDefault, Sequenza) VALUES (9281, 'IMMXBRL', 3, 'Immobilizzazioni materiali', 1, 6, 2, 2, 0, 1, 1)",
                   "INSERT INTO TabelleTassonomieNI (Codice, CodTassonomia, ID, TassonomiaID, CodStruttura, ColonnaOffset) VALUES (9281, 2, 3, 'itcc-ci_ImmobilizzazioniMateriali', 3, 1)",
                   "DELETE FROM Periodi WHERE Codice = 2", "INSERT INTO Periodi (Codice, TipoPeriodo, Mese, Esercizio, DataFine) VALUES (2, 0, 12, 2022, '2022-12-31')")
        Rettificato.Crea(Prg, Db, 28)
        Programma.Esegui(Db, "UPDATE BilanciTeste SET CodStruttura = 3 WHERE Codice = 28",
                   "UPDATE BilanciRighe SET ContoEsterno = 'itcc-ci_CreditiVersoClienti' WHERE BilancioID = 28 AND Conto = '10' AND Sottoconto = '000'",
                   "DELETE FROM XBRLNotaRighe WHERE NotaID IN (SELECT Codice FROM Nota WHERE Tipo = 3 AND CodEntitaColl = 28)",
                   "DELETE FROM Nota WHERE Tipo = 3 AND CodEntitaColl = 28", "DELETE FROM TabelleTesta WHERE CodEntitaColl = 28 AND Natura = 6")
    End Sub

    ''' <summary>The balance's XBRL notes, as its Nota XBRL button opens them, with a new note.</summary>
    Private Function NuovaNota(ByVal f As GestioneRettificato, ByRef Codice As Integer) As frmNotaXBRL
        Premi(f, "CmdToolBar", Membro(f, "btnNotaXBRL"))
        Dim Note As frmNotaXBRL = Application.OpenForms.OfType(Of frmNotaXBRL).Single
        Attendi()
        Codice = Note.NuovaNota("Nota XBRL 2023")
        Return Note
    End Function

    ''' <summary>
    ''' The note's rows are those of the notes taxonomy, grouped by their sections; the schedule of
    ''' the tangible assets opens on its two cells, whose values are saved.
    ''' </summary>
    <Fact>
    Public Sub NotaXBRL_RighePerSezioneEProspettoDellaTassonomia()
        Dim Env As AppEnv = Prg.NuovoAppEnv(Programma.Azienda)
        Env.MenuID = 1
        Dim Main As Form = FinestraPrincipale()
        Dim f As GestioneRettificato = Rettificato.Apri(Env, Main, 28)
        Rettificato.Genera(f)
        Dim Codice As Integer
        Dim Note As frmNotaXBRL = NuovaNota(f, Codice)
        Dim Righe As frmNotaXBRLRighe = Note.ApriRighe()
        Attendi()

        Dim Vista As DevExpress.XtraGrid.Views.Grid.GridView = Righe.ListGrid.GridView2
        Dim Elenco As New List(Of String)
        For i As Integer = 0 To Vista.RowCount - 1
            Dim r As DataRow = Vista.GetDataRow(i)
            If r IsNot Nothing Then Elenco.Add(r("Ordine") & " " & r("Descrizione"))
        Next
        Assert.Equal({"1 Parte iniziale", "1 Criteri di valutazione", "2 Immobilizzazioni materiali", "3 Parte finale"}, Elenco.ToArray)

        For i As Integer = 0 To Vista.RowCount - 1
            Dim r As DataRow = Vista.GetDataRow(i)
            If r IsNot Nothing AndAlso r("TassonomiaID").ToString = "itcc-ci_ImmobilizzazioniMateriali" Then Vista.FocusedRowHandle = i
        Next
        Premi(Righe, "CmdToolBar", Membro(Righe, "btnProspetto"))
        Dim Prospetto As frmNotaXBRLProspetto = Application.OpenForms.OfType(Of frmNotaXBRLProspetto).Single
        Attendi()
        Dim Celle As DataTable = CType(Membro(Prospetto, "AppGrid1"), AppComponents.AppGrid).DataSource
        Assert.Equal({"itcc-ci_TerreniFabbricati", "itcc-ci_ImpiantiMacchinario"}, Array.ConvertAll(Celle.Select("", "ID"), Function(r) r("TassonomiaID").ToString))
        Celle.Select("TassonomiaID = 'itcc-ci_TerreniFabbricati'")(0)("Contenuto") = "1500"
        CType(Membro(Prospetto, "btnSalva"), Button).PerformClick()
        Prospetto.Close()
        Righe.Close()
        Note.Close()
        f.Close()
        Main.Close()

        Assert.Equal({"1500"}, Programma.Righe(Db, "SELECT Contenuto FROM XBRLNotaRighe WHERE NotaID = " & Codice & " AND TassonomiaID = 'itcc-ci_TerreniFabbricati'"))
    End Sub

    ''' <summary>
    ''' The instance exported with the note holds the balance's fact and the note's: a comment for the
    ''' year and a cell of the schedule at the year's end.
    ''' </summary>
    <Fact>
    Public Sub EsportaXBRL_ConLaNotaDellaTassonomia()
        Dim Env As AppEnv = Prg.NuovoAppEnv(Programma.Azienda)
        Env.EnvPeriodi.SetPeriodo(1, 2)
        Env.MenuID = 1
        Dim Main As Form = FinestraPrincipale()
        Dim f As GestioneRettificato = Rettificato.Apri(Env, Main, 28)
        Rettificato.Genera(f)
        Dim Codice As Integer
        NuovaNota(f, Codice).Close()
        Programma.Esegui(Db, "UPDATE XBRLNotaRighe SET Contenuto = 'Valutazione al costo.' WHERE NotaID = " & Codice & " AND TassonomiaID = 'itcc-ci_CriteriValutazione'",
                   "UPDATE XBRLNotaRighe SET Contenuto = '1500' WHERE NotaID = " & Codice & " AND TassonomiaID = 'itcc-ci_TerreniFabbricati'")
        Dim Istanza As String = Nuovo(Prg, "Bilancio28.xbrl")

        QuandoFileDialog(Istanza)
        ' First currency, with the note; no balance of last year: go on without it.
        Dim Messaggi As List(Of String) = RispondiAiMessaggi(DialogResult.No, DialogResult.Yes, DialogResult.Yes)
        Clicca(Membro(f, "MenuItem7"))

        Assert.Equal(3, Messaggi.Count)
        Dim Xml As New Xml.XmlDocument
        Xml.Load(Istanza)
        Dim Ns As New Xml.XmlNamespaceManager(Xml.NameTable)
        Ns.AddNamespace("itcc-ci", "http://www.infocamere.it/itnn/fr/itcc/ci/2018-11-04")
        Dim Fatto = Function(Nome As String) CType(Xml.SelectSingleNode("//itcc-ci:" & Nome, Ns), Xml.XmlElement)
        Assert.Equal("310.8000 i_31-12-2023", Fatto("CreditiVersoClienti").InnerText & " " & Fatto("CreditiVersoClienti").GetAttribute("contextRef"))
        Assert.Equal("Valutazione al costo. d_31-12-2023", Fatto("CriteriValutazione").InnerText & " " & Fatto("CriteriValutazione").GetAttribute("contextRef"))
        Assert.Equal("1500 i_31-12-2023", Fatto("TerreniFabbricati").InnerText & " " & Fatto("TerreniFabbricati").GetAttribute("contextRef"))
        f.Close()
        Main.Close()
    End Sub
End Class
