''' <summary>
''' The rules of the table formulas as the cell editor and the documents apply them: a table's
''' cells read into DETabellaCelle and shown through VistaTabella, whose AnalizzatoreTabelle
''' evaluates the formulas on the balance 1.
''' </summary>
<Collection("Archivio")>
Public Class FormuleTests
    Private ReadOnly Arc As Archivio

    Public Sub New(ByVal Arc As Archivio)
        Me.Arc = Arc
    End Sub

    ''' <summary>
    ''' An empty table Codice of the balance 1 (3 rows, 3 columns) with the internal code T + Codice.
    ''' </summary>
    Private Shared Sub Tabella(ByVal Codice As Integer, Optional ByVal RiduzioneCifre As Integer = 0)
        Dim C As String = Codice.ToString
        Archivio.Esegui(Archivio.Azienda, "DELETE FROM TabelleTesta WHERE Codice = " & C, "DELETE FROM TabelleCelle WHERE Codice = " & C, _
            "DELETE FROM TabelleCelleContTesto WHERE Codice = " & C, "DELETE FROM TabelleCelleContNum WHERE Codice = " & C, "DELETE FROM TabelleCelleForm WHERE Codice = " & C, _
            "INSERT INTO TabelleTesta (Codice, CodInterno, CodEntitaColl, Descrizione, Tipo, Natura, NumRighe, NumColonne, RiduzioneCifre, TraduzioneDefault, TipoBilRif) VALUES (" & C & ", 'T" & C & "', 1, 'Regole', 2, 1, 3, 3, " & RiduzioneCifre & ", 1, 1)")
    End Sub

    ''' <summary>
    ''' A cell of content type Tipo with its value (text for type 1), value formula, decimals and
    ''' exchange formula.
    ''' </summary>
    Private Shared Sub Cella(ByVal Codice As Integer, ByVal Riga As Integer, ByVal Colonna As Integer, ByVal Tipo As Integer, ByVal Valore As Object, _
                             Optional ByVal Formula As String = Nothing, Optional ByVal Decimali As Integer = -1, Optional ByVal FormulaCambio As String = Nothing)
        Dim Chiave As String = Codice & ", " & Riga & ", " & Colonna
        Archivio.Esegui(Archivio.Azienda, "INSERT INTO TabelleCelle (Codice, PosRiga, PosCol, TipoContenuto, NumeroDecimali, AppCambioRidDec, Bordo) VALUES (" & Chiave & ", " & Tipo & ", " & Decimali & ", 'T', 0)")
        If Tipo = 1 Then
            Archivio.Esegui(Archivio.Azienda, "INSERT INTO TabelleCelleContTesto (Codice, PosRiga, PosCol, CodTraduzione, Contenuto) VALUES (" & Chiave & ", 1, '" & Valore & "')")
        Else
            Archivio.Esegui(Archivio.Azienda, "INSERT INTO TabelleCelleContNum (Codice, PosRiga, PosCol, Valore1, Valore2) VALUES (" & Chiave & ", " & Valore & ", " & Valore & ")")
        End If
        If Formula IsNot Nothing Then Archivio.Esegui(Archivio.Azienda, "INSERT INTO TabelleCelleForm (Codice, PosRiga, PosCol, TipoFormula, Formula) VALUES (" & Chiave & ", 1, '" & Formula.Replace("'", "''") & "')")
        If FormulaCambio IsNot Nothing Then Archivio.Esegui(Archivio.Azienda, "INSERT INTO TabelleCelleForm (Codice, PosRiga, PosCol, TipoFormula, Formula) VALUES (" & Chiave & ", 3, '" & FormulaCambio.Replace("'", "''") & "')")
    End Sub

    ''' <summary>
    ''' The table read and calculated as the cell editor does when it opens it.
    ''' </summary>
    Private Shared Function Calcola(ByVal Env As AppEnv, ByVal Codice As Integer, ByRef Celle As ImpExpData.DETabellaCelle) As AppBase.VistaTabella
        Dim Testa As New AppDBBaseClass.TabelleTeste(Env.EnvConnLocal.Conn, "TesteTab")
        Testa.WhereString = "Codice=?"
        Testa.Param(0) = Codice
        Testa.GetTable()
        Celle = New ImpExpData.DETabellaCelle(Env.EnvConnLocal.Conn, "TabelleCelle", 1)
        Celle.WhereString = "TC.Codice=?"
        Celle.Param(0) = Codice
        Celle.GetTable()
        Dim Vista As New AppBase.VistaTabella(Env, Testa, Celle, TabelleTests.Bilancio(Env))
        Vista.TipoImporto = Analizzatore.TipiImporto.PRIMA_DIVISA
        Vista.AggiornaVista(Celle)
        Return Vista
    End Function

    Private Shared Function Riga(ByVal Celle As ImpExpData.DETabellaCelle, ByVal PosRiga As Integer, ByVal PosCol As Integer) As DataRow
        Return Celle.GetDataTable.Select("PosRiga = " & PosRiga & " AND PosCol = " & PosCol)(0)
    End Function

    ''' <summary>
    ''' A value formula reads the cells of its table (a missing cell is 0, ranges are summed), the
    ''' stored cells of a table through CELLA, another table of the balance through CELLATRC and the
    ''' balance's accounts through CONTO.
    ''' </summary>
    <Theory>
    <InlineData("A1*2", 20)>
    <InlineData("A1+A3", 10)>
    <InlineData("SOMMACOL(A1;A2)", 14)>
    <InlineData("CELLA(2;1)*3", 12)>
    <InlineData("CELLATRC('T931';1;1)+1", 8)>
    <InlineData("CONTO('200')*2", 501)>
    Public Sub FormulaDiValore_RiferimentiEFunzioni(ByVal Formula As String, ByVal Atteso As Decimal)
        Tabella(930)
        Cella(930, 1, 1, 3, 10)
        Cella(930, 2, 1, 2, 4)
        Cella(930, 1, 2, 3, 0, Formula)
        Tabella(931)
        Cella(931, 1, 1, 3, 7)
        Using Risposte As New Schermo
            Dim Celle As ImpExpData.DETabellaCelle = Nothing
            Calcola(Archivio.Accedi(), 930, Celle)
            Assert.Equal(Atteso, CDec(Riga(Celle, 1, 2)("PValore1")))
            Assert.Empty(Risposte.Messaggi)
        End Using
    End Sub

    ''' <summary>
    ''' The result of a formula is rounded to the cell's decimals before the table's digit reduction
    ''' divides it; the second currency is the first times the exchange formula; a text formula gives
    ''' the cell's text.
    ''' </summary>
    <Fact>
    Public Sub Valori_DecimaliRiduzioneCambioTesto()
        Tabella(932, 3)
        Cella(932, 1, 1, 3, 12345.678)
        Cella(932, 1, 2, 3, 0, "A1", 1)
        Cella(932, 2, 2, 3, 0, "A1", -1, "2")
        Cella(932, 3, 1, 1, "x", "CONCATENA('Tot';'ale')")
        Using Risposte As New Schermo
            Dim Celle As ImpExpData.DETabellaCelle = Nothing
            Dim Vista As AppBase.VistaTabella = Calcola(Archivio.Accedi(), 932, Celle)
            Assert.Equal(12.3457D, CDec(Riga(Celle, 1, 2)("PValore1")))
            Assert.Equal(12.345678D, CDec(Riga(Celle, 2, 2)("PValore1")))
            Assert.Equal(24.691356D, CDec(Riga(Celle, 2, 2)("PValore2")))
            Assert.Equal("Totale", Vista.GetTable.Rows(2)(0))
            Assert.Empty(Risposte.Messaggi)
        End Using
    End Sub

    ''' <summary>
    ''' An amount formula that fails in the second currency (it reads a cell without a second-currency
    ''' value) shows #Error, and the formula calculated after it still takes the first currency.
    ''' </summary>
    <Fact>
    Public Sub SecondaDivisaInErrore_FormuleSeguentiInPrimaDivisa()
        Tabella(935)
        Cella(935, 1, 1, 3, 10)
        Cella(935, 1, 2, 3, 0, "A1*2")
        Cella(935, 2, 1, 3, 5)
        Cella(935, 2, 2, 3, 0, "A2")
        Archivio.Esegui(Archivio.Azienda, "UPDATE TabelleCelleContNum SET Valore2 = NULL WHERE Codice = 935 AND PosRiga = 1 AND PosCol = 1", _
            "UPDATE TabelleCelleContNum SET Valore2 = 7 WHERE Codice = 935 AND PosRiga = 2 AND PosCol = 1")
        Dim Celle As ImpExpData.DETabellaCelle = Nothing
        Dim Vista As AppBase.VistaTabella = Calcola(Archivio.Accedi(), 935, Celle)
        Assert.Equal("#Error", Vista.GetTable.Rows(0)(1))
        Assert.Equal(5D, CDec(Riga(Celle, 2, 2)("PValore1")))
    End Sub

    ''' <summary>
    ''' A style stored without a text colour, which the styles screen shows black, does not stop a
    ''' table from opening.
    ''' </summary>
    <Fact>
    Public Sub Valori_ConUnoStileSenzaColore()
        Archivio.Esegui(Archivio.Catalogo, "DELETE FROM Stili WHERE Codice = 9", _
            "INSERT INTO Stili (Codice, Nome, NomeFont, SizeFont, Grassetto, Corsivo, Sottolineato, Barrato, BackColor, ForeColor) VALUES (9, 'Nota', 'Microsoft Sans Serif', 8.25, 'F', 'F', 'F', 'F', NULL, NULL)")
        Tabella(934)
        Cella(934, 1, 1, 3, 10)
        Dim Celle As ImpExpData.DETabellaCelle = Nothing
        Assert.Equal(10D, CDec(Calcola(Archivio.Accedi(), 934, Celle).GetTable.Rows(0)(0)))
    End Sub

    ''' <summary>
    ''' STAMPABILANCIO with an empty list of account types and the internal code of a print layout
    ''' of the balance's structure turns its row into one row per balance line of any type, the
    ''' layout's column of the current period holding the line's amount beside the columns (and an
    ''' account's column) of other periods, here without a balance; with one parameter it selects no
    ''' layout and gives nothing.
    ''' </summary>
    <Fact>
    Public Sub StampaBilancio_SenzaTipiDiConto()
        Archivio.Esegui(Archivio.Catalogo, "DELETE FROM StampaTemplateTeste WHERE Codice = 936", "DELETE FROM StampaTemplateColonne WHERE Codice = 936", _
            "INSERT INTO StampaTemplateTeste (Codice, CodInterno, CodStruttura, TipoConto, StileStruttura) VALUES (936, 'L936', 5, 'X', 'F')", _
            "INSERT INTO StampaTemplateColonne (Codice, Conto, Sottoconto, Posizione, TipoContenuto, NoContenuto, Divisa, Periodo) VALUES (936, '_@', '_@', 1, 1, 'F', 1, 'A'), (936, '_@', '_@', 2, 1, 'F', 1, 'B'), (936, '100', '000', 3, 1, 'F', 1, 'C')")
        Tabella(936)
        Cella(936, 1, 1, 1, "", "STAMPABILANCIO('';'L936')")
        Dim Celle As ImpExpData.DETabellaCelle = Nothing
        Dim Vista As AppBase.VistaTabella = Calcola(Archivio.Accedi(), 936, Celle)
        Assert.Equal({1000D, 250.5D}, {CDec(Riga(Celle, 1, 2)("PValore1")), CDec(Riga(Celle, 2, 2)("PValore1"))})
        Assert.Equal(TipoFormula.Null, Vista.DetTipoFormula("STAMPABILANCIO('A')"))
    End Sub

    ''' <summary>
    ''' STAMPABILANCIO with an account type that none of the balance's lines has finds no line: its
    ''' row goes with its cells, the table keeps one row fewer, the row above keeps its value, and no
    ''' error is shown.
    ''' </summary>
    <Fact>
    Public Sub StampaBilancio_NessunaRigaDelTipo()
        Archivio.Esegui(Archivio.Catalogo, "DELETE FROM StampaTemplateTeste WHERE Codice = 939", "DELETE FROM StampaTemplateColonne WHERE Codice = 939", _
            "INSERT INTO StampaTemplateTeste (Codice, CodInterno, CodStruttura, TipoConto, StileStruttura) VALUES (939, 'L939', 5, 'X', 'F')", _
            "INSERT INTO StampaTemplateColonne (Codice, Conto, Sottoconto, Posizione, TipoContenuto, NoContenuto, Divisa, Periodo) VALUES (939, '_@', '_@', 1, 1, 'F', 1, 'A')")
        Tabella(939)
        Cella(939, 1, 1, 3, 7)
        Cella(939, 2, 1, 1, "", "STAMPABILANCIO('Z';'L939')")
        Using Risposte As New Schermo
            Dim Celle As ImpExpData.DETabellaCelle = Nothing
            Dim Vista As AppBase.VistaTabella = Calcola(Archivio.Accedi(), 939, Celle)
            Assert.Equal(2, Vista.NumeroRighe)
            Assert.Equal(1, Celle.GetDataTable.Rows.Count)
            Assert.Equal(7D, CDec(Riga(Celle, 1, 1)("PValore1")))
            Assert.Empty(Risposte.Messaggi)
        End Using
    End Sub

    ''' <summary>
    ''' IMPDATIESTERNI, as a variable table is generated from the balance's external data, writes a
    ''' data row's columns into its own row from its cell on, past the formula cells beside it.
    ''' </summary>
    <Fact>
    Public Sub DatiEsterni_OltreLeCelleConFormula()
        Archivio.Esegui(Archivio.Catalogo, "DELETE FROM Attributi WHERE Codice IN (937, 938)", "INSERT INTO Attributi (Codice, CodInterno, Tipo) VALUES (937, 'IMPA', 1), (938, 'IMPB', 1)")
        Archivio.Esegui(Archivio.Azienda, "DELETE FROM DatiEsterni WHERE CodDefinizione = 937", "DELETE FROM BilanciDatiEsterni WHERE DatiEsterniID = 937", _
            "INSERT INTO BilanciDatiEsterni (BilancioID, DatiEsterniID) VALUES (1, 937)", _
            "INSERT INTO DatiEsterni (CodDefinizione, CodTabella, PosRiga, Colonna, Valore) VALUES (937, 'PERS', 1, 'IMPA', 10), (937, 'PERS', 1, 'IMPB', 20)")
        Tabella(937)
        Cella(937, 1, 1, 3, 0, "IMPDATIESTERNI('PERS';'IMPA,IMPB';'';9;'')")
        Cella(937, 1, 2, 3, 0, "A1*2")
        Cella(937, 1, 3, 3, 0, "A1*3")
        Dim Env As AppEnv = Archivio.Accedi()
        Dim Celle As New ImpExpData.DETabellaCelle(Env.EnvConnLocal.Conn, "TabelleCelle", 1)
        Celle.WhereString = "TC.Codice=?"
        Celle.Param(0) = 937
        Celle.GetTable()
        Dim Righe As New ImpExpData.DETabelleRigheCol(Env.EnvConnLocal.Conn, "Righe", AppDBBaseClass.TabelleRigheCol.Tipo.Riga)
        Righe.WhereString = "Codice=?"
        Righe.Param(0) = 937
        Righe.GetTable()
        Dim Analizzatore As New AppBase.AnalizzatoreDatiEsterni(Env, Celle.GetDataTable, Righe.GetDataTable)
        Analizzatore.Parameter("BilanciTeste.Codice") = 1
        Analizzatore.Analizza(Riga(Celle, 1, 1))
        Assert.Equal("10 A1*2 A1*3 20", Riga(Celle, 1, 1)("Valore1") & " " & Riga(Celle, 1, 2)("Formula") & " " & Riga(Celle, 1, 3)("Formula") & " " & Riga(Celle, 1, 4)("Valore1"))
    End Sub

    ''' <summary>
    ''' What a formula gives decides the content type of the cell written with it: a number, a text,
    ''' nothing (an account not in the balance), or not a formula at all.
    ''' </summary>
    <Theory>
    <InlineData("A1*2", TipoFormula.Numero)>
    <InlineData("CONCATENA('a';'b')", TipoFormula.Stringa)>
    <InlineData("CONTO('999')", TipoFormula.Null)>
    <InlineData("'a'*2", TipoFormula.Indeterminata)>
    Public Sub TipoDellaFormula(ByVal Formula As String, ByVal Atteso As TipoFormula)
        Tabella(933)
        Cella(933, 1, 1, 3, 10)
        Dim Celle As ImpExpData.DETabellaCelle = Nothing
        Dim Vista As AppBase.VistaTabella = Calcola(Archivio.Accedi(), 933, Celle)
        Assert.Equal(Atteso, Vista.DetTipoFormula(Formula))
    End Sub

    ''' <summary>
    ''' When rows or columns are inserted or deleted the formulas follow them: references move
    ''' unless fixed with $ (arguments and quoted text stay), a reference to a deleted row becomes
    ''' #ErrRif, and the cells that CELLATRC reads in another table move with that table's columns.
    ''' </summary>
    <Fact>
    Public Sub Formule_RimappateConRigheEColonne()
        Dim Analizzatore As New AppBase.AnalizzatoreTabelle(Archivio.Accedi())
        Assert.Equal("A3+$B4+C$3", Analizzatore.ReplicaFormula("A1+$B2+C$3", 2))
        Assert.Equal("ARROTONDA(A3;2)+'a'", Analizzatore.ReplicaFormula("ARROTONDA(A1;2)+'a'", 2))
        Assert.Equal("#ErrRif+A4", Analizzatore.ReplicaFormula("A2+A5", -1, 2, 0, 999999, False))
        Assert.Equal("CELLATRC('T1';3;3)*2", Analizzatore.AggiornaFormula("CELLATRC('T1';3;4)*2", 0, 999999, -1, 2))
        Assert.Equal("CELLATRC('T1';5;4)", Analizzatore.AggiornaFormula("CELLATRC('T1';3;4)", 2, 2, 0, 999999))
    End Sub
End Class
