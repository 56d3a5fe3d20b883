''' <summary>
''' The notes of a balance, as GestioneRettificato opens them with its Nota button: the list of the
''' balance's notes, a new note made from the standard note of the structure, its text opened in the
''' editor, a note deleted, a note exported and imported again.
''' </summary>
<Collection("Ambiente")>
Public Class NotaTests
    ''' <summary>
    ''' Test-class instance of the Ambiente collection's shared fixture, so the databases and folder
    ''' it points at outlive a single test.
    ''' </summary>
    Private ReadOnly Amb As Ambiente

    Public Sub New(ByVal Amb As Ambiente)
        Me.Amb = Amb
        ' xUnit builds a new instance for every test, so these four deletes empty the company's
        ' notes, chapters, table headers and table cell texts before each test. The catalogue is
        ' not touched here, which is why tests that write there remove their own rows.
        Ambiente.Esegui(Ambiente.Azienda, "DELETE FROM Nota", "DELETE FROM NotaCapitoli", "DELETE FROM TabelleTesta", "DELETE FROM TabelleCelleContTesto")
    End Sub

    ''' <summary>
    ''' The window as OpenFormNotaStd of GestioneRettificato fills it for balance 10.
    ''' </summary>
    Private Function ApriNote(ByVal Env As AppEnv) As Nota
        ' Every property is set before Show, so the window loads with them. The rows it lists and
        ' writes carry CodEntitaColl equal to Ambiente.Bilancio, 10 in the expected rows below.
        Dim Finestra As New Nota(Env.EnvLanguage)
        Finestra.TipoNota = AppDBBaseClass.Nota.TipoNota.Locale
        Finestra.CodEntitaColl = Ambiente.Bilancio
        Finestra.TipoBilancio = 1
        Finestra.CodiceStruttura = Ambiente.Struttura
        Finestra.AppEnv = Env
        Finestra.TestaBilancioColl = Amb.TestaBilancio(Env, Ambiente.Bilancio)
        ' Items 1 and 2 are the reference-balance choices. A new note saved with leTipoBilRif set
        ' to 2 is expected to have TipoBilRif 2 in its row.
        Finestra.BilancioRif.Add(New AppObject.ValueDescriptionItem(1S, "Bilancio"))
        Finestra.BilancioRif.Add(New AppObject.ValueDescriptionItem(2S, "Bilancio Rettificato"))
        Finestra.Show()
        Attendi()
        ' The window is returned still open; callers dispose it with Using so a later
        ' Application.OpenForms lookup does not find it.
        Return Finestra
    End Function

    ''' <summary>
    ''' The balance screen, opened as the main window opens it with the XBRL handling on, opens the notes of
    ''' the balance chosen with its Nota button and the XBRL notes of an XBRL balance with its Nota XBRL one.
    ''' </summary>
    <Fact>
    Public Sub NoteDalBilancioRettificato()
        Dim Env As AppEnv = Amb.NuovoAppEnv()
        ' Note 700 gives balance 10 exactly one note, so the notes window opened from row 10 must
        ' list that one row.
        NotaEsistente()
        ' With XBRL handling on, the Nota XBRL button clicked below is expected to open
        ' frmNotaXBRL.
        Env.GestioneXBRL = True
        Using Rettificato As New GestioneRettificato(Env.EnvLanguage)
            Rettificato.AppEnv = Env
            Rettificato.Show()
            Attendi()
            Dim Vista As DevExpress.XtraGrid.Views.Grid.GridView = Rettificato.ListGrid.GridView2
            ' Riga maps the balance code to its grid row, so the test does not depend on the order
            ' the grid shows balances in.
            Vista.FocusedRowHandle = Riga(Vista, 10)
            Clicca(Rettificato, "Nota")
            ' Single fails if the click opened no notes window or more than one; Using closes it
            ' before the XBRL window is looked up.
            Using Note As Nota = Application.OpenForms.OfType(Of Nota).Single
                Attendi()
                ' Together with the row count: the first row is note 700 and it is the only row.
                Assert.Equal({700}, {CInt(Note.ListGrid.GridView2.GetDataRow(0)("Codice"))})
                Assert.Equal(1, Note.ListGrid.GridView2.RowCount)
            End Using

            ' The XBRL window is opened from balance 11; the asserted 41 and 10 are the taxonomy
            ' and source-balance codes it must carry for that balance.
            Vista.FocusedRowHandle = Riga(Vista, 11)
            Clicca(Rettificato, "Nota XBRL")
            Using NoteXBRL As frmNotaXBRL = Application.OpenForms.OfType(Of frmNotaXBRL).Single
                Attendi()
                Assert.Equal(41, NoteXBRL.CodTassonomia)
                Assert.Equal(10, NoteXBRL.CodBilSrcRicl)
            End Using
        End Using
    End Sub

    Private Function Riga(ByVal Vista As DevExpress.XtraGrid.Views.Grid.GridView, ByVal Codice As Integer) As Integer
        ' Linear scan of the loaded rows that returns the first index whose Codice matches. It
        ' throws when none matches, so a missing row fails at the lookup instead of leaving
        ' another row focused.
        For i As Integer = 0 To Vista.RowCount - 1
            If CInt(Vista.GetDataRow(i)("Codice")) = Codice Then Return i
        Next
        Throw New ArgumentException(Codice.ToString)
    End Function

    <Fact>
    Public Sub NuovaNota_CopiataDallaNotaStandard()
        Dim Env As AppEnv = Amb.NuovoAppEnv()
        Using Finestra As Nota = ApriNote(Env)
            Clicca(Finestra, "Inserisci")
            Scrivi(Campo(Of DorleMex.XtraEditors.BaseEdit)(Finestra, "txtDescrizione"), "Nota integrativa 2024")
            Scrivi(Campo(Of DorleMex.XtraEditors.BaseEdit)(Finestra, "leTipoBilRif"), 2S)
            Scrivi(Campo(Of DorleMex.XtraEditors.BaseEdit)(Finestra, "leNotaStandard"), Ambiente.NotaStandard)
            Clicca(Finestra, "Conferma")
        End Using

        ' The catalogue counter with ID 10 is read after the save and must equal the new note's
        ' code, so the counter holds the last note code handed out.
        Dim Codice As Integer = CInt(Ambiente.Righe(Ambiente.Catalogo, "SELECT Valore FROM Contatori WHERE ID = 10")(0))
        ' Each expected row holds its columns separated by single spaces. Here: the new code, the
        ' typed description, balance 10, a file named BN plus the code, Tipo 1, TipoBilRif 2 from
        ' leTipoBilRif, and CodNotaColl pointing at the chosen standard note.
        Assert.Equal({Codice & " Nota integrativa 2024 10 \Strutture Base\Nota\NT1\BN" & Codice & ".rtf 1 2 5001"}, _
                     Ambiente.Righe(Ambiente.Azienda, "SELECT Codice, Descrizione, CodEntitaColl, NomeFile, Tipo, TipoBilRif, CodNotaColl FROM Nota"))
        ' The text of the standard note's file must have been copied into the new note's file.
        Assert.Contains("Criteri di valutazione del bilancio.", File.ReadAllText(Path.Combine(Amb.Cartella, "Strutture Base", "Nota", "NT1", "BN" & Codice & ".rtf")))
        ' The standard note's chapters are copied under the new code and are checked in Capitolo
        ' order.
        Assert.Equal({"1 Criteri di valutazione", "2 Movimenti delle immobilizzazioni"}, Ambiente.Righe(Ambiente.Azienda, "SELECT Capitolo, Descrizione FROM NotaCapitoli WHERE NotaID = " & Codice & " ORDER BY Capitolo"))
        ' The standard note's table IMM is copied as one header for balance 10 with Tipo 1, and
        ' its cell text is Terreni. The inner join means a header without cells would not match.
        Assert.Equal({"IMM 10 1 Terreni"}, Ambiente.Righe(Ambiente.Azienda, "SELECT T.CodInterno, T.CodEntitaColl, T.Tipo, C.Contenuto FROM TabelleTesta T INNER JOIN TabelleCelleContTesto C ON C.Codice = T.Codice"))
    End Sub

    ''' <summary>
    ''' Without a standard note the new note gets an empty document and nothing else.
    ''' </summary>
    <Fact>
    Public Sub NuovaNota_SenzaNotaStandard_DocumentoVuoto()
        Dim Env As AppEnv = Amb.NuovoAppEnv()
        Using Finestra As Nota = ApriNote(Env)
            Clicca(Finestra, "Inserisci")
            Scrivi(Campo(Of DorleMex.XtraEditors.BaseEdit)(Finestra, "txtDescrizione"), "Nota libera")
            Clicca(Finestra, "Conferma")
        End Using

        ' Kept as a string because it is only used in the file name; the constructor emptied the
        ' table, so this is the one note saved.
        Dim Codice As String = Ambiente.Righe(Ambiente.Azienda, "SELECT Codice FROM Nota")(0)
        Dim Testo As New AppComponents.EnhRichTextBox
        Testo.LoadFile(Path.Combine(Amb.Cartella, "Strutture Base", "Nota", "NT1", "BN" & Codice & ".rtf"))
        ' Reading the loaded file's plain text shows that the document exists and holds nothing
        ' but whitespace.
        Assert.Equal("", Testo.Text.Trim)
        ' Without a standard note nothing else is copied: no chapters and no tables.
        Assert.Empty(Ambiente.Righe(Ambiente.Azienda, "SELECT Capitolo FROM NotaCapitoli"))
        Assert.Empty(Ambiente.Righe(Ambiente.Azienda, "SELECT Codice FROM TabelleTesta"))
    End Sub

    ''' <summary>
    ''' A table of the standard note that the balance already has is not copied a second time.
    ''' </summary>
    <Fact>
    Public Sub NuovaNota_TabelleGiaPresentiNonRicopiate()
        Dim Env As AppEnv = Amb.NuovoAppEnv()
        ' Balance 10 already owns a table with CodInterno IMM, the same internal code as the
        ' standard note's table.
        Ambiente.Esegui(Ambiente.Azienda, "INSERT INTO TabelleTesta (Codice, CodInterno, CodEntitaColl, Descrizione, Tipo, Natura, NumRighe, NumColonne) VALUES (9301, 'IMM', 10, 'Immobilizzazioni', 1, 1, 2, 2)")
        Using Finestra As Nota = ApriNote(Env)
            Clicca(Finestra, "Inserisci")
            Scrivi(Campo(Of DorleMex.XtraEditors.BaseEdit)(Finestra, "txtDescrizione"), "Seconda nota")
            Scrivi(Campo(Of DorleMex.XtraEditors.BaseEdit)(Finestra, "leNotaStandard"), Ambiente.NotaStandard)
            Clicca(Finestra, "Conferma")
        End Using

        ' Only the existing header 9301 remains, so no second IMM header was added. The two
        ' chapters are still copied.
        Assert.Equal({"9301 IMM"}, Ambiente.Righe(Ambiente.Azienda, "SELECT Codice, CodInterno FROM TabelleTesta"))
        Assert.Equal(2, Ambiente.Righe(Ambiente.Azienda, "SELECT Capitolo FROM NotaCapitoli").Length)
    End Sub

    ''' <summary>
    ''' A note whose file is gone shows the error and opens no editor.
    ''' </summary>
    <Fact>
    Public Sub Testo_FileMancante_EditorNonAperto()
        Dim Env As AppEnv = Amb.NuovoAppEnv()
        ' Filled by the message-box handler below and checked after the window is closed.
        Dim Messaggio As String = ""
        NotaEsistente()
        ' The note row still names BN700.rtf while the file itself is removed.
        File.Delete(Path.Combine(Amb.Cartella, "Strutture Base", "Nota", "NT1", "BN700.rtf"))
        Using Finestra As Nota = ApriNote(Env)
            ' Registered before the click so the error box that Testo raises is handled: its text
            ' is kept and it is closed with OK, letting the click return.
            AllaProssima("MessageBox", Sub(f)
                                           Messaggio = TestoMessaggio(f)
                                           f.DialogResult = DialogResult.OK
                                       End Sub)
            Clicca(Finestra, "Testo")
            ' No editor window may be open after the failed open.
            Assert.Empty(Application.OpenForms.OfType(Of frmNota))
        End Using
        Assert.Contains("Errore durante l'apertura del documento.", Messaggio)
    End Sub

    ''' <summary>
    ''' Note 700 of balance 10 with its two chapters, its table and its file.
    ''' </summary>
    Private Sub NotaEsistente()
        ' Note 700 names its file by a path relative to the folder, which File.WriteAllText below
        ' creates under Amb.Cartella. Its chapters are keyed by NotaID, and table 9101 CRED, with
        ' one cell, belongs to balance 10 rather than to the note.
        Ambiente.Esegui(Ambiente.Azienda, _
            "INSERT INTO Nota (Codice, Descrizione, CodEntitaColl, NomeFile, Tipo, TipoBilRif, DivisaTabRif) VALUES (700, 'Nota 2024', 10, '\Strutture Base\Nota\NT1\BN700.rtf', 1, 1, 1)", _
            "INSERT INTO NotaCapitoli (NotaID, Capitolo, Descrizione) VALUES (700, '1', 'Premessa')", _
            "INSERT INTO NotaCapitoli (NotaID, Capitolo, Descrizione) VALUES (700, '2', 'Criteri')", _
            "INSERT INTO TabelleTesta (Codice, CodInterno, CodEntitaColl, Descrizione, Tipo, Natura, NumRighe, NumColonne, TraduzioneDefault) VALUES (9101, 'CRED', 10, 'Crediti', 2, 1, 1, 1, 1)", _
            "INSERT INTO TabelleCelleContTesto (Codice, PosRiga, PosCol, CodTraduzione, Contenuto) VALUES (9101, 1, 1, 1, 'Clienti')")
        ' The text ends with the marker < Tabella : CRED >, which names the table by its
        ' CodInterno; the export test expects it back unchanged.
        File.WriteAllText(Path.Combine(Amb.Cartella, "Strutture Base", "Nota", "NT1", "BN700.rtf"), _
            "{\rtf1\ansi\deff0{\fonttbl{\f0 Arial;}}\f0\fs20 Il bilancio chiude in utile.\par < Tabella : CRED >\par}")
    End Sub

    <Fact>
    Public Sub NotaEliminata_ConCapitoliEFile()
        Dim Env As AppEnv = Amb.NuovoAppEnv()
        NotaEsistente()
        Using Finestra As Nota = ApriNote(Env)
            ' The answer is queued before the click so the delete confirmation gets Yes.
            Rispondi(DialogResult.Yes)
            Clicca(Finestra, "Elimina")
        End Using

        Assert.Empty(Ambiente.Righe(Ambiente.Azienda, "SELECT Codice FROM Nota"))
        Assert.Empty(Ambiente.Righe(Ambiente.Azienda, "SELECT Capitolo FROM NotaCapitoli"))
        Assert.False(File.Exists(Path.Combine(Amb.Cartella, "Strutture Base", "Nota", "NT1", "BN700.rtf")))
        ' The table survives the delete because it is tied to balance 10, not to the note.
        Assert.Equal({"CRED"}, Ambiente.Righe(Ambiente.Azienda, "SELECT CodInterno FROM TabelleTesta"))
    End Sub

    ''' <summary>
    ''' A note exported with its text, chapters and the balance's tables comes back under a new code,
    ''' with a new file of the same text and its chapters and tables moved onto it.
    ''' </summary>
    <Fact>
    Public Sub NotaEsportataEReimportata()
        Dim Env As AppEnv = Amb.NuovoAppEnv()
        Dim FileNota As String = Path.Combine(Amb.Cartella, "Nota700.xml")
        NotaEsistente()
        Using Finestra As Nota = ApriNote(Env)
            Finestra.Esporta(FileNota)
        End Using
        ' This is the same clean-up as the constructor, so the import has to recreate the note,
        ' chapters, table header and cell from the file alone.
        Ambiente.Esegui(Ambiente.Azienda, "DELETE FROM Nota", "DELETE FROM NotaCapitoli", "DELETE FROM TabelleTesta", "DELETE FROM TabelleCelleContTesto")
        Using Finestra As Nota = ApriNote(Env)
            Finestra.Importa(FileNota)
            Assert.Equal(1, Finestra.ListGrid.GridView2.RowCount)
        End Using

        ' The import gives the note a new code from counter 10, which is why the expected file
        ' name and chapters use Codice instead of 700.
        Dim Codice As String = Ambiente.Righe(Ambiente.Catalogo, "SELECT Valore FROM Contatori WHERE ID = 10")(0)
        Assert.Equal({Codice & " Nota 2024 10 \Strutture Base\Nota\NT1\BN" & Codice & ".rtf"}, Ambiente.Righe(Ambiente.Azienda, "SELECT Codice, Descrizione, CodEntitaColl, NomeFile FROM Nota"))
        Assert.Equal({"1 Premessa", "2 Criteri"}, Ambiente.Righe(Ambiente.Azienda, "SELECT Capitolo, Descrizione FROM NotaCapitoli WHERE NotaID = " & Codice & " ORDER BY Capitolo"))
        Assert.Equal({"CRED 10 Clienti"}, Ambiente.Righe(Ambiente.Azienda, "SELECT T.CodInterno, T.CodEntitaColl, C.Contenuto FROM TabelleTesta T INNER JOIN TabelleCelleContTesto C ON C.Codice = T.Codice"))
        Dim Testo As New AppComponents.EnhRichTextBox
        Testo.LoadFile(Path.Combine(Amb.Cartella, "Strutture Base", "Nota", "NT1", "BN" & Codice & ".rtf"))
        ' The plain text separates its paragraphs with vbLf. Trailing line feeds are trimmed
        ' before comparing, and the table marker must survive the round trip.
        Assert.Equal("Il bilancio chiude in utile." & vbLf & "< Tabella : CRED >", Testo.Text.TrimEnd(ControlChars.Lf))
    End Sub

    ''' <summary>A note is exported while two structures of the global database share one code.</summary>
    <Fact>
    Public Sub NotaEsportata_DueStruttureConLoStessoCodice()
        Dim FileNota As String = Path.Combine(Amb.Cartella, "Nota700S.xml")
        ' Deleted first so the File.Exists check at the end proves that this export wrote the
        ' file; File.Delete does nothing when the file is absent.
        File.Delete(FileNota)
        NotaEsistente()
        ' A second catalogue structure, code 3, gets CodStruttura S1, so during the export two
        ' structures share one code.
        Ambiente.Esegui(Ambiente.Catalogo, "INSERT INTO StruttureTeste (Codice, CodStruttura, DescStruttura, CodTradDef, TabellaGlobale) VALUES (3, 'S1', 'Copia', 1, 'T')")
        Try
            Using Finestra As Nota = ApriNote(Amb.NuovoAppEnv())
                Finestra.Esporta(FileNota)
            End Using
        Finally
            ' Removed whatever happens, because the catalogue is shared and the constructor does
            ' not clear it.
            Ambiente.Esegui(Ambiente.Catalogo, "DELETE FROM StruttureTeste WHERE Codice = 3")
        End Try
        Assert.True(File.Exists(FileNota))
    End Sub

    ''' <summary>
    ''' Strutture › Note standard: a standard note of structure 1 made in the global database, its text typed in
    ''' the editor; a new note of balance 10 chosen with it gets that text.
    ''' </summary>
    <Fact>
    Public Sub NotaStandardDellaStruttura_TestoNellaNuovaNota()
        Dim Env As AppEnv = Amb.NuovoAppEnv()
        ' The standard note is created through Strutture › Note standard, in the catalogue under
        ' the structure focused below.
        Using Strutture As New StruttureTeste
            Strutture.AppEnv = Env
            Strutture.Show()
            Attendi()
            Strutture.ListGrid.GridView2.FocusedRowHandle = Riga(Strutture.ListGrid.GridView2, Ambiente.Struttura)
            Clicca(Strutture, "Note standard")
            Using Standard As Nota = Application.OpenForms.OfType(Of Nota).Single
                Attendi()
                Clicca(Standard, "Inserisci")
                Scrivi(Campo(Of DorleMex.XtraEditors.BaseEdit)(Standard, "txtDescrizione"), "Fatti di rilievo")
                Clicca(Standard, "Conferma")
                Clicca(Standard, "Testo")
                Dim Editor As frmNota = Application.OpenForms.OfType(Of frmNota).Single
                ' The editor's title shows that it is editing a standard note.
                Assert.Equal("Dettaglio Nota standard", Editor.Text)
                ' The text is typed at the caret of the empty new document and saved with the
                ' iSave bar item before the editor closes.
                Editor.rtPad.SelectedText = "Nessun fatto di rilievo dopo la chiusura."
                Clicca(Voce(Of DorleMex.XtraBars.BarItem)(Editor, "iSave"))
                Editor.Close()
            End Using
        End Using
        ' The catalogue row of the standard note just made: Tipo 4, structure 1, found by its
        ' description.
        Dim Codice As Integer = CInt(Ambiente.Righe(Ambiente.Catalogo, "SELECT Codice FROM Nota WHERE Tipo = 4 AND CodEntitaColl = 1 AND Descrizione = 'Fatti di rilievo'")(0))

        Using Finestra As Nota = ApriNote(Env)
            Clicca(Finestra, "Inserisci")
            Scrivi(Campo(Of DorleMex.XtraEditors.BaseEdit)(Finestra, "txtDescrizione"), "Nota con i fatti di rilievo")
            ' The new company note takes that code as its standard note.
            Scrivi(Campo(Of DorleMex.XtraEditors.BaseEdit)(Finestra, "leNotaStandard"), Codice)
            Clicca(Finestra, "Conferma")
        End Using
        ' The catalogue note is removed once the company note has copied it; the checks below read
        ' only the company row and its file.
        Ambiente.Esegui(Ambiente.Catalogo, "DELETE FROM Nota WHERE Codice = " & Codice)

        Dim Nuova As String = Ambiente.Righe(Ambiente.Azienda, "SELECT Codice FROM Nota")(0)
        Dim Testo As New AppComponents.EnhRichTextBox
        Testo.LoadFile(Path.Combine(Amb.Cartella, "Strutture Base", "Nota", "NT1", "BN" & Nuova & ".rtf"))
        ' The company note's file holds exactly the typed text.
        Assert.Equal("Nessun fatto di rilievo dopo la chiusura.", Testo.Text.Trim)
    End Sub

End Class
