''' <summary>
''' Dati Extra › Dati Tabelle of the adjusted statement, in both programs behind the licence check:
''' the table data of a table of the statement's structure, imported through a layout of DatiExtra.
''' </summary>
<Collection("Programma")>
Public Class DatiTabelleTests

    ''' <summary>
    ''' The Programma argument is not kept. The scenarios use Programma's and Guida's shared
    ''' members.
    ''' </summary>
    Public Sub New(ByVal Prg As Programma)
    End Sub

    ''' <summary>
    ''' Rendiconto Rettificato and Bilancio Rettificato, menu Dati Tabelle, then Dati Extra: the window
    ''' opens with the structure's tables, refuses an import with no table with its message, imports
    ''' the file into the chosen table and lists the data set under it.
    ''' </summary>
    <Fact>
    Public Sub DatiTabelle_ImportatiNellaTabellaScelta()
        ' Catalog setup. Table 9711 (TABF1). Layout 962 into DatiExtra, with CodInterno as key at
        ' field 1, Codice at field 2, Valore at field 3, and ';' ',' '.' as field, decimal and
        ' thousands separators. Its CodDefinizione parameter is '0'. The administrator's
        ' configuration (CodApp 27, UserID 1) points at AziendaID 971 and period 501, so both
        ' programs open on that fund.
        Programma.Dati(Programma.Catalogo, _
            "INSERT INTO TabelleTesta (Codice, CodInterno, CodEntitaColl, Descrizione, Tipo, Natura, NumRighe, NumColonne, RiduzioneCifre, TraduzioneDefault) VALUES (9711, 'TABF1', 1, 'Movimenti quote', -2, 1, 2, 1, 0, 1)", _
            "INSERT INTO Tracciati_Teste (Codice, Sequenza, Descrizione, NomeTabella, TipoFlusso, SeparatoreCampo, SeparatoreDecimali, SeparatoreMigliaia, NonImportareRigaSeErrore, TabellaLocale) VALUES (962, 1, 'Dati tabella', 'DatiExtra', 0, ';', ',', '.', 'F', 'T')", _
            "INSERT INTO Tracciati_Righe_Parametri (Codice, Sequenza, NomeCampoInt, Valore) VALUES (962, 1, 'CodDefinizione', '0')", _
            "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, NomeCampoInt, TipoCampoInt, Chiave) VALUES (962, 1, '01', 1, 'CodInterno', 1, 'T')", _
            "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, NomeCampoInt, TipoCampoInt, Chiave) VALUES (962, 1, '02', 2, 'Codice', 10, 'F')", _
            "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, NomeCampoInt, TipoCampoInt, Chiave) VALUES (962, 1, '03', 3, 'Valore', 1, 'F')", _
            "UPDATE UtentiConfigurazioni SET AziendaID = 971, PeriodoA = 501, MeseA = 12, EsercizioA = 2023 WHERE CodApp = 27 AND UserID = 1")
        ' Whatever happens in the runs, the catalog rows inserted above are deleted and the
        ' configuration goes back to -1 afterwards.
        Try
            ' The same steps run once in each program, Rendiconto first. Each program reads the
            ' file from its own folder.
            For Each Nome As String In New String() {"Rendiconto", "Bilancio"}
                ' With ',' as decimal and '.' as thousands separator, "1.000,00" reads as 1000.
                ' "250" has neither separator and reads as 250.
                File.WriteAllLines(Programma.Percorso(Nome, "TABF1.csv"), {"1;R1;1.000,00", "2;R2;250"})
                Try
                    ' Bilancio's executable is NotaUE.NET.exe. The scenario method has the
                    ' program's name, so Nome also picks the shared method below.
                    Programma.Esegui(Nome, IIf(Nome = "Bilancio", "NotaUE.NET.exe", "Rendiconto.NET.exe"), GetType(DatiTabelleTests), Nome)
                Finally
                    ' The fund's data is emptied after each program, so the second run starts
                    ' without the first run's imported rows, definitions or statements.
                    Programma.Dati(Programma.Fondo, "DELETE FROM DatiExtra", "DELETE FROM BilanciDatiTabelle", "DELETE FROM DefinizioneDatiExt", "DELETE FROM BilanciRighe", "DELETE FROM BilanciTeste")
                End Try
            Next
        Finally
            Programma.Dati(Programma.Catalogo, "DELETE FROM TabelleTesta WHERE Codice = 9711", "DELETE FROM Tracciati_Righe WHERE Codice = 962", "DELETE FROM Tracciati_Righe_Parametri WHERE Codice = 962", "DELETE FROM Tracciati_Teste WHERE Codice = 962", _
                           "UPDATE UtentiConfigurazioni SET AziendaID = -1, PeriodoA = -1, MeseA = -1, EsercizioA = -1 WHERE CodApp = 27 AND UserID = 1")
        End Try
    End Sub

    ''' <summary>
    ''' Runs inside the program's domain. It loads the Rendiconto.NET settings, logs in as
    ''' administrator, then does the Dati Tabelle steps when the main window shows.
    ''' </summary>
    Public Shared Sub Rendiconto()
        Programma.Impostazioni("Rendiconto.NET")
        Guida.AccediComeAdmin("LoginRend")
        ' Rendiconto's main window exposes its menu as _AppMenu and Bilancio's as AppMenu. The
        ' command names start with the program's name.
        Guida.Quando("AppMainRend", Sub(Principale As Object) DatiTabelle(Principale, Principale._AppMenu, "Rendiconto"))
    End Sub

    ''' <summary>
    ''' The same scenario for Bilancio: Merger.NET settings and the LoginNota and AppMainNota
    ''' windows.
    ''' </summary>
    Public Shared Sub Bilancio()
        Programma.Impostazioni("Merger.NET")
        Guida.AccediComeAdmin("LoginNota")
        Guida.Quando("AppMainNota", Sub(Principale As Object) DatiTabelle(Principale, Principale.AppMenu, "Bilancio"))
    End Sub

    ''' <summary>
    ''' A new default statement, then its adjusted statement's Dati Extra in the Dati Tabelle mode.
    ''' </summary>
    Private Shared Sub DatiTabelle(ByVal Principale As Object, ByVal Menu As Object, ByVal Voce As String)
        ' The adjusted statement works on a statement of the fund, so a new default one is made
        ' first through the Societa command.
        Guida.NuovoPredefinito(Principale, Menu.GetBarItem(Voce & "_Societa"))
        Guida.Scegli(Menu.GetBarItem(Voce & "_Rettificato"))
        Dim Rettificato As Object = Principale.ActiveMdiChild
        ' The first row of the adjusted statements' list is focused; the following commands act on
        ' it.
        Rettificato.ListGrid.GridView2.FocusedRowHandle = 0
        ' This switches Dati Extra to the Dati Tabelle mode before the button opens the window.
        Rettificato.MenuItem6.PerformClick()
        Guida.Premi(Rettificato, "btnDatiExtra")

        ' The import window opens as an MDI child and is then the active one.
        Dim Importa As Form = Principale.ActiveMdiChild
        Assert.Equal("Importazione Dati Tabelle", Importa.Text)
        Dim Tabella As DorleMex.XtraEditors.LookUpEdit = Guida.Controllo(Importa, "LookUpTabella")
        ' The table lookup offers only the structure's tables, here just TABF1, shown as code and
        ' description.
        Assert.Equal({"TABF1 Movimenti quote"}, (From r As DataRow In CType(Tabella.Properties.LookUpData.DataSource, DataTable).Rows Select r("CodInterno") & " " & r("Descrizione")).ToArray)
        CType(Guida.Controllo(Importa, "LookUpTracciato"), DorleMex.XtraEditors.LookUpEdit).EditValue = 962
        ' The file is taken from the program's start-up folder, where the test wrote TABF1.csv.
        Guida.Controllo(Importa, "ButtonEditFile").Text = Path.Combine(Application.StartupPath, "TABF1.csv")
        Guida.Controllo(Importa, "txtDescrizione").Text = "Quote 2023"
        ' The first click has no table chosen and is refused with its message. The second click,
        ' after TABF1 is chosen, imports.
        CType(Guida.Controllo(Importa, "btnImporta"), Button).PerformClick()
        Tabella.EditValue = "TABF1"
        CType(Guida.Controllo(Importa, "btnImporta"), Button).PerformClick()
        ' The messages come in this order: the refusal, then the summary of 2 lines read and 0
        ' errors.
        Assert.Equal({"Scegliere la tabella dei dati.", "Importazione completata: 2 righe lette, 0 errori."}, Guida.Messaggi.ToArray)

        Dim Griglia As Object = Guida.Controllo(Importa, "AppGrid1")
        Dim Elenco As DataTable = Griglia.DataSource
        ' The grid lists one import, carrying the description, file name and table code entered
        ' above.
        Assert.Equal({"Quote 2023 TABF1.csv TABF1"}, (From r As DataRow In Elenco.Rows Select r("Descrizione") & " " & r("NomeFile") & " " & r("CodInternoTab")).ToArray)
        Dim Cmd As New AppDbCommand(Guida.Sessione.EnvConnLocal.Conn.ProviderType)
        Cmd.Connection = Guida.Sessione.EnvConnLocal.Conn
        ' DatiExtra is read straight from the program's local connection and filtered by the
        ' Codice of the listed import, so only this import's rows count.
        Cmd.CommandText = "SELECT Codice, Valore FROM DatiExtra WHERE CodDefinizione = " & Elenco.Rows(0)("Codice") & " ORDER BY Codice"
        Dim Importati As New List(Of String)
        Dim Lettore As IDataReader = Cmd.ExecuteReader
        Do While Lettore.Read
            ' Valore is formatted with the invariant culture, so the check does not depend on the
            ' machine's decimal separator.
            Importati.Add(Lettore(0) & " " & Convert.ToString(Lettore(1), Globalization.CultureInfo.InvariantCulture))
        Loop
        Lettore.Close()
        Assert.Equal({"R1 1000.00000", "R2 250.00000"}, Importati.ToArray)
        ' Closing the main window ends the program's run.
        Principale.Close()
    End Sub

    ''' <summary>
    ''' File › Importa Tabelle in both programs, with a variable table (layout on TabelleVariabili) of
    ''' the structure: the adjusted statement's Tabelle copies the structure's tables into the new
    ''' default statement, and the file's rows fill its copy of the table, one row of cells each.
    ''' </summary>
    <Fact>
    Public Sub ImportaTabelle_TabellaVariabileNelleCelleDelBilancio()
        ' Catalog setup for a variable table. Table 9721 (TABV1, external code TV1) is linked to
        ' layout 963 and has one cell (1,1) with formula IMPDATI(). Layout 963 writes
        ' TabelleVariabili from five positional fields, with CodLocDB, CodTabella and PosRiga as
        ' key. Company 971 gets external code F971 and structure 1, and the configuration opens
        ' it.
        Programma.Dati(Programma.Catalogo, _
            "INSERT INTO TabelleTesta (Codice, CodInterno, CodEntitaColl, Descrizione, Tipo, Natura, NumRighe, NumColonne, RiduzioneCifre, TraduzioneDefault, CodEsterno, TracciatoID, TipoBilRif) VALUES (9721, 'TABV1', 1, 'Quote per classe', -2, 1, 1, 2, 0, 1, 'TV1', 963, 1)", _
            "INSERT INTO TabelleCelle (Codice, PosRiga, PosCol, TipoContenuto) VALUES (9721, 1, 1, 1)", _
            "INSERT INTO TabelleCelleForm (Codice, PosRiga, PosCol, TipoFormula, Formula) VALUES (9721, 1, 1, 1, 'IMPDATI()')", _
            "INSERT INTO Tracciati_Teste (Codice, Sequenza, Descrizione, NomeTabella, TipoFlusso, SeparatoreCampo, SeparatoreDecimali, SeparatoreMigliaia, NonImportareRigaSeErrore, TabellaLocale) VALUES (963, 1, 'Tabelle variabili', 'TabelleVariabili', 0, ';', ',', '.', 'F', 'F')", _
            "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, NomeCampoInt, TipoCampoInt, Chiave) VALUES (963, 1, 'Campo1', 1, 'CodLocDB', 10, 'T')", _
            "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, NomeCampoInt, TipoCampoInt, Chiave) VALUES (963, 1, 'Campo2', 2, 'CodTabella', 10, 'T')", _
            "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, NomeCampoInt, TipoCampoInt, Chiave) VALUES (963, 1, 'Campo3', 3, 'PosRiga', 10, 'T')", _
            "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, NomeCampoInt, TipoCampoInt, Chiave) VALUES (963, 1, 'Campo4', 4, 'Descrizione', 10, 'F')", _
            "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, NomeCampoInt, TipoCampoInt, Chiave) VALUES (963, 1, 'Campo5', 5, 'Valore', 1, 'F')", _
            "UPDATE Aziende SET CodiceEsterno = 'F971', StrutturaID = 1, Tipo = 1 WHERE Codice = 971", _
            "UPDATE UtentiConfigurazioni SET AziendaID = 971, PeriodoA = 501, MeseA = 12, EsercizioA = 2023 WHERE CodApp = 27 AND UserID = 1")
        ' The import goes to the fund's default statement: the one made here, no other's.
        Programma.Dati(Programma.Fondo, "DELETE FROM BilanciRighe", "DELETE FROM BilanciTeste")
        ' The catalog and company changes above are undone even when a run fails.
        Try
            For Each Nome As String In New String() {"Rendiconto", "Bilancio"}
                ' Each line holds company code, table code, row, description and value. F971 and
                ' TV1 match the codes set above, so both lines go to TABV1, as rows 1 and 2.
                File.WriteAllLines(Programma.Percorso(Nome, "TV1.csv"), {"F971;TV1;1;Classe A;1.000,00", "F971;TV1;2;Classe B;250"})
                Try
                    Programma.Esegui(Nome, IIf(Nome = "Bilancio", "NotaUE.NET.exe", "Rendiconto.NET.exe"), GetType(DatiTabelleTests), "Variabile" & Nome)
                Finally
                    ' After each program the fund's tables, cells and statements are emptied, so
                    ' the next program generates its own copy of TABV1.
                    Programma.Dati(Programma.Fondo, "DELETE FROM TabelleCelleContTesto", "DELETE FROM TabelleCelleContNum", "DELETE FROM TabelleCelleForm", "DELETE FROM TabelleCelle", "DELETE FROM TabelleRigheCol", "DELETE FROM TabelleTesta", _
                                   "DELETE FROM BilanciDatiTabelle", "DELETE FROM DefinizioneDatiExt", "DELETE FROM BilanciRighe", "DELETE FROM BilanciTeste")
                End Try
            Next
        Finally
            ' The catalog rows are removed, company 971's codes go back to NULL and the
            ' configuration to -1.
            Programma.Dati(Programma.Catalogo, "DELETE FROM TabelleTesta WHERE Codice = 9721", "DELETE FROM TabelleCelle WHERE Codice = 9721", "DELETE FROM TabelleCelleForm WHERE Codice = 9721", _
                           "DELETE FROM Tracciati_Righe WHERE Codice = 963", "DELETE FROM Tracciati_Teste WHERE Codice = 963", "UPDATE Aziende SET CodiceEsterno = NULL, StrutturaID = NULL, Tipo = NULL WHERE Codice = 971", _
                           "UPDATE UtentiConfigurazioni SET AziendaID = -1, PeriodoA = -1, MeseA = -1, EsercizioA = -1 WHERE CodApp = 27 AND UserID = 1")
        End Try
    End Sub

    ''' <summary>
    ''' The steps follow the order in which the windows show: the main window, the import window,
    ''' then the main window again, which closes it.
    ''' </summary>
    Public Shared Sub VariabileRendiconto()
        Programma.Impostazioni("Rendiconto.NET")
        Guida.AccediComeAdmin("LoginRend")
        ' Rendiconto names the import command Importa_Dati_Tabelle; Bilancio names it
        ' Importa_Tabelle.
        Guida.Quando("AppMainRend", Sub(Principale As Object) Variabile(Principale, Principale._AppMenu, "Rendiconto", "Importa_Dati_Tabelle"))
        Guida.Quando("ImportazioneTabelle", AddressOf ImportaVariabile)
        Guida.Quando("AppMainRend", Sub(Principale) Principale.Close())
    End Sub

    Public Shared Sub VariabileBilancio()
        Programma.Impostazioni("Merger.NET")
        Guida.AccediComeAdmin("LoginNota")
        Guida.Quando("AppMainNota", Sub(Principale As Object) Variabile(Principale, Principale.AppMenu, "Bilancio", "Importa_Tabelle"))
        Guida.Quando("ImportazioneTabelle", AddressOf ImportaVariabile)
        Guida.Quando("AppMainNota", Sub(Principale) Principale.Close())
    End Sub

    ''' <summary>
    ''' A new default statement, its tables generated from the adjusted statement's Tabelle, then
    ''' File › Importa Tabelle (a modal window).
    ''' </summary>
    Private Shared Sub Variabile(ByVal Principale As Object, ByVal Menu As Object, ByVal Voce As String, ByVal Importa As String)
        ' The default statement made here is the only one of the fund, since its statements were
        ' deleted before the runs.
        Guida.NuovoPredefinito(Principale, Menu.GetBarItem(Voce & "_Societa"))
        Guida.Scegli(Menu.GetBarItem(Voce & "_Rettificato"))
        Dim Rettificato As Object = Principale.ActiveMdiChild
        Rettificato.ListGrid.GridView2.FocusedRowHandle = 0
        ' Tabelle copies the structure's tables, TABV1 included, into the new default statement.
        Guida.Premi(Rettificato, "btnTabelle")
        ' The import window is modal and would hold the current step open, so choosing its command
        ' is deferred until after this step.
        Guida.Dopo(Principale, Sub() Guida.Scegli(Menu.GetBarItem(Importa)))
    End Sub

    Private Shared Sub ImportaVariabile(ByVal Importa As Form)
        ' TV1.csv is read from the program's start-up folder.
        Guida.Controllo(Importa, "ButtonEditFile").Text = Path.Combine(Application.StartupPath, "TV1.csv")
        CType(Guida.Controllo(Importa, "btnImporta"), Button).PerformClick()
        ' The program first asks whether to generate the tables for the statement, then reports
        ' one table found in the file.
        Assert.Equal({"Generare Tabelle al Bilancio?", "Importazione completata: 1 tabelle trovate nel file."}, Guida.Messaggi.ToArray)
        Dim Cmd As New AppDbCommand(Guida.Sessione.EnvConnLocal.Conn.ProviderType)
        Cmd.Connection = Guida.Sessione.EnvConnLocal.Conn
        ' Both content tables are left-joined, so every cell of TABV1 shows with whichever content
        ' it has, text or number.
        Cmd.CommandText = "SELECT C.PosRiga, C.PosCol, T.Contenuto, N.Valore1 FROM TabelleTesta B JOIN TabelleCelle C ON C.Codice = B.Codice LEFT JOIN TabelleCelleContTesto T ON T.Codice = C.Codice AND T.PosRiga = C.PosRiga AND T.PosCol = C.PosCol " & _
                          "LEFT JOIN TabelleCelleContNum N ON N.Codice = C.Codice AND N.PosRiga = C.PosRiga AND N.PosCol = C.PosCol WHERE B.CodInterno = 'TABV1' ORDER BY C.PosRiga, C.PosCol"
        Dim Celle As New List(Of String)
        Dim Lettore As IDataReader = Cmd.ExecuteReader
        Do While Lettore.Read
            ' Each cell reads as "row,col" followed by its text or its number formatted in the
            ' invariant culture; the missing one adds nothing.
            Celle.Add(Lettore(0) & "," & Lettore(1) & " " & Lettore(2).ToString & Convert.ToString(Lettore(3), Globalization.CultureInfo.InvariantCulture))
        Loop
        Lettore.Close()
        ' The one defined row has become two, one per file line: column 1 holds the description,
        ' column 2 the value, 1.000,00 read as 1000.
        Assert.Equal({"1,1 Classe A", "1,2 1000.00000", "2,1 Classe B", "2,2 250.00000"}, Celle.ToArray)
        ' Closing the import window returns to the main window, whose next step closes the
        ' program.
        Importa.Close()
    End Sub

End Class
