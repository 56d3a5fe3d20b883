Imports System.IO.Compression

''' <summary>
''' The Word documents: a print layout of the balance's structure filled with the adjusted
''' balance (Stampe of the Bilancio Rettificato screen), the notes of the companies' default
''' balances (Generazione Documenti). Word is its stand-in, which writes the files.
''' </summary>
<Collection("Programma")>
Public Class DocumentiTests
    Private ReadOnly Prg As Programma
    Private ReadOnly Db As String = Programma.Database(Programma.Azienda)

    Public Sub New(ByVal Prg As Programma)
        Me.Prg = Prg
    End Sub

    ''' <summary>The text of a .docx file, its paragraphs joined by "|", page breaks as "^".</summary>
    Private Shared Function Testo(ByVal File As String) As String
        Dim Xml As String
        Using Zip As ZipArchive = ZipFile.OpenRead(File)
            Using Lettore As New StreamReader(Zip.GetEntry("word/document.xml").Open)
                Xml = Lettore.ReadToEnd
            End Using
        End Using
        Xml = Text.RegularExpressions.Regex.Replace(Xml, "<w:br [^>]*page[^>]*>", "^").Replace("</w:p>", "|")
        Return Text.RegularExpressions.Regex.Replace(Xml, "<[^>]*>", "").Trim("|"c)
    End Function

    ''' <summary>
    ''' Generazione Documenti as F25 opens it, run with Avanti on the rows it selects; the message
    ''' that ends it is returned.
    ''' </summary>
    Private Function Genera(ByVal f As StampaWord, ByVal Main As Form) As String
        f.MdiParent = Main
        f.AppEnv = Prg.NuovoAppEnv(Programma.Azienda)
        f.Show()
        Attendi()
        Dim Messaggio As Text.StringBuilder = RispondiAlMessaggio(DialogResult.OK)
        CType(Membro(f, "Avanti"), Button).PerformClick()
        Attendi()
        Return Messaggio.ToString
    End Function

    ''' <summary>
    ''' Note 951 of company 782 written with that text, and Generazione Documenti run: the XML of the
    ''' .docx it makes.
    ''' </summary>
    Private Function DocumentoDellaNota951(ByVal Rtf As String) As String
        Scrivi("\Documenti\A782\Note\Nota951.rtf", Rtf)
        Scrivi("\Documenti\A782\Nota.Dotx", "{\rtf1\ansi Beta Srl\par}")
        Dim Documento As String = Path.Combine(Prg.Cartella, "Documenti", "A782", "2023 12", "Nota integrativa (951).Docx")
        If File.Exists(Documento) Then File.Delete(Documento)
        Dim Main As Form = FinestraPrincipale()
        Dim f As New StampaWord
        Assert.Contains("Fine generazione", Genera(f, Main))
        Dim Xml As String
        Using Zip As ZipArchive = ZipFile.OpenRead(Documento)
            Using Lettore As New StreamReader(Zip.GetEntry("word/document.xml").Open)
                Xml = Lettore.ReadToEnd
            End Using
        End Using
        f.Close()
        Main.Close()
        Return Xml
    End Function

    ''' <summary>A file of the program's folder, written as RTF (the Word templates of the companies, the notes).</summary>
    Private Sub Scrivi(ByVal Nome As String, ByVal Rtf As String)
        Dim File As String = Path.Combine(Prg.Cartella, Nome.TrimStart("\"c).Replace("\"c, Path.DirectorySeparatorChar))
        Directory.CreateDirectory(Path.GetDirectoryName(File))
        IO.File.WriteAllText(File, Rtf)
    End Sub

    <Fact>
    Public Sub Stampe_DocumentoWordDalLayoutConIlBilancioRettificato()
        Rettificato.Crea(Prg, Db, 31)
        ' A print layout of structure 1 and the company's Word template.
        Programma.Esegui(Programma.Catalogo, "DELETE FROM Nota WHERE Codice = 931",
                   "INSERT INTO Nota (Codice, Descrizione, CodEntitaColl, NomeFile, Tipo) VALUES (931, 'Relazione', 1, '\Documenti\Layout\Relazione931.rtf', 2)")
        Scrivi("\Documenti\Layout\Relazione931.rtf", "{\rtf1\ansi Relazione sulla gestione\par Crediti: < Formula : Valuta;CONTO('10') >\par < Interruzione di Pagina >\par < Tabella : TCR >\par Fine\par}")
        ' The balance's note table TCR (Tipo 1, as the tables of a note copied from the standard
        ' note are), calculated on the adjusted balance: the receivables by formula.
        Programma.Esegui(Db, "DELETE FROM TabelleTesta WHERE Codice = 9310", "DELETE FROM TabelleCelle WHERE Codice = 9310",
                   "DELETE FROM TabelleCelleContTesto WHERE Codice = 9310", "DELETE FROM TabelleCelleContNum WHERE Codice = 9310", "DELETE FROM TabelleCelleForm WHERE Codice = 9310",
                   "INSERT INTO TabelleTesta (Codice, CodInterno, CodEntitaColl, Descrizione, Tipo, Natura, NumRighe, NumColonne, RiduzioneCifre, TraduzioneDefault, TipoBilRif) VALUES (9310, 'TCR', 31, 'Crediti', 1, 1, 2, 2, 0, 1, 2)",
                   "INSERT INTO TabelleCelle (Codice, PosRiga, PosCol, TipoContenuto, NumeroDecimali, AppCambioRidDec, Bordo) VALUES (9310, 1, 1, 1, -1, 'T', 0), (9310, 1, 2, 1, -1, 'T', 0), (9310, 2, 1, 1, -1, 'T', 0), (9310, 2, 2, 3, 2, 'T', 0)",
                   "INSERT INTO TabelleCelleContTesto (Codice, PosRiga, PosCol, CodTraduzione, Contenuto) VALUES (9310, 1, 1, 1, 'Voce'), (9310, 1, 2, 1, 'Importo'), (9310, 2, 1, 1, 'Crediti')",
                   "INSERT INTO TabelleCelleContNum (Codice, PosRiga, PosCol, Valore1, Valore2) VALUES (9310, 2, 2, 310.8, 310.8)",
                   "INSERT INTO TabelleCelleForm (Codice, PosRiga, PosCol, TipoFormula, Formula) VALUES (9310, 2, 2, 1, 'CONTO(''10'')')")
        Scrivi("\Documenti\A781\Layout.Dotx", "{\rtf1\ansi Alfa Spa\par}")
        Dim Main As Form = FinestraPrincipale()
        Dim f As GestioneRettificato = Rettificato.Apri(Prg.NuovoAppEnv(Programma.Azienda), Main, 31)
        Rettificato.Genera(f)
        Dim Documento As String = Path.Combine(Prg.Cartella, "Documenti", "A781", "2023 12", "Bilancio 31 (31).Docx")
        If File.Exists(Documento) Then File.Delete(Documento)

        Dim Messaggio As Text.StringBuilder = Nothing
        QuandoAperta(Of AppWindows.ZoomForm)(Sub(z)
                                                  QuandoAperta(Of ParametriLayout)(Sub(p) CType(Membro(p, "Button1"), Button).PerformClick())
                                                  Messaggio = RispondiAlMessaggio(DialogResult.OK)
                                                  DoppioClic(z.ZoomGrid, 0)
                                              End Sub)
        Clicca(Membro(f, "MenuItem1"))
        For i As Integer = 1 To 20
            Attendi()
        Next

        Assert.Contains("è stato generato", Messaggio.ToString)
        ' The template, then the layout with its formula valued on the adjusted balance and its table.
        Assert.Equal("Alfa Spa|Relazione sulla gestione|Crediti: " & Format(310.8D, Prg.NuovoAppEnv(Programma.Azienda).FormatoValuta) & "|^|Voce|Importo|Crediti|" & Format(310.8D, "#,##0.00") & "||Fine", Testo(Documento))
        f.Close()
        Main.Close()
    End Sub
    <Fact>
    Public Sub GenerazioneDocumenti_NotaDelBilancioPredefinitoDiOgniSocieta()
        ' Company 782 has structure 1 and type 1 as its defaults; its default balance 41 of the
        ' period has a note of two chapters.
        Dim Db782 As String = Programma.Database(Programma.AltraAzienda)
        Rettificato.Crea(Prg, Db782, 41, Programma.AltraAzienda)
        Programma.Esegui(Programma.Catalogo, "UPDATE Aziende SET StrutturaID = 1, Tipo = 1 WHERE Codice = 782")
        Programma.Esegui(Db782, "DELETE FROM Nota WHERE Codice IN (951, 952)", "DELETE FROM NotaCapitoli WHERE NotaID = 951",
                   "INSERT INTO Nota (Codice, Descrizione, CodEntitaColl, NomeFile, Tipo, TipoBilRif, DivisaTabRif) VALUES (951, 'Nota integrativa', 41, '\Documenti\A782\Note\Nota951.rtf', 1, 1, 1)",
                   "INSERT INTO Nota (Codice, Descrizione, CodEntitaColl, NomeFile, Tipo, TipoBilRif, DivisaTabRif) VALUES (952, 'Seconda nota', 41, '\Documenti\A782\Note\Nota952.rtf', 1, 1, 1)",
                   "INSERT INTO NotaCapitoli (NotaID, Capitolo, Descrizione) VALUES (951, '1', 'Premessa')",
                   "INSERT INTO NotaCapitoli (NotaID, Capitolo, Descrizione) VALUES (951, '2', 'Criteri')")
        Scrivi("\Documenti\A782\Note\Nota951.rtf", "{\rtf1\ansi < Inizio Sezione : Premessa >\par La societa opera nel commercio.\par < Inizio Sezione : Criteri >\par Criteri di valutazione.\par}")
        Scrivi("\Documenti\A782\Nota.Dotx", "{\rtf1\ansi Beta Srl\par}")
        Dim Documento As String = Path.Combine(Prg.Cartella, "Documenti", "A782", "2023 12", "Nota integrativa (951).Docx")
        If File.Exists(Documento) Then File.Delete(Documento)
        Dim Env As AppEnv = Prg.NuovoAppEnv(Programma.Azienda)
        Dim Main As Form = FinestraPrincipale()

        ' What F25 of the main window does.
        Dim f As New StampaWord
        f.MdiParent = Main
        f.AppEnv = Env
        f.Show()
        Attendi()
        Dim Righe As DataTable = CType(Membro(f, "prvParametriImportazione"), DEImportazioneTabelle).GetDataTable
        Assert.Equal({"A782 41 951 True"}, Righe.Select("Selezione = True").Select(Function(r) r("CodAzienda") & " " & r("BilancioID") & " " & r("NotaID") & " " & r("Selezione")).ToArray)
        Dim Messaggio As Text.StringBuilder = RispondiAlMessaggio(DialogResult.OK)
        CType(Membro(f, "Avanti"), Button).PerformClick()
        Attendi()

        Assert.Contains("Fine generazione", Messaggio.ToString)
        ' The company's template, then the note with its chapter headings taken off.
        Assert.Equal("Beta Srl|La societa opera nel commercio.|Criteri di valutazione.", Testo(Documento))

        ' Clicks on the row's Selezione clear and tick it; the second note of the balance, picked
        ' with the button of the row's Nota cell (opened by F2), is the one written.
        Scrivi("\Documenti\A782\Note\Nota952.rtf", "{\rtf1\ansi Seconda nota.\par}")
        Dim Griglia As AppComponents.AppGrid = Membro(f, "AppGrid1")
        Dim Riga As Integer = Enumerable.Range(0, Griglia.GridView2.RowCount).Single(Function(i) Griglia.GridView2.GetDataRow(i)("CodAzienda") = "A782")
        ClicCella(Griglia, 0, Riga, "Selezione")
        Assert.Empty(Righe.Select("Selezione = True"))
        ClicCella(Griglia, 0, Riga, "Selezione")
        Griglia.GridView2.FocusedRowHandle = Riga
        Griglia.GridView2.FocusedColumn = Griglia.GridView2.Columns("NotaDesc")
        GetType(DataGridView).GetMethod("ProcessDataGridViewKey", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Vista(Griglia, 0), {New KeyEventArgs(Keys.F2)})
        QuandoAperta(Of AppWindows.ZoomForm)(Sub(z) DoppioClicRiga(z.ZoomGrid.MasterView, "Codice", 952))
        PremiPulsante(Griglia.GridView2.ActiveEditor)
        Assert.Equal({"A782 952 Seconda nota"}, Righe.Select("Selezione = True").Select(Function(r) r("CodAzienda") & " " & r("NotaID") & " " & r("NotaDesc")).ToArray)
        Messaggio = RispondiAlMessaggio(DialogResult.OK)
        CType(Membro(f, "Avanti"), Button).PerformClick()
        Attendi()
        Assert.Equal("Beta Srl|Seconda nota.", Testo(Path.Combine(Prg.Cartella, "Documenti", "A782", "2023 12", "Seconda nota (952).Docx")))
        f.Close()
        Main.Close()
    End Sub

    ''' <summary>A company whose default balance has no note is passed over; the other company's note is still written.</summary>
    <Fact>
    Public Sub GenerazioneDocumenti_BilancioSenzaNotaSaltato()
        Dim Db782 As String = Programma.Database(Programma.AltraAzienda)
        Rettificato.Crea(Prg, Db782, 41, Programma.AltraAzienda)
        Programma.Esegui(Db782, "DELETE FROM Nota WHERE Codice IN (951, 952)",
                   "INSERT INTO Nota (Codice, Descrizione, CodEntitaColl, NomeFile, Tipo, TipoBilRif, DivisaTabRif) VALUES (951, 'Nota integrativa', 41, '\Documenti\A782\Note\Nota951.rtf', 1, 1, 1)")
        Scrivi("\Documenti\A782\Note\Nota951.rtf", "{\rtf1\ansi Nota.\par}")
        Scrivi("\Documenti\A782\Nota.Dotx", "{\rtf1\ansi Beta Srl\par}")
        Bilancio.Crea(Db, 35, TipoArrotondamento.Su_Conto, 2, "EUR")
        Programma.Esegui(Db, "UPDATE BilanciTeste SET Predefinito = 'F'", "UPDATE BilanciTeste SET Predefinito = 'T' WHERE Codice = 35")
        Dim Documento As String = Path.Combine(Prg.Cartella, "Documenti", "A782", "2023 12", "Nota integrativa (951).Docx")
        If File.Exists(Documento) Then File.Delete(Documento)
        Programma.Esegui(Programma.Catalogo, "UPDATE Aziende SET StrutturaID = 1, Tipo = 1 WHERE Codice IN (781, 782)")
        Dim Main As Form = FinestraPrincipale()
        Dim f As New StampaWord
        Try
            Assert.Contains("Fine generazione", Genera(f, Main))
            Assert.Equal("Beta Srl|Nota.", Testo(Documento))
        Finally
            Programma.Esegui(Programma.Catalogo, "UPDATE Aziende SET StrutturaID = NULL, Tipo = NULL WHERE Codice = 781")
            f.Close()
            Main.Close()
        End Try
    End Sub
    ''' <summary>
    ''' A table of the balance in the note (Tabella Bilancio) keeps in the .docx the width of its column A
    ''' (4 cm, as Righe/Colonne stores it); column B takes the rest of the 16 cm between the margins.
    ''' </summary>
    <Fact>
    Public Sub GenerazioneDocumenti_LarghezzaDiColonnaDellaTabella()
        Dim Db782 As String = Programma.Database(Programma.AltraAzienda)
        Rettificato.Crea(Prg, Db782, 41, Programma.AltraAzienda)
        Programma.Esegui(Programma.Catalogo, "UPDATE Aziende SET StrutturaID = 1, Tipo = 1 WHERE Codice = 782")
        Programma.Esegui(Db782, "DELETE FROM Nota WHERE Codice = 951", "DELETE FROM NotaCapitoli WHERE NotaID = 951",
                   "INSERT INTO Nota (Codice, Descrizione, CodEntitaColl, NomeFile, Tipo, TipoBilRif, DivisaTabRif) VALUES (951, 'Nota integrativa', 41, '\Documenti\A782\Note\Nota951.rtf', 1, 1, 1)",
                   "DELETE FROM TabelleTesta WHERE Codice = 9510", "DELETE FROM TabelleCelle WHERE Codice = 9510", "DELETE FROM TabelleCelleContTesto WHERE Codice = 9510", "DELETE FROM TabelleRigheCol WHERE Codice = 9510",
                   "INSERT INTO TabelleTesta (Codice, CodInterno, CodEntitaColl, Descrizione, Tipo, Natura, NumRighe, NumColonne, RiduzioneCifre, TraduzioneDefault, TipoBilRif) VALUES (9510, 'TAB1', 41, 'Prova', 2, 1, 2, 2, 0, 1, 1)",
                   "INSERT INTO TabelleCelle (Codice, PosRiga, PosCol, TipoContenuto, NumeroDecimali, AppCambioRidDec, Bordo) VALUES (9510, 1, 1, 1, -1, 'T', 0), (9510, 1, 2, 1, -1, 'T', 0), (9510, 2, 1, 1, -1, 'T', 0), (9510, 2, 2, 1, -1, 'T', 0)",
                   "INSERT INTO TabelleCelleContTesto (Codice, PosRiga, PosCol, CodTraduzione, Contenuto) VALUES (9510, 1, 1, 1, 'Voce'), (9510, 1, 2, 1, 'Importo')",
                   "INSERT INTO TabelleRigheCol (Codice, Tipo, Posizione, Dimensione, Bordo) VALUES (9510, 'C', 1, 4, 0)")
        ' The tag opens the note's text.
        Dim Xml As String = DocumentoDellaNota951("{\rtf1\ansi < Tabella Bilancio : TAB1 >\par Tabella\par}")
        ' 4 cm and 12 cm in twips.
        Assert.Equal({"2268", "6803"}, Text.RegularExpressions.Regex.Matches(Xml, "<w:gridCol w:w=""(\d+)""").Cast(Of Text.RegularExpressions.Match).Select(Function(m) m.Groups(1).Value).ToArray)
    End Sub

    ''' <summary>
    ''' A joined area of a note's table (columns 3 to 5 of six) holding column 4, hidden in print: once
    ''' column 4 is gone the area spans columns 3 and 5 and column 6 keeps a cell of its own.
    ''' </summary>
    <Fact>
    Public Sub GenerazioneDocumenti_UnioneConColonnaNascosta()
        Dim Db782 As String = Programma.Database(Programma.AltraAzienda)
        Rettificato.Crea(Prg, Db782, 41, Programma.AltraAzienda)
        Programma.Esegui(Programma.Catalogo, "UPDATE Aziende SET StrutturaID = 1, Tipo = 1 WHERE Codice = 782")
        Programma.Esegui(Db782, "DELETE FROM Nota WHERE Codice = 951", "DELETE FROM NotaCapitoli WHERE NotaID = 951",
                   "INSERT INTO Nota (Codice, Descrizione, CodEntitaColl, NomeFile, Tipo, TipoBilRif, DivisaTabRif) VALUES (951, 'Nota integrativa', 41, '\Documenti\A782\Note\Nota951.rtf', 1, 1, 1)",
                   "DELETE FROM TabelleTesta WHERE Codice = 9511", "DELETE FROM TabelleCelle WHERE Codice = 9511", "DELETE FROM TabelleRigheCol WHERE Codice = 9511", "DELETE FROM TabelleCelleUnione WHERE Codice = 9511",
                   "INSERT INTO TabelleTesta (Codice, CodInterno, CodEntitaColl, Descrizione, Tipo, Natura, NumRighe, NumColonne, RiduzioneCifre, TraduzioneDefault, TipoBilRif) VALUES (9511, 'TAB2', 41, 'Unione', 2, 1, 1, 6, 0, 1, 1)",
                   "INSERT INTO TabelleCelle (Codice, PosRiga, PosCol, TipoContenuto, NumeroDecimali, AppCambioRidDec, Bordo) VALUES (9511, 1, 1, 1, -1, 'T', 0), (9511, 1, 2, 1, -1, 'T', 0), (9511, 1, 3, 1, -1, 'T', 0), (9511, 1, 4, 1, -1, 'T', 0), (9511, 1, 5, 1, -1, 'T', 0), (9511, 1, 6, 1, -1, 'T', 0)",
                   "INSERT INTO TabelleRigheCol (Codice, Tipo, Posizione, TipoVisibilita, Bordo) VALUES (9511, 'C', 4, 2, 0)",
                   "INSERT INTO TabelleCelleUnione (Codice, PosRiga, PosCol, Larghezza, Lunghezza) VALUES (9511, 1, 3, 3, 1)")
        Dim Xml As String = DocumentoDellaNota951("{\rtf1\ansi < Tabella Bilancio : TAB2 >\par}")
        ' Four cells: columns 1 and 2, the area of two, column 6.
        Assert.Equal(4, Text.RegularExpressions.Regex.Matches(Xml, "<w:tc>").Count)
        Assert.Equal({"2"}, Text.RegularExpressions.Regex.Matches(Xml, "<w:gridSpan w:val=""(\d+)""").Cast(Of Text.RegularExpressions.Match).Select(Function(m) m.Groups(1).Value).ToArray)
    End Sub
End Class
