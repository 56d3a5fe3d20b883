''' <summary>
''' The standard notes of a structure, as Impostazioni › Strutture opens them with Note standard.
''' </summary>
<Collection("Ambiente")>
Public Class NoteStrutturaTests
    ''' <summary>
    ''' Test-class instance of the shared Ambiente fixture. Unlike in NotaTests, the constructor
    ''' clears nothing, so each test removes what it adds to the catalogue.
    ''' </summary>
    Private ReadOnly Amb As Ambiente

    Public Sub New(ByVal Amb As Ambiente)
        Me.Amb = Amb
    End Sub

    ''' <summary>
    ''' The list of the standard notes of structure Struttura, the note Codice focused.
    ''' </summary>
    Private Function ApriNoteStandard(ByVal Strutture As StruttureTeste, ByVal Struttura As Integer, ByVal Codice As Integer) As Nota
        ' The structure is focused by its code before Note standard is clicked; Single fails when
        ' no Nota window, or more than one, is open.
        Strutture.ListGrid.GridView2.FocusedRowHandle = Riga(Strutture.ListGrid.GridView2, Struttura)
        Clicca(Strutture, "Note standard")
        Dim Standard As Nota = Application.OpenForms.OfType(Of Nota).Single
        Attendi()
        ' Riga returns -1 when no row has the code, so passing 0 opens structure 2's list without
        ' focusing an existing note before an import.
        Standard.ListGrid.GridView2.FocusedRowHandle = Riga(Standard.ListGrid.GridView2, Codice)
        Return Standard
    End Function

    Private Function Riga(ByVal Vista As DevExpress.XtraGrid.Views.Grid.GridView, ByVal Codice As Integer) As Integer
        ' Linear scan that returns the first matching index. The fallback of -1 keeps
        ' ApriNoteStandard usable for a list without the code, where the NotaTests version throws.
        For i As Integer = 0 To Vista.RowCount - 1
            If CInt(Vista.GetDataRow(i)("Codice")) = Codice Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' The standard note 5001 of structure 1 exported, then imported into structure 2 (Yes to the
    ''' question on the other structure): it lands as a standard note of structure 2, with its text
    ''' file, its chapters and its table.
    ''' </summary>
    <Fact>
    Public Sub NotaStandardEsportataEImportataInUnAltraStruttura()
        ' The export file lives in the test folder; Esporta writes it and Importa reads it back.
        Dim FileNota As String = Path.Combine(Amb.Cartella, "NotaStandard5001.xml")
        Using Strutture As New StruttureTeste
            Strutture.AppEnv = Amb.NuovoAppEnv()
            Strutture.Show()
            Attendi()
            ' The fixture structure's standard note is exported, and Using closes its window so
            ' the next Single finds only the structure-2 window.
            Using Standard As Nota = ApriNoteStandard(Strutture, Ambiente.Struttura, Ambiente.NotaStandard)
                Standard.Esporta(FileNota)
            End Using
            Using Standard As Nota = ApriNoteStandard(Strutture, 2, 0)
                ' Yes is queued for the question about the file coming from another structure.
                Rispondi(DialogResult.Yes)
                Standard.Importa(FileNota)
                ' Structure 2's list shows the one imported note.
                Assert.Equal(1, Standard.ListGrid.GridView2.RowCount)
            End Using
        End Using

        ' The imported note's code is read before the Try so that the Finally can remove the note
        ' and its chapters.
        Dim Codice As String = Ambiente.Righe(Ambiente.Catalogo, "SELECT Codice FROM Nota WHERE CodEntitaColl = 2")(0)
        Try
            ' Tipo 4 and a file named SN plus the code under Strutture Base\Strutture Nota are
            ' expected for a catalogue standard note, unlike the BN files of company notes.
            Assert.Equal({"Nota standard 4 \Strutture Base\Strutture Nota\SN" & Codice & ".rtf"}, Ambiente.Righe(Ambiente.Catalogo, "SELECT Descrizione, Tipo, NomeFile FROM Nota WHERE CodEntitaColl = 2"))
            Assert.Equal({"1", "2"}, Ambiente.Righe(Ambiente.Catalogo, "SELECT Capitolo FROM NotaCapitoli WHERE NotaID = " & Codice & " ORDER BY Capitolo"))
            ' Table 9201 already belongs to structure 2, so leaving it out counts only the header
            ' the import added: IMM with cell Terreni.
            Assert.Equal({"IMM Terreni"}, Ambiente.Righe(Ambiente.Catalogo, "SELECT T.CodInterno, C.Contenuto FROM TabelleTesta T INNER JOIN TabelleCelleContTesto C ON C.Codice = T.Codice WHERE T.CodEntitaColl = 2 AND T.Tipo = 1 AND T.Codice <> 9201"))
            Dim Testo As New AppComponents.EnhRichTextBox
            Testo.LoadFile(Path.Combine(Amb.Cartella, "Strutture Base", "Strutture Nota", "SN" & Codice & ".rtf"))
            ' The text keeps the marker < Tabella : IMM > for the imported table.
            Assert.Equal("Criteri di valutazione del bilancio." & vbLf & "< Tabella : IMM >", Testo.Text.TrimEnd(ControlChars.Lf))
        Finally
            ' Runs even when an assertion fails, so later tests find structure 2 as it was.
            TogliNoteStruttura2(Codice)
        End Try
    End Sub

    ''' <summary>
    ''' With no company open, the Tabelle button of the standard note 5001's text adds a table and Celle
    ''' writes a cell of it, in the global database under the structure (Tipo 1), where the note's
    ''' Inserisci › Tabella lists the table and Esporta carries it.
    ''' </summary>
    <Fact>
    Public Sub TabellaDellaNotaStandard_SenzaSocietaAperta()
        Dim Elenco As New List(Of String)
        Using Strutture As New StruttureTeste
            ' False opens the environment without a company, so the new table has to be written in
            ' the catalogue.
            Strutture.AppEnv = Amb.NuovoAppEnv(False)
            Strutture.Show()
            Attendi()
            Using Standard As Nota = ApriNoteStandard(Strutture, Ambiente.Struttura, Ambiente.NotaStandard)
                Clicca(Standard, "Testo")
                Using Editor As frmNota = Application.OpenForms.OfType(Of frmNota).Single
                    Try
                        ' The editor's TabelleNota item opens the TabelleTesta window for the
                        ' note's tables.
                        Clicca(Voce(Of DorleMex.XtraBars.BarItem)(Editor, "TabelleNota"))
                        Using Tabelle As TabelleTesta = Application.OpenForms.OfType(Of TabelleTesta).Single
                            Attendi()
                            Clicca(Tabelle, "Inserisci")
                            Scrivi(Campo(Of DorleMex.XtraEditors.BaseEdit)(Tabelle, "txtCodInterno"), "TNU")
                            Scrivi(Campo(Of DorleMex.XtraEditors.BaseEdit)(Tabelle, "txtDescrizione"), "Nuova")
                            ' Two columns, so the column index 1 edited below exists; the
                            ' assertion reads that column as PosCol 2.
                            Scrivi(Campo(Of DorleMex.XtraEditors.BaseEdit)(Tabelle, "txtNumColonne"), 2)
                            Clicca(Tabelle, "Conferma")
                            Clicca(Tabelle, "Celle")
                            Using Celle As TabelleCelle = Application.OpenForms.OfType(Of TabelleCelle).Single
                                Dim Vista As DevExpress.XtraGrid.Views.Grid.GridView = Voce(Of DevExpress.XtraGrid.Views.Grid.GridView)(Celle, "prvVistaTabView")
                                Vista.FocusedColumn = Vista.Columns(1)
                                ' F2 is sent through the grid's non-public RaiseKeyDown, found by
                                ' reflection, to open the in-place editor as a key press would.
                                ' ActiveEditor is then the cell editor.
                                GetType(DevExpress.XtraGrid.Views.Grid.GridView).GetMethod("RaiseKeyDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Vista, {New KeyEventArgs(Keys.F2)})
                                DirectCast(Vista.ActiveEditor, DorleMex.XtraEditors.BaseEdit).EditValue = "Fabbricati"
                                ' The editor is closed and pending work is waited for before the
                                ' window is disposed; the database check below shows whether the
                                ' value was kept.
                                Vista.HideEditor()
                                Attendi()
                            End Using
                        End Using
                        ' Handler for the SelezionaTabella window that Tabella opens: it collects
                        ' every CodInterno listed, then closes the window so the click returns.
                        AllaProssima("SelezionaTabella", Sub(z)
                                                              Dim Righe As DevExpress.XtraGrid.Views.Grid.GridView = Voce(Of AppComponents.AppGrid)(z, "ZoomGrid").GridView2
                                                              For i As Integer = 0 To Righe.RowCount - 1
                                                                  Elenco.Add(Righe.GetDataRow(i)("CodInterno"))
                                                              Next
                                                              z.Close()
                                                          End Sub)
                        Clicca(Voce(Of DorleMex.XtraBars.BarItem)(Editor, "Tabella"))
                        Assert.Contains("TNU", Elenco)
                        ' The new table is stored in the catalogue under structure 1 with Tipo 1,
                        ' and the second cell of its first row holds Fabbricati.
                        Assert.Equal({"1 Fabbricati"}, Ambiente.Righe(Ambiente.Catalogo, "SELECT T.CodEntitaColl, C.Contenuto FROM TabelleTesta T INNER JOIN TabelleCelleContTesto C ON C.Codice = T.Codice WHERE T.CodInterno = 'TNU' AND T.Tipo = 1 AND C.PosRiga = 1 AND C.PosCol = 2"))
                        Standard.Esporta(Path.Combine(Amb.Cartella, "ConTabella.xml"))
                        ' The exported file must carry the new table's internal code.
                        Assert.Contains("TNU", File.ReadAllText(Path.Combine(Amb.Cartella, "ConTabella.xml")))
                    Finally
                        ' Cell texts and cells are deleted before the headers because both are
                        ' selected through the TNU header's Codice. This runs even when an
                        ' assertion fails.
                        Ambiente.Esegui(Ambiente.Catalogo, "DELETE FROM TabelleCelleContTesto WHERE Codice IN (SELECT Codice FROM TabelleTesta WHERE CodInterno = 'TNU')", _
                                        "DELETE FROM TabelleCelle WHERE Codice IN (SELECT Codice FROM TabelleTesta WHERE CodInterno = 'TNU')", "DELETE FROM TabelleTesta WHERE CodInterno = 'TNU'")
                    End Try
                End Using
            End Using
        End Using
    End Sub

    Private Sub TogliNoteStruttura2(ByVal Codice As String)
        ' Removes every catalogue note of structure 2 and the chapters of the given note. Cell
        ' texts go before the headers they are found through, and table 9201 of structure 2 is
        ' kept.
        Ambiente.Esegui(Ambiente.Catalogo, "DELETE FROM Nota WHERE CodEntitaColl = 2", "DELETE FROM NotaCapitoli WHERE NotaID = " & Codice, _
                        "DELETE FROM TabelleCelleContTesto WHERE Codice IN (SELECT Codice FROM TabelleTesta WHERE CodEntitaColl = 2 AND Tipo = 1 AND Codice <> 9201)", _
                        "DELETE FROM TabelleTesta WHERE CodEntitaColl = 2 AND Tipo = 1 AND Codice <> 9201")
    End Sub

    ''' <summary>
    ''' With no company open (as after start-up with none chosen), the standard note 5001 goes out with
    ''' Esporta and comes into structure 2 with Importa, the file named in the program's file dialogs.
    ''' </summary>
    <Fact>
    Public Sub NotaStandardEsportataEImportata_SenzaSocietaAperta()
        Dim FileNota As String = Path.Combine(Amb.Cartella, "SenzaSocieta.xml")
        Using Strutture As New StruttureTeste
            Strutture.AppEnv = Amb.NuovoAppEnv(False)
            Strutture.Show()
            Attendi()
            Using Standard As Nota = ApriNoteStandard(Strutture, Ambiente.Struttura, Ambiente.NotaStandard)
                ' The file name is supplied before the click, for the save dialog that Esporta
                ' shows.
                ScegliFile(FileNota)
                Clicca(Standard, "Esporta")
            End Using
            Using Standard As Nota = ApriNoteStandard(Strutture, 2, 0)
                ' Yes answers the other-structure question, and the same file name goes to the
                ' open dialog of Importa.
                Rispondi(DialogResult.Yes)
                ScegliFile(FileNota)
                Clicca(Standard, "Importa")
                Assert.Equal(1, Standard.ListGrid.GridView2.RowCount)
            End Using
        End Using
        ' The imported note is found by structure 2 and removed with its chapters and tables.
        TogliNoteStruttura2(Ambiente.Righe(Ambiente.Catalogo, "SELECT Codice FROM Nota WHERE CodEntitaColl = 2")(0))
    End Sub

    ''' <summary>
    ''' The text of the standard note 5001: Inserisci › Formula › CONTO(Conto) › "…" lists the
    ''' structure's accounts with their descriptions in its default translation.
    ''' </summary>
    <Fact>
    Public Sub SelezioneContoDellaNotaStandard_ConLeDescrizioni()
        ' Structure 1's account rows and their translations are replaced by one account, 10/000,
        ' described as Crediti in translation 1. The expected list is therefore exactly that
        ' description.
        Ambiente.Esegui(Ambiente.Catalogo, "DELETE FROM StruttureRighe WHERE Codice = 1", "DELETE FROM StruttureRigheTrad WHERE Codice = 1", _
            "INSERT INTO StruttureRighe (Codice, Conto, Sottoconto, NaturaConto, TipoConto, Parametro, Escludi, Rettifiche, Somma, CodStile, Decimali, DecimaliSD, VediInConsolid) VALUES (1, '10', '000', 'C', 'A', 0, 'F', 'F', '+', 0, -1, -1, 'F')", _
            "INSERT INTO StruttureRigheTrad (Codice, Conto, SottoConto, CodTraduzione, Descrizione) VALUES (1, '10', '000', 1, 'Crediti')")
        Dim Descrizioni As New List(Of String)
        Using Strutture As New StruttureTeste
            Strutture.AppEnv = Amb.NuovoAppEnv()
            Strutture.Show()
            Attendi()
            Using Standard As Nota = ApriNoteStandard(Strutture, Ambiente.Struttura, Ambiente.NotaStandard)
                Clicca(Standard, "Testo")
                Using Editor As frmNota = Application.OpenForms.OfType(Of frmNota).Single
                    ' The handlers nest: the FormulaSintassi one is registered before the Formula
                    ' click, and inside it the SelezionaConto one is registered before the account
                    ' button is pressed.
                    AllaProssima("FormulaSintassi", Sub(fs)
                                                        Dim Funzioni As DevExpress.XtraGrid.Views.Grid.GridView = Voce(Of AppComponents.AppGrid)(fs, "ZoomGrid").GridView2
                                                        For i As Integer = 0 To Funzioni.RowCount - 1
                                                            ' The CONTO(Conto) syntax row is focused so that the
                                                            ' button acts on the account argument.
                                                            If Funzioni.GetDataRow(i)("Sintassi") = "CONTO(Conto)" Then Funzioni.FocusedRowHandle = i
                                                        Next
                                                        AllaProssima("SelezionaConto", Sub(c)
                                                                                           Dim Conti As DevExpress.XtraGrid.Views.Grid.GridView = CType(c, SelezionaConto).ListGrid.GridView2
                                                                                           For i As Integer = 0 To Conti.RowCount - 1
                                                                                               ' Each listed account's description is collected,
                                                                                               ' then the list is closed so the call returns.
                                                                                               Descrizioni.Add(Conti.GetDataRow(i)("Descrizione") & "")
                                                                                           Next
                                                                                           c.Close()
                                                                                       End Sub)
                                                        ' The non-public handler of the account button is
                                                        ' called by reflection with no sender and no
                                                        ' arguments, as if the … button were pressed.
                                                        GetType(FormulaSintassi).GetMethod("RepositoryItemConto_ButtonPressed", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(fs, {Nothing, Nothing})
                                                        ' The syntax window is closed so that the Formula
                                                        ' click returns.
                                                        fs.Close()
                                                    End Sub)
                    Clicca(Voce(Of DorleMex.XtraBars.BarItem)(Editor, "Formula"))
                End Using
            End Using
        End Using
        ' Exactly one account is listed, with its description from the translation.
        Assert.Equal({"Crediti"}, Descrizioni)
    End Sub

End Class
