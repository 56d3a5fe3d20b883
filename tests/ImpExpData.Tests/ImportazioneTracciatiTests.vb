''' <summary>
''' Text files imported through a layout (Tracciati_Teste, Tracciati_Righe, Tracciati_Righe_Parametri)
''' into the table the layout names, as FlatMapExecutor does: the good lines become rows, a line
''' with a value the layout does not accept is reported through ImportError and left out.
''' </summary>
<Collection("Archivio")>
Public Class ImportazioneTracciatiTests
    Private ReadOnly Arc As Archivio
    Private ReadOnly Errori As New ArrayList

    Public Sub New(ByVal Arc As Archivio)
        Me.Arc = Arc
    End Sub

    Private Sub Errore(ByVal e As MapExecException, ByRef CurrentRow As DataRow, ByRef RetryUpdate As Boolean)
        Errori.Add(e.ErrNum)
    End Sub

    ''' <summary>
    ''' A layout of one sequence into DatiBilancio, CodDefinizione given as a parameter; Campi holds
    ''' NomeCampoExt, CampoExtDa, CampoExtA, NomeCampoInt, TipoCampoInt, Chiave for each field.
    ''' </summary>
    Private Sub Tracciato(ByVal Codice As Integer, ByVal TipoFlusso As Integer, ByVal CodDefinizione As Integer, ByVal ParamArray Campi()() As Object)
        Arc.Esegui("DELETE FROM Tracciati_Righe WHERE Codice=" & Codice, _
                   "DELETE FROM Tracciati_Righe_Parametri WHERE Codice=" & Codice, _
                   "DELETE FROM Tracciati_Teste WHERE Codice=" & Codice, _
                   "DELETE FROM DatiBilancio WHERE CodDefinizione=" & CodDefinizione, _
                   "INSERT INTO Tracciati_Teste (Codice, Sequenza, Descrizione, NomeTabella, TipoFlusso, SeparatoreCampo, SeparatoreDecimali, SeparatoreMigliaia, NonImportareRigaSeErrore, TabellaLocale) " & _
                   "VALUES (" & Codice & ", 1, 'Saldi', 'DatiBilancio', " & TipoFlusso & ", ';', ',', '.', 'F', 'F')", _
                   "INSERT INTO Tracciati_Righe_Parametri (Codice, Sequenza, NomeCampoInt, Valore) VALUES (" & Codice & ", 1, 'CodDefinizione', '" & CodDefinizione & "')")
        For Each Campo() As Object In Campi
            Arc.Esegui("INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, CampoExtA, NomeCampoInt, TipoCampoInt, Chiave) VALUES (" & _
                       Codice & ", 1, '" & Campo(0) & "', " & Campo(1) & ", " & Campo(2) & ", '" & Campo(3) & "', " & Campo(4) & ", '" & Campo(5) & "')")
        Next
    End Sub

    ''' <summary>
    ''' A second sequence of the layout, into DatiBilancio again (the trailing # is dropped), with its
    ''' own CodDefinizione parameter; Campi as for Tracciato.
    ''' </summary>
    Private Sub SecondaSequenza(ByVal Codice As Integer, ByVal CodDefinizione As Integer, ByVal ParamArray Campi()() As Object)
        Arc.Esegui("INSERT INTO Tracciati_Teste (Codice, Sequenza, Descrizione, NomeTabella, TabellaLocale) VALUES (" & Codice & ", 2, 'Righe', 'DatiBilancio#', 'F')", _
                   "INSERT INTO Tracciati_Righe_Parametri (Codice, Sequenza, NomeCampoInt, Valore) VALUES (" & Codice & ", 2, 'CodDefinizione', '" & CodDefinizione & "')")
        For Each Campo() As Object In Campi
            Arc.Esegui("INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, CampoExtA, NomeCampoInt, TipoCampoInt, Chiave) VALUES (" & _
                       Codice & ", 2, '" & Campo(0) & "', " & Campo(1) & ", " & Campo(2) & ", '" & Campo(3) & "', " & Campo(4) & ", '" & Campo(5) & "')")
        Next
    End Sub

    Private Function Importa(ByVal Codice As Integer, ByVal NomeFile As String, ByVal ParamArray Righe() As String) As FlatMapExecutor
        File.WriteAllLines(Path.Combine(Arc.Cartella, NomeFile), Righe)
        Dim Conn As AppDbConnection = Arc.Connessione()
        Dim Esecutore As New FlatMapExecutor(FunctionsAvaible.IMPORT, Conn, Conn)
        AddHandler Esecutore.ImportError, AddressOf Errore
        Esecutore.StructureCode = Codice
        Esecutore.FileName = NomeFile
        Esecutore.FilePath = Arc.Cartella
        Esecutore.TrimStringField = True
        Esecutore.Execute()
        Conn.Close()
        Return Esecutore
    End Function

    Private Function Importati(ByVal CodDefinizione As Integer) As String
        Return Join(Arc.Righe("SELECT CodInterno, CodConto, Descrizione, Importo FROM DatiBilancio WHERE CodDefinizione=" & CodDefinizione & " ORDER BY CodInterno"), "|")
    End Function

    <Fact>
    Public Sub FileDelimitato()
        Tracciato(901, 0, 71, _
                  New Object() {"Riga", 1, "NULL", "CodInterno", 1, "T"}, _
                  New Object() {"Conto", 2, "NULL", "CodConto", 10, "F"}, _
                  New Object() {"Descr", 3, "NULL", "Descrizione", 10, "F"}, _
                  New Object() {"Saldo", 4, "NULL", "Importo", 1, "F"})
        Dim Esecutore As FlatMapExecutor = Importa(901, "Saldi.csv", _
            "1;A100;Cassa;1.500,50", _
            "2;A200;Banca;mille", _
            "3;A300;Crediti;-200")

        Assert.Equal("1 A100 Cassa 1500.50000|3 A300 Crediti -200.00000", Importati(71))
        Assert.Equal(New Object() {2}, Errori.ToArray)
        Assert.Equal(3, Esecutore.RecordCount)
    End Sub

    <Fact>
    Public Sub FileAPosizioniFisse()
        Tracciato(902, 1, 72, _
                  New Object() {"1", 1, 4, "CodInterno", 1, "T"}, _
                  New Object() {"2", 5, 10, "CodConto", 10, "F"}, _
                  New Object() {"3", 11, 22, "Descrizione", 10, "F"}, _
                  New Object() {"4", 23, 32, "Importo", 1, "F"})
        Importa(902, "Saldi.txt", _
            "0001B100  Fornitori      1.234,00", _
            "0002B200  Clienti        12A4", _
            "0003B300  Ratei            75,00")

        Assert.Equal("1 B100 Fornitori 1234.00000|3 B300 Ratei 75.00000", Importati(72))
        Assert.Equal(New Object() {2}, Errori.ToArray)
    End Sub

    ''' <summary>
    ''' A line of spaces between records is skipped like an empty one, when the executor reads the
    ''' file (GetLine) as when the engines do (FetchLine).
    ''' </summary>
    <Fact>
    Public Sub RigaDiSoliSpazi()
        Tracciato(903, 0, 73, _
                  New Object() {"Riga", 1, "NULL", "CodInterno", 1, "T"}, _
                  New Object() {"Saldo", 2, "NULL", "Importo", 1, "F"})
        Dim Esecutore As FlatMapExecutor = Importa(903, "Spazi.csv", "1;mille", "   ", "2;5")

        Assert.Equal(New Object() {2}, Errori.ToArray)
        Assert.Equal(2, Esecutore.RecordCount)
        Dim Sorgente As New ExtSrcTxt("Spazi.csv", Arc.Cartella, ExtSrcTxt.TypeIE.Separator, ExtSrcTxt.Direction.Import)
        Sorgente.FetchLine()
        Sorgente.FetchLine()
        Sorgente.Dispose()
        Assert.Equal("2;5", Sorgente.CurrentLine)
    End Sub

    ''' <summary>
    ''' Execute run again on the same layout, FileName naming another file: that file is imported too.
    ''' </summary>
    <Fact>
    Public Sub SecondaEsecuzioneSuAltroFile()
        Tracciato(904, 0, 74, _
                  New Object() {"Riga", 1, "NULL", "CodInterno", 1, "T"}, _
                  New Object() {"Saldo", 2, "NULL", "Importo", 1, "F"})
        Dim Esecutore As FlatMapExecutor = Importa(904, "Primo.csv", "1;5")
        File.WriteAllLines(Path.Combine(Arc.Cartella, "Secondo.csv"), {"2;7"})
        Esecutore.FileName = "Secondo.csv"
        Esecutore.Execute()

        Assert.Equal("1   5.00000|2   7.00000", Importati(74))
        Assert.Equal(1, Esecutore.RecordCount)
    End Sub

    ''' <summary>
    ''' A parameter set after LoadStructure, as the import screen sets CodDefinizione: the first line
    ''' takes the layout's other parameters too.
    ''' </summary>
    <Fact>
    Public Sub ParametroDatoDopoIlCaricamento()
        Tracciato(905, 0, 75, _
                  New Object() {"Riga", 1, "NULL", "CodInterno", 1, "T"}, _
                  New Object() {"Saldo", 2, "NULL", "Importo", 1, "F"})
        Arc.Esegui("DELETE FROM DatiBilancio WHERE CodDefinizione=76", _
                   "INSERT INTO Tracciati_Righe_Parametri (Codice, Sequenza, NomeCampoInt, Valore) VALUES (905, 1, 'CodConto', 'C1')")
        File.WriteAllLines(Path.Combine(Arc.Cartella, "Definizione.csv"), {"1;5", "2;7"})
        Dim Conn As AppDbConnection = Arc.Connessione()
        Dim Esecutore As New FlatMapExecutor(FunctionsAvaible.IMPORT, Conn, Conn)
        Esecutore.StructureCode = 905
        Esecutore.FileName = "Definizione.csv"
        Esecutore.FilePath = Arc.Cartella
        Esecutore.LoadStructure()
        Esecutore.Param(1, "CodDefinizione") = 76
        Esecutore.Execute()
        Conn.Close()

        Assert.Equal("1 C1  5.00000|2 C1  7.00000", Importati(76))
    End Sub

    ''' <summary>
    ''' Two sequences into the same table: a line whose first sequence repeats the previous line's
    ''' still writes its second sequence with that sequence's parameters.
    ''' </summary>
    <Fact>
    Public Sub SecondaSequenzaConLaPrimaInvariata()
        Tracciato(906, 0, 77, _
                  New Object() {"Riga", 1, "NULL", "CodInterno", 1, "T"}, _
                  New Object() {"Conto", 2, "NULL", "CodConto", 10, "F"})
        SecondaSequenza(906, 77, _
                  New Object() {"Riga2", 3, "NULL", "CodInterno", 1, "T"}, _
                  New Object() {"Saldo", 4, "NULL", "Importo", 1, "F"})
        Importa(906, "Sequenze.csv", "1;A100;2;5", "1;A100;3;6")

        Assert.Equal("1 A100  |2   5.00000|3   6.00000", Importati(77))
    End Sub

    ''' <summary>
    ''' Fixed width, strings trimmed: a head sequence whose padded text repeats the previous line's is
    ''' not written again, so it raises no duplicate error, and the lines' second sequences all go in.
    ''' </summary>
    <Fact>
    Public Sub TestataAPosizioniFisseRipetuta()
        Tracciato(907, 1, 78, _
                  New Object() {"1", 1, 4, "CodInterno", 1, "T"}, _
                  New Object() {"2", 5, 10, "CodConto", 10, "F"})
        SecondaSequenza(907, 78, _
                  New Object() {"3", 11, 14, "CodInterno", 1, "T"}, _
                  New Object() {"4", 15, 20, "Importo", 1, "F"})
        Importa(907, "Testate.txt", "0001A100  0002     5", "0001A100  0003     6")

        Assert.Equal("1 A100  |2   5.00000|3   6.00000", Importati(78))
        Assert.Empty(Errori)
    End Sub
End Class
