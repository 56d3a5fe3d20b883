''' <summary>
''' The text of a note in the editor frmNota, opened from the list of the balance's notes.
''' </summary>
<Collection("Ambiente")>
Public Class EditorTests
    ''' <summary>
    ''' Fixture shared by the "Ambiente" collection: program folder (Cartella), session builder and
    ''' balance header row.
    ''' </summary>
    Private ReadOnly Amb As Ambiente

    Public Sub New(ByVal Amb As Ambiente)
        Me.Amb = Amb
        ' xUnit builds a new instance for each test, so every test starts from note 700 with
        ' chapters 1 and 2 and no company tables. Tests that need the table CRED (9101) insert it
        ' themselves; deleting TabelleTesta here keeps that insert from colliding with an earlier
        ' test.
        Ambiente.Esegui(Ambiente.Azienda, "DELETE FROM Nota", "DELETE FROM NotaCapitoli", "DELETE FROM TabelleTesta", "DELETE FROM TabelleCelleContTesto")
        Ambiente.Esegui(Ambiente.Azienda, _
            "INSERT INTO Nota (Codice, Descrizione, CodEntitaColl, NomeFile, Tipo, TipoBilRif, DivisaTabRif) VALUES (700, 'Nota 2024', 10, '\Strutture Base\Nota\NT1\BN700.rtf', 1, 1, 1)", _
            "INSERT INTO NotaCapitoli (NotaID, Capitolo, Descrizione) VALUES (700, '1', 'Premessa')", _
            "INSERT INTO NotaCapitoli (NotaID, Capitolo, Descrizione) VALUES (700, '2', 'Criteri')")
        ' The file that NomeFile of note 700 points to is rewritten for each test, so text saved
        ' or overwritten by one test does not reach the next. "bilancio" stands at offsets 3 and
        ' 32, which the find and bookmark tests rely on.
        File.WriteAllText(Path.Combine(Amb.Cartella, "Strutture Base", "Nota", "NT1", "BN700.rtf"), _
            "{\rtf1\ansi\deff0{\fonttbl{\f0 Arial;}}\f0\fs20 Il bilancio chiude in utile. Il bilancio e' redatto in euro.\par}")
    End Sub

    ''' <summary>
    ''' Opens the list of local notes of balance 10 in structure 1 and returns it shown, so the
    ''' caller can press Testo and dispose the form through Using.
    ''' </summary>
    Private Function ApriNote(ByVal Env As AppEnv) As Nota
        Dim Finestra As New Nota(Env.EnvLanguage)
        Finestra.TipoNota = AppDBBaseClass.Nota.TipoNota.Locale
        Finestra.CodEntitaColl = Ambiente.Bilancio
        Finestra.TipoBilancio = 1
        Finestra.CodiceStruttura = Ambiente.Struttura
        Finestra.AppEnv = Env
        ' The header row is read from the balances of the session's current period, so the session
        ' must already have period 12/2024 set, as NuovoAppEnv does.
        Finestra.TestaBilancioColl = Amb.TestaBilancio(Env, Ambiente.Bilancio)
        Finestra.Show()
        Attendi()
        Return Finestra
    End Function

    ''' <summary>
    ''' One full editing pass: caret at the end, page break, start of a section, table tag, then
    ''' replace all and save. The file is then read back from disk.
    ''' </summary>
    <Fact>
    Public Sub Testo_ApertoModificatoESalvato()
        Dim Env As AppEnv = Amb.NuovoAppEnv()
        ' CRED is tied to CodEntitaColl 10, the balance opened, so the table picker lists it, and
        ' it is the row the double click on ZoomGrid takes.
        Ambiente.Esegui(Ambiente.Azienda, "INSERT INTO TabelleTesta (Codice, CodInterno, CodEntitaColl, Descrizione, Tipo, Natura, NumRighe, NumColonne) VALUES (9101, 'CRED', 10, 'Crediti', 2, 1, 2, 2)")
        Using Note As Nota = ApriNote(Env)
            Clicca(Note, "Testo")
            Dim Editor As frmNota = Application.OpenForms.OfType(Of frmNota).Single
            Dim Testo As AppComponents.EnhRichTextBox = Editor.rtPad
            Testo.Select(Testo.TextLength, 0)
            Clicca(Voce(Of DorleMex.XtraBars.BarItem)(Editor, "SaltoPagina"))

            ' The handler is set before the click that opens the picker, because the picker
            ' blocks. Index 1 of lstCapitoli is chapter 2, Criteri, as the expected "< Inizio
            ' Sezione : Criteri >" shows.
            AllaProssima("SelezionaCapitoli", Sub(f)
                                                  Campo(Of ListBox)(f, "lstCapitoli").SelectedIndex = 1
                                                  Campo(Of Button)(f, "btnOK").PerformClick()
                                              End Sub)
            Clicca(Voce(Of DorleMex.XtraBars.BarItem)(Editor, "Sezione"))

            AllaProssima("SelezionaTabella", Sub(f)
                                                 DoppioClic(Voce(Of AppComponents.AppGrid)(f, "ZoomGrid"))
                                             End Sub)
            Clicca(Voce(Of DorleMex.XtraBars.BarItem)(Editor, "Tabella"))

            Clicca(Voce(Of DorleMex.XtraBars.BarItem)(Editor, "iReplace"))
            Dim Sostituisci As frmReplace = Application.OpenForms.OfType(Of frmReplace).Single
            Campo(Of TextBox)(Sostituisci, "txtTrova").Text = "bilancio"
            Campo(Of TextBox)(Sostituisci, "txtSostituisci").Text = "rendiconto"
            ' The OK answer is set before Sostituisci tutto is pressed, so a dialog raised by the
            ' click does not stop the test.
            Rispondi(DialogResult.OK)
            Campo(Of Button)(Sostituisci, "btnSostituisciTutto").PerformClick()
            Sostituisci.Close()

            Clicca(Voce(Of DorleMex.XtraBars.BarItem)(Editor, "iSave"))
            Editor.Close()
        End Using

        ' A separate rich text box loads the saved file, so the assertion checks what reached the
        ' disk and not the editor's buffer. Trailing line feeds are trimmed because the final \par
        ' adds one.
        Dim Salvato As New AppComponents.EnhRichTextBox
        Salvato.LoadFile(Path.Combine(Amb.Cartella, "Strutture Base", "Nota", "NT1", "BN700.rtf"))
        Assert.Equal("Il rendiconto chiude in utile. Il rendiconto e' redatto in euro." & vbLf & _
                     "< Interruzione di Pagina >" & vbLf & "< Inizio Sezione : Criteri >" & vbLf & "< Tabella : CRED >", Salvato.Text.TrimEnd(ControlChars.Lf))
    End Sub

    ''' <summary>
    ''' Tabella after the picker of Tabella Bilancio was closed with no choice puts in a plain table tag.
    ''' </summary>
    <Fact>
    Public Sub Tabella_DopoTabellaBilancioAnnullata()
        Dim Env As AppEnv = Amb.NuovoAppEnv()
        Ambiente.Esegui(Ambiente.Azienda, "INSERT INTO TabelleTesta (Codice, CodInterno, CodEntitaColl, Descrizione, Tipo, Natura, NumRighe, NumColonne) VALUES (9101, 'CRED', 10, 'Crediti', 2, 1, 2, 2)")
        Using Note As Nota = ApriNote(Env)
            Clicca(Note, "Testo")
            Dim Editor As frmNota = Application.OpenForms.OfType(Of frmNota).Single
            Editor.rtPad.Select(Editor.rtPad.TextLength, 0)
            ' The first handler closes, with no choice, the picker opened by TabellaBilSoc. The
            ' second serves the picker that Tabella opens next. The check is that the cancelled
            ' choice does not stop the plain table tag.
            AllaProssima("SelezionaTabella", Sub(f) f.Close())
            Clicca(Voce(Of DorleMex.XtraBars.BarItem)(Editor, "TabellaBilSoc"))
            AllaProssima("SelezionaTabella", Sub(f) DoppioClic(Voce(Of AppComponents.AppGrid)(f, "ZoomGrid")))
            Clicca(Voce(Of DorleMex.XtraBars.BarItem)(Editor, "Tabella"))
            Assert.EndsWith("< Tabella : CRED >", Editor.rtPad.Text.TrimEnd(ControlChars.Lf))
            ' Declines the question raised when the changed editor closes, so nothing is saved
            ' over the note's file.
            Rispondi(DialogResult.No)
            Editor.Close()
        End Using
    End Sub

    ''' <summary>
    ''' A section added in the sections window of the editor takes the next free number and appears in the
    ''' editor's list of sections.
    ''' </summary>
    <Fact>
    Public Sub Sezioni_NuovaSezione()
        Dim Env As AppEnv = Amb.NuovoAppEnv()
        Using Note As Nota = ApriNote(Env)
            Clicca(Note, "Testo")
            Dim Editor As frmNota = Application.OpenForms.OfType(Of frmNota).Single
            ' The sections window opens without blocking, so it is then found among the open
            ' forms.
            Clicca(Voce(Of DorleMex.XtraBars.BarItem)(Editor, "GestioneCapitoli"))
            Dim Sezioni As Capitoli = Application.OpenForms.OfType(Of Capitoli).Single
            Attendi()
            Clicca(Sezioni, "Inserisci")
            ' The next free number is 3 because the constructor left chapters 1 and 2.
            Assert.Equal("3", Campo(Of DorleMex.XtraEditors.BaseEdit)(Sezioni, "Capitolo").Text)
            Scrivi(Campo(Of DorleMex.XtraEditors.BaseEdit)(Sezioni, "Descrizione"), "Fatti successivi")
            Clicca(Sezioni, "Conferma")
            Sezioni.Close()
            ' The data source of the editor's section lookup. Three rows show that the new chapter
            ' reached the open editor without reopening it.
            Dim Elenco As DataTable = Voce(Of DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit)(Editor, "RepositoryItemLookUpEdit1").Properties.LookUpData.DataSource
            Assert.Equal(3, Elenco.Rows.Count)
            Editor.Close()
        End Using

        ' Reads the table back to prove the new chapter was stored with its description, next to
        ' the two the constructor made.
        Assert.Equal({"1 Premessa", "2 Criteri", "3 Fatti successivi"}, Ambiente.Righe(Ambiente.Azienda, "SELECT Capitolo, Descrizione FROM NotaCapitoli WHERE NotaID = 700 ORDER BY Capitolo"))
    End Sub

    ''' <summary>
    ''' A section put in with Inserisci › Sezione is found by choosing it in the editor's Sezioni list.
    ''' </summary>
    <Fact>
    Public Sub Sezioni_SceltaNellElencoPortaAllaSezione()
        Dim Env As AppEnv = Amb.NuovoAppEnv()
        Using Note As Nota = ApriNote(Env)
            Clicca(Note, "Testo")
            Dim Editor As frmNota = Application.OpenForms.OfType(Of frmNota).Single
            Editor.rtPad.Select(Editor.rtPad.TextLength, 0)
            ' Chooses chapter 2, Criteri, whose start tag goes in at the end of the text.
            AllaProssima("SelezionaCapitoli", Sub(f)
                                                  Campo(Of ListBox)(f, "lstCapitoli").SelectedIndex = 1
                                                  Campo(Of Button)(f, "btnOK").PerformClick()
                                              End Sub)
            Clicca(Voce(Of DorleMex.XtraBars.BarItem)(Editor, "Sezione"))
            ' The caret goes back to offset 0, so only the choice from the list can move it to the
            ' tag.
            Editor.rtPad.Select(0, 0)
            Dim Elenco As DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit = Voce(Of DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit)(Editor, "RepositoryItemLookUpEdit1")
            ' The value is set and then CloseUp is raised with it, as when the user picks from the
            ' open list. The closing of the list is what moves the caret.
            Voce(Of DorleMex.XtraBars.BarEditItem)(Editor, "ElencoCapitoli").EditValue = "2"
            Elenco.Properties.RaiseCloseUp(Elenco, "2")
            ' The caret must land on the start of the section tag that was inserted.
            Assert.Equal(Editor.rtPad.Text.IndexOf("< Inizio Sezione :"), Editor.rtPad.SelectionStart)
            Rispondi(DialogResult.No)
            Editor.Close()
        End Using
    End Sub

    ''' <summary>
    ''' A formula written in the formula window of the balance goes in as a formula tag at the caret.
    ''' </summary>
    <Fact>
    Public Sub Formula_TagInserito()
        Dim Env As AppEnv = Amb.NuovoAppEnv()
        Using Note As Nota = ApriNote(Env)
            Clicca(Note, "Testo")
            Dim Editor As frmNota = Application.OpenForms.OfType(Of frmNota).Single
            Editor.rtPad.Select(Editor.rtPad.TextLength, 0)
            ' The handler writes the formula into MemoEdit2 and closes the window. The text
            ' present at closing is what the editor puts in.
            AllaProssima("FormulaSintassi", Sub(f)
                                                Voce(Of DorleMex.XtraEditors.MemoEdit)(f, "MemoEdit2").Text = "Saldo('10')"
                                                f.Close()
                                            End Sub)
            Clicca(Voce(Of DorleMex.XtraBars.BarItem)(Editor, "Formula"))
            ' The tag comes last because the caret was moved to the end before Formula was
            ' pressed.
            Assert.EndsWith("< Formula : Saldo('10') >", Editor.rtPad.Text)
            Rispondi(DialogResult.No)
            Editor.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Genera Nota gives each of two formulas that stand side by side its own value, just past its tag.
    ''' </summary>
    <Fact>
    Public Sub GeneraNota_DueFormuleAffiancate()
        Dim Env As AppEnv = Amb.NuovoAppEnv()
        ' Overwrites the file before the note opens, so the editor loads two formula tags with
        ' nothing between them. Each expected value (2+3 gives 5, 200+15 gives 215) must follow
        ' its own tag and not pile up after the last one.
        File.WriteAllText(Path.Combine(Amb.Cartella, "Strutture Base", "Nota", "NT1", "BN700.rtf"), _
            "{\rtf1\ansi\deff0{\fonttbl{\f0 Arial;}}\f0\fs20 Totale: < Formula : Testo;2+3 >< Formula : Testo;200+15 >\par}")
        Using Note As Nota = ApriNote(Env)
            Clicca(Note, "Testo")
            Dim Editor As frmNota = Application.OpenForms.OfType(Of frmNota).Single
            Clicca(Voce(Of DorleMex.XtraBars.BarItem)(Editor, "GeneraNota"))
            Assert.Equal("Totale: < Formula : Testo;2+3 ><5>< Formula : Testo;200+15 ><215>", Editor.rtPad.Text.TrimEnd(ControlChars.Lf))
            Rispondi(DialogResult.No)
            Editor.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Find goes on from the caret, starts again from the top past the last match and tells when the
    ''' text is not there.
    ''' </summary>
    <Fact>
    Public Sub Trova_RiprendeDallInizio()
        Dim Env As AppEnv = Amb.NuovoAppEnv()
        Dim Messaggio As String = ""
        Using Note As Nota = ApriNote(Env)
            Clicca(Note, "Testo")
            Dim Editor As frmNota = Application.OpenForms.OfType(Of frmNota).Single
            ' Offset 20 lies past the first "bilancio" (3 to 10) and before the second (32), so
            ' the first search stops at 32. The next search finds nothing further and starts again
            ' from the top, at 3.
            Editor.rtPad.Select(20, 0)
            Clicca(Voce(Of DorleMex.XtraBars.BarItem)(Editor, "iFind"))
            Dim Trova As frmFind = Application.OpenForms.OfType(Of frmFind).Single
            Campo(Of TextBox)(Trova, "txtTrova").Text = "bilancio"
            Campo(Of Button)(Trova, "btnTrova").PerformClick()
            Assert.Equal({32, 8}, {Editor.rtPad.SelectionStart, Editor.rtPad.SelectionLength})
            Campo(Of Button)(Trova, "btnTrova").PerformClick()
            Assert.Equal({3, 8}, {Editor.rtPad.SelectionStart, Editor.rtPad.SelectionLength})

            Campo(Of TextBox)(Trova, "txtTrova").Text = "perdita"
            ' The handler keeps the text of the message box and closes it with OK, so the search
            ' click returns.
            AllaProssima("MessageBox", Sub(f)
                                           Messaggio = TestoMessaggio(f)
                                           f.DialogResult = DialogResult.OK
                                       End Sub)
            Campo(Of Button)(Trova, "btnTrova").PerformClick()
            Trova.Close()
            Editor.Close()
        End Using
        Assert.Equal("Testo non trovato: perdita", Messaggio)
    End Sub

    ''' <summary>
    ''' Bookmarks: the first one is found from the top, the next one from the selection on, and all of
    ''' them go at once.
    ''' </summary>
    <Fact>
    Public Sub Segnalibri_TrovatiERimossi()
        Dim Env As AppEnv = Amb.NuovoAppEnv()
        Using Note As Nota = ApriNote(Env)
            Clicca(Note, "Testo")
            Dim Editor As frmNota = Application.OpenForms.OfType(Of frmNota).Single
            Dim Testo As AppComponents.EnhRichTextBox = Editor.rtPad
            ' The first bookmark goes at offset 3 and the second at the end of the text.
            Testo.Select(3, 0)
            Clicca(Voce(Of DorleMex.XtraBars.BarItem)(Editor, "Segnalibro"))
            Testo.Select(Testo.TextLength, 0)
            Clicca(Voce(Of DorleMex.XtraBars.BarItem)(Editor, "Segnalibro"))

            ' Going to a bookmark searches from the top, so it lands on the first one, at 3.
            Clicca(Voce(Of DorleMex.XtraBars.BarItem)(Editor, "VaiSegnalibro"))
            Assert.Equal(3, Testo.SelectionStart)
            ' The next bookmark is searched from the current selection on, so it skips the one at
            ' 3 and lands on the last tag.
            Clicca(Voce(Of DorleMex.XtraBars.BarItem)(Editor, "SegnalibroSuccessivo"))
            Assert.Equal(Testo.Text.LastIndexOf("< SegnaLibro >"), Testo.SelectionStart)
            Clicca(Voce(Of DorleMex.XtraBars.BarItem)(Editor, "RimuoviSegnalibri"))
            ' Removing them must give back exactly the original text.
            Assert.Equal("Il bilancio chiude in utile. Il bilancio e' redatto in euro.", Testo.Text.TrimEnd(ControlChars.Lf))
            Rispondi(DialogResult.No)
            Editor.Close()
        End Using
    End Sub

    ''' <summary>
    ''' In Bilancio.NET the editor of a balance note offers the text items of the note taxonomy of the XBRL
    ''' balances reclassified from it (balance 11); the item chosen goes in as its opening or closing tag.
    ''' </summary>
    <Fact>
    Public Sub TassonomiaXBRL_TagInserito()
        Dim Env As AppEnv = Amb.NuovoAppEnv()
        Using Note As Nota = ApriNote(Env)
            Clicca(Note, "Testo")
            Dim Editor As frmNota = Application.OpenForms.OfType(Of frmNota).Single
            ' Caret at 0 for the opening tag. Handle 1 of GridView2 is CRITERI, as the assertion
            ' shows.
            Editor.rtPad.Select(0, 0)
            AllaProssima("SelezionaTassonomiaXBRL", Sub(f)
                                                        Dim Griglia As AppComponents.AppGrid = Voce(Of AppComponents.AppGrid)(f, "ZoomGrid")
                                                        Griglia.GridView2.FocusedRowHandle = 1
                                                        DoppioClic(Griglia)
                                                    End Sub)
            Clicca(Voce(Of DorleMex.XtraBars.BarItem)(Editor, "TassonomieXBRL"))
            Editor.rtPad.Select(Editor.rtPad.TextLength, 0)
            AllaProssima("SelezionaTassonomiaXBRL", Sub(f)
                                                        Dim Griglia As AppComponents.AppGrid = Voce(Of AppComponents.AppGrid)(f, "ZoomGrid")
                                                        ' With CheckBox1 set, the same item goes in as its
                                                        ' closing tag, which lands at the end.
                                                        Campo(Of CheckBox)(f, "CheckBox1").Checked = True
                                                        Griglia.GridView2.FocusedRowHandle = 1
                                                        DoppioClic(Griglia)
                                                    End Sub)
            Clicca(Voce(Of DorleMex.XtraBars.BarItem)(Editor, "TassonomieXBRL"))

            Assert.Equal("<CRITERI>Il bilancio chiude in utile. Il bilancio e' redatto in euro." & vbLf & "</CRITERI>", Editor.rtPad.Text)
            ' The first 9 characters are "<CRITERI>"; the tag must be coloured brown.
            Editor.rtPad.Select(0, 9)
            Assert.Equal(Color.Brown.ToArgb, Editor.rtPad.SelectionColor.ToArgb)
            Rispondi(DialogResult.No)
            Editor.Close()
        End Using
    End Sub

    ''' <summary>
    ''' The picker of a table of any company's balance that the editor opens outside Bilancio.NET (Tabella
    ''' Generica): company, period, balance, table; the table chosen comes with its company's connection.
    ''' </summary>
    <Fact>
    Public Sub TabellaGenerica_SceltaTraSocietaPeriodiEBilanci()
        Dim Env As AppEnv = Amb.NuovoAppEnv()
        Dim Scelta As DataRow = Nothing
        Ambiente.Esegui(Ambiente.Azienda, "INSERT INTO TabelleTesta (Codice, CodInterno, CodEntitaColl, Descrizione, Tipo, Natura, NumRighe, NumColonne) VALUES (9101, 'CRED', 10, 'Crediti', 2, 1, 2, 2)")
        Using Tabelle As New SelezionaTabelleNota
            Tabelle.AppEnv = Env
            Tabelle.CodEntitaColl = Ambiente.Bilancio
            ' -1 as structure, with LinkTabella set, opens the generic picker over every company,
            ' as the summary describes.
            Tabelle.CodiceStruttura = -1
            Tabelle.LinkTabella = True
            AddHandler Tabelle.SelectedRow, Sub(ByRef Row As DataRow, ByRef SrcConn As EnvConn, ByVal OrientamentoStampa As Boolean, ByVal AutoFitWindow As Boolean) Scelta = Row
            AllaProssima("SelezionaTabelleNota", Sub(f)
                                                     Dim Griglia As AppComponents.AppGrid = Campo(Of AppComponents.AppGrid)(f, "AppGrid1")
                                                     ' Each level is expanded at row 0: company 873, its
                                                     ' period 12/2024, balance 10. The double click on
                                                     ' level 3 then takes the first table, CRED.
                                                     Griglia.GridView2.SetMasterRowExpanded(0, True)
                                                     Griglia.ChildView("AziendePeriodi").SetMasterRowExpanded(0, True)
                                                     Griglia.ChildView("PeriodiBilanci").SetMasterRowExpanded(0, True)
                                                     DoppioClic(Griglia, 3)
                                                 End Sub)
            Tabelle.ShowDialog()
            ' The picker keeps the descriptions of the balance and the period chosen, readable
            ' after it closes.
            Assert.Equal("Bilancio 2024 12/2024", Tabelle.Descrizione_Bilancio & " " & Tabelle.Descrizione_Periodo)
        End Using

        ' The row carries the company and the balance it came from, not only the table's own
        ' columns.
        Assert.Equal("CRED 873 10", Scelta("CodInterno") & " " & Scelta("CodAzienda") & " " & Scelta("BilancioID"))
    End Sub

    ''' <summary>
    ''' The same picker with a second company (whose database holds only balance heads) expanded after
    ''' the first: the first company's table, chosen once its balances are listed again, still comes.
    ''' </summary>
    <Fact>
    Public Sub TabellaGenerica_SceltaDopoUnAltraSocieta()
        Dim Scelta As DataRow = Nothing
        Ambiente.Esegui(Ambiente.Azienda, "INSERT INTO TabelleTesta (Codice, CodInterno, CodEntitaColl, Descrizione, Tipo, Natura, NumRighe, NumColonne) VALUES (9101, 'CRED', 10, 'Crediti', 2, 1, 2, 2)")
        ' Company 874 gets a database holding only a BilanciTeste table. The Finally removes both
        ' the company row and the database even when an assertion fails, so the next run's CREATE
        ' DATABASE does not fail.
        Ambiente.Esegui("", "CREATE DATABASE Merger874")
        Try
            Ambiente.Esegui("Merger874", "CREATE TABLE BilanciTeste (Codice int NOT NULL, DescBilancio nvarchar(255) NULL, Periodo int NULL, CodStruttura int NULL, Tipo int NULL)")
            Ambiente.Esegui(Ambiente.Catalogo, "INSERT INTO Aziende (Codice, CodAzienda, RagioneSociale, TabellaGlobale) VALUES (874, 'NT2', 'Note Test Due', 'T')")
            Using Tabelle As New SelezionaTabelleNota
                Tabelle.AppEnv = Amb.NuovoAppEnv()
                Tabelle.CodiceStruttura = -1
                AddHandler Tabelle.SelectedRow, Sub(ByRef Row As DataRow, ByRef SrcConn As EnvConn, ByVal OrientamentoStampa As Boolean, ByVal AutoFitWindow As Boolean) Scelta = Row
                AllaProssima("SelezionaTabelleNota", Sub(f)
                                                         Dim Griglia As AppComponents.AppGrid = Campo(Of AppComponents.AppGrid)(f, "AppGrid1")
                                                         ' Expands company 0, then company 1, then company 0
                                                         ' again. The first company's balances are thus
                                                         ' listed again after the second company's before the
                                                         ' table is chosen.
                                                         For Each Riga As Integer In {0, 1, 0}
                                                             Griglia.GridView2.SetMasterRowExpanded(Riga, True)
                                                         Next
                                                         Griglia.ChildView("AziendePeriodi").SetMasterRowExpanded(0, True)
                                                         Griglia.ChildView("PeriodiBilanci").SetMasterRowExpanded(0, True)
                                                         DoppioClic(Griglia, 3)
                                                     End Sub)
                Tabelle.ShowDialog()
                Assert.Equal("Bilancio 2024", Tabelle.Descrizione_Bilancio)
            End Using
        Finally
            Ambiente.Esegui(Ambiente.Catalogo, "DELETE FROM Aziende WHERE Codice = 874")
            Ambiente.Esegui("", "DROP DATABASE Merger874")
        End Try
        ' The chosen row must still belong to company 873, even though company 874 was expanded in
        ' between.
        Assert.Equal("CRED 873", Scelta("CodInterno") & " " & Scelta("CodAzienda"))
    End Sub

    ''' <summary>
    ''' The editor's colour popup: the left button pressed between two cells and released on a preset
    ''' cell picks that cell's colour.
    ''' </summary>
    <Fact>
    Public Sub Colore_RilasciatoSuUnaCella()
        Using Tavolozza As New ColorPopup
            ' Cell 17 of the preset colours is the red one, by the assertion.
            Dim Cella As Rectangle = Voce(Of CustomColorItem())(Tavolozza, "customColors")(17).Rect
            ' OnMouseDown and OnMouseUp are protected members of Control, so they are called by
            ' reflection. The press falls 2 pixels left of the cell, between two cells, and the
            ' release falls 2 pixels inside it.
            For Each Evento As String In {"OnMouseDown", "OnMouseUp"}
                GetType(Control).GetMethod(Evento, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Tavolozza, _
                    {New MouseEventArgs(MouseButtons.Left, 1, Cella.X + If(Evento = "OnMouseDown", -2, 2), Cella.Y + 2, 0)})
            Next
            Assert.Equal(Color.Red.ToArgb, Voce(Of Color)(Tavolozza, "Color").ToArgb)
        End Using
    End Sub

End Class
