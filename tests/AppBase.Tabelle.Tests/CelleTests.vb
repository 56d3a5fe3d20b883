Imports System.Reflection
Imports DevExpress.XtraGrid.Views.Grid

''' <summary>
''' The editor of a table's cells (TabelleCelle) as the Celle command of the tables window opens
''' it: cells written in the view, the recalculation, merged cells, row and column properties and
''' the translations of a cell's text.
''' </summary>
<Collection("Archivio")>
Public Class CelleTests
    Private ReadOnly Arc As Archivio

    Public Sub New(ByVal Arc As Archivio)
        Me.Arc = Arc
    End Sub

    ''' <summary>
    ''' The table Codice of the balance 1 with 4 rows and 3 columns: A1 "Voce", B1 "Importo",
    ''' A2..A4 "Crediti", "Debiti", "Totale", B2 = CONTO('100'), B3 = CONTO('200'), B4 = B2+B3.
    ''' </summary>
    Friend Shared Sub Tabella(ByVal Codice As Integer)
        Dim C As String = Codice.ToString
        Archivio.Esegui(Archivio.Azienda, _
          "DELETE FROM TabelleTesta WHERE Codice = " & C, "DELETE FROM TabelleCelle WHERE Codice = " & C, _
          "DELETE FROM TabelleCelleContTesto WHERE Codice = " & C, "DELETE FROM TabelleCelleContNum WHERE Codice = " & C, _
          "DELETE FROM TabelleCelleForm WHERE Codice = " & C, "DELETE FROM TabelleCelleUnione WHERE Codice = " & C, _
          "DELETE FROM TabelleRigheCol WHERE Codice = " & C, _
          "INSERT INTO TabelleTesta (Codice, CodInterno, CodEntitaColl, Descrizione, Tipo, Natura, NumRighe, NumColonne, RiduzioneCifre, TraduzioneDefault, TipoBilRif) VALUES (" & C & ", 'T" & C & "', 1, 'Prova', 2, 1, 4, 3, 0, 1, 1)", _
          "INSERT INTO TabelleCelle (Codice, PosRiga, PosCol, TipoContenuto, NumeroDecimali, AppCambioRidDec, Bordo) VALUES (" & C & ", 1, 1, 1, -1, 'T', 0), (" & C & ", 1, 2, 1, -1, 'T', 0), (" & C & ", 2, 1, 1, -1, 'T', 0), (" & C & ", 2, 2, 3, -1, 'T', 0), (" & C & ", 3, 1, 1, -1, 'T', 0), (" & C & ", 3, 2, 3, -1, 'T', 0), (" & C & ", 4, 1, 1, -1, 'T', 0), (" & C & ", 4, 2, 3, -1, 'T', 0)", _
          "INSERT INTO TabelleCelleContTesto (Codice, PosRiga, PosCol, CodTraduzione, Contenuto) VALUES (" & C & ", 1, 1, 1, 'Voce'), (" & C & ", 1, 2, 1, 'Importo'), (" & C & ", 2, 1, 1, 'Crediti'), (" & C & ", 3, 1, 1, 'Debiti'), (" & C & ", 4, 1, 1, 'Totale')", _
          "INSERT INTO TabelleCelleContNum (Codice, PosRiga, PosCol, Valore1, Valore2) VALUES (" & C & ", 2, 2, 0, 0), (" & C & ", 3, 2, 0, 0), (" & C & ", 4, 2, 0, 0)", _
          "INSERT INTO TabelleCelleForm (Codice, PosRiga, PosCol, TipoFormula, Formula) VALUES (" & C & ", 2, 2, 1, 'CONTO(''100'')'), (" & C & ", 3, 2, 1, 'CONTO(''200'')'), (" & C & ", 4, 2, 1, 'B2+B3')")
    End Sub

    ''' <summary>
    ''' The tables window of the balance, on the table Codice, with its cells opened by Celle.
    ''' </summary>
    Friend Shared Function ApriCelle(ByVal Env As AppEnv, ByVal Codice As Integer, ByRef Elenco As AppBase.TabelleTesta) As AppBase.TabelleCelle
        Elenco = TabelleTests.ElencoTabelle(Env)
        Dim Griglia As GridView = DirectCast(Schermo.Controllo(Elenco, "ListGrid"), AppComponents.AppGrid).GridView2
        For i As Integer = 0 To Griglia.RowCount - 1
            If Griglia.GetDataRow(i)("Codice") = Codice Then Griglia.FocusedRowHandle = i
        Next
        Schermo.Premi(Elenco, "CmdToolBar", "Celle")
        Return Application.OpenForms("TabelleCelle")
    End Function

    Private Shared Function Vista(ByVal Celle As AppBase.TabelleCelle) As GridView
        Return DirectCast(Schermo.Campo(Celle, "prvVistaTabView"), GridView)
    End Function

    ''' <summary>
    ''' What the view shows at the row and column (1-based).
    ''' </summary>
    Friend Shared Function Mostrato(ByVal Celle As AppBase.TabelleCelle, ByVal Riga As Integer, ByVal Colonna As Integer) As String
        Return Vista(Celle).GetRowCellValue(Riga - 1, Vista(Celle).Columns(Colonna - 1)).ToString
    End Function

    ''' <summary>
    ''' Writes a cell in the view as the user does: focus, F2, the text, Enter.
    ''' </summary>
    Friend Shared Sub Scrivi(ByVal Celle As AppBase.TabelleCelle, ByVal Riga As Integer, ByVal Colonna As Integer, ByVal Testo As String)
        Dim V As GridView = Vista(Celle)
        V.FocusedRowHandle = Riga - 1
        V.FocusedColumn = V.Columns(Colonna - 1)
        Tasto(V, Keys.F2)
        DirectCast(V.ActiveEditor, DorleMex.XtraEditors.BaseEdit).EditValue = Testo
        V.HideEditor()
        Application.DoEvents()
    End Sub

    Private Shared Sub Tasto(ByVal V As GridView, ByVal Tasto As Keys)
        GetType(GridView).GetMethod("RaiseKeyDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(V, New Object() {New KeyEventArgs(Tasto)})
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' A formula typed into an empty cell is stored as the cell's value formula and shown
    ''' calculated; a text typed over a cell replaces its text; a number becomes an amount.
    ''' </summary>
    <Fact>
    Public Sub ScritturaNellaVista_FormulaTestoNumero()
        Tabella(901)
        Using Risposte As New Schermo
            Dim Elenco As AppBase.TabelleTesta = Nothing
            Dim Celle As AppBase.TabelleCelle = ApriCelle(Archivio.Accedi(), 901, Elenco)
            Try
                Assert.Equal("1,250.5", Mostrato(Celle, 4, 2))
                Scrivi(Celle, 2, 3, "=B2*2")
                Scrivi(Celle, 3, 1, "Fornitori")
                Scrivi(Celle, 3, 3, "12.5")
                Assert.Empty(Risposte.Messaggi)
                Assert.Equal("B2*2", Archivio.Valore(Archivio.Azienda, "SELECT Formula FROM TabelleCelleForm WHERE Codice = 901 AND PosRiga = 2 AND PosCol = 3 AND TipoFormula = 1"))
                Assert.Equal(3, CInt(Archivio.Valore(Archivio.Azienda, "SELECT TipoContenuto FROM TabelleCelle WHERE Codice = 901 AND PosRiga = 2 AND PosCol = 3")))
                Assert.Equal("Fornitori", Archivio.Valore(Archivio.Azienda, "SELECT Contenuto FROM TabelleCelleContTesto WHERE Codice = 901 AND PosRiga = 3 AND PosCol = 1 AND CodTraduzione = 1"))
                Assert.Equal(12.5D, CDec(Archivio.Valore(Archivio.Azienda, "SELECT Valore1 FROM TabelleCelleContNum WHERE Codice = 901 AND PosRiga = 3 AND PosCol = 3")))
                Assert.Equal("2,000", Mostrato(Celle, 2, 3))
                Assert.Equal("Fornitori", Mostrato(Celle, 3, 1))
            Finally
                Celle.Close()
                Elenco.Close()
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Valorizza stores the calculated amounts of the formula cells as their values.
    ''' </summary>
    <Fact>
    Public Sub Valorizza_SalvaGliImportiCalcolati()
        Tabella(902)
        Using Risposte As New Schermo
            Dim Elenco As AppBase.TabelleTesta = Nothing
            Dim Celle As AppBase.TabelleCelle = ApriCelle(Archivio.Accedi(), 902, Elenco)
            Try
                Schermo.Premi(Celle, "CmdToolBar", "Valorizza")
                Assert.Empty(Risposte.Messaggi)
                Assert.Equal(1000D, CDec(Archivio.Valore(Archivio.Azienda, "SELECT Valore1 FROM TabelleCelleContNum WHERE Codice = 902 AND PosRiga = 2 AND PosCol = 2")))
                Assert.Equal(1250.5D, CDec(Archivio.Valore(Archivio.Azienda, "SELECT Valore1 FROM TabelleCelleContNum WHERE Codice = 902 AND PosRiga = 4 AND PosCol = 2")))
                Assert.Equal(1250.5D, CDec(Archivio.Valore(Archivio.Azienda, "SELECT Valore2 FROM TabelleCelleContNum WHERE Codice = 902 AND PosRiga = 4 AND PosCol = 2")))
            Finally
                Celle.Close()
                Elenco.Close()
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Cells merged in the window of the merged cells (Celle unite) are stored and drawn as one
    ''' region from their origin cell; a region over cells that hold content is refused.
    ''' </summary>
    <Fact>
    Public Sub CelleUnite_RegioneSalvataEVista()
        Tabella(903)
        Using Risposte As New Schermo
            Dim Elenco As AppBase.TabelleTesta = Nothing
            Dim Celle As AppBase.TabelleCelle = ApriCelle(Archivio.Accedi(), 903, Elenco)
            Try
                Schermo.Premi(Celle, "CmdToolBar", "Celle unite")
                Dim Unione As Form = Application.OpenForms("TabelleCelleUnione")
                Schermo.Premi(Unione, "CmdToolBar", 0)
                Schermo.Testo(Unione, "PosRiga") = "1"
                Schermo.Testo(Unione, "DescPosCol") = "B"
                Schermo.Testo(Unione, "Lunghezza") = "1"
                Schermo.Testo(Unione, "Larghezza") = "2"
                Schermo.Premi(Unione, "ConfToolBar", 0)
                Assert.Empty(Risposte.Messaggi)
                Assert.Equal(2, CInt(Archivio.Valore(Archivio.Azienda, "SELECT Larghezza FROM TabelleCelleUnione WHERE Codice = 903 AND PosRiga = 1 AND PosCol = 2")))
                Dim Mappa As AppBase.VistaTabella = Schermo.Campo(Celle, "prvVistaTab")
                Assert.Equal(New Rectangle(2, 1, 2, 1), Mappa.LeggiInfoCellaUnione(1, 3))

                Schermo.Premi(Unione, "CmdToolBar", 0)
                Schermo.Testo(Unione, "PosRiga") = "2"
                Schermo.Testo(Unione, "DescPosCol") = "A"
                Schermo.Testo(Unione, "Lunghezza") = "2"
                Schermo.Testo(Unione, "Larghezza") = "1"
                Schermo.Premi(Unione, "ConfToolBar", 0)
                Assert.Equal("Le celle da unire non sono vuote.", Risposte.Messaggi.Single)
                Assert.Equal(1, CInt(Archivio.Valore(Archivio.Azienda, "SELECT COUNT(*) FROM TabelleCelleUnione WHERE Codice = 903")))
                Schermo.Premi(Unione, "ConfToolBar", 1)
                Unione.Close()
            Finally
                Celle.Close()
                Elenco.Close()
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' A stored merge A2:A3 moved in the window of the merged cells to column C, by its letter, is
    ''' saved there: C2:C3.
    ''' </summary>
    <Fact>
    Public Sub CelleUnite_ColonnaModificata()
        Tabella(919)
        Archivio.Esegui(Archivio.Azienda, "DELETE FROM TabelleCelle WHERE Codice = 919 AND PosRiga = 3 AND PosCol = 1", _
          "INSERT INTO TabelleCelle (Codice, PosRiga, PosCol, TipoContenuto, NumeroDecimali, AppCambioRidDec, Bordo) VALUES (919, 2, 3, 1, -1, 'T', 0)", _
          "INSERT INTO TabelleCelleUnione (Codice, PosRiga, PosCol, Larghezza, Lunghezza) VALUES (919, 2, 1, 1, 2)")
        ModificaCelleUnite(919, "DescPosCol", "C")
        Assert.Equal(3, CInt(Archivio.Valore(Archivio.Azienda, "SELECT PosCol FROM TabelleCelleUnione WHERE Codice = 919 AND PosRiga = 2")))
    End Sub
    ''' <summary>
    ''' A stored merge A2:A3 made one row taller in the window of the merged cells is saved as
    ''' A2:A4.
    ''' </summary>
    <Fact>
    Public Sub CelleUnite_RegioneAllungata()
        Tabella(907)
        Archivio.Esegui(Archivio.Azienda, "DELETE FROM TabelleCelle WHERE Codice = 907 AND PosCol = 1 AND PosRiga > 2", _
          "INSERT INTO TabelleCelleUnione (Codice, PosRiga, PosCol, Larghezza, Lunghezza) VALUES (907, 2, 1, 1, 2)")
        ModificaCelleUnite(907, "Lunghezza", "3")
        Assert.Equal(3, CInt(Archivio.Valore(Archivio.Azienda, "SELECT Lunghezza FROM TabelleCelleUnione WHERE Codice = 907")))
    End Sub
    ''' <summary>
    ''' In the window of the merged cells of the table, the first stored merge takes the value in
    ''' that field and is confirmed with no message.
    ''' </summary>
    Private Sub ModificaCelleUnite(ByVal Codice As Integer, ByVal Campo As String, ByVal Valore As String)
        Using Risposte As New Schermo
            Dim Elenco As AppBase.TabelleTesta = Nothing
            Dim Celle As AppBase.TabelleCelle = ApriCelle(Archivio.Accedi(), Codice, Elenco)
            Try
                Schermo.Premi(Celle, "CmdToolBar", "Celle unite")
                Dim Unione As Form = Application.OpenForms("TabelleCelleUnione")
                Schermo.Premi(Unione, "CmdToolBar", 1)
                Schermo.Testo(Unione, Campo) = Valore
                Schermo.Premi(Unione, "ConfToolBar", 0)
                Unione.Close()
                Assert.Empty(Risposte.Messaggi)
            Finally
                Celle.Close()
                Elenco.Close()
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' The properties of a column set in its window (Colonne) are stored and the view takes them:
    ''' a right-aligned column.
    ''' </summary>
    <Fact>
    Public Sub ProprietaColonna_SalvateEApplicateAllaVista()
        Tabella(904)
        Using Risposte As New Schermo
            Dim Elenco As AppBase.TabelleTesta = Nothing
            Dim Celle As AppBase.TabelleCelle = ApriCelle(Archivio.Accedi(), 904, Elenco)
            Try
                Dim V As GridView = Vista(Celle)
                V.FocusedColumn = V.Columns(1)
                Application.DoEvents()
                Schermo.Premi(Celle, "CmdToolBar", "Colonne")
                Dim Proprieta As Form = Application.OpenForms("TabelleRigheCol")
                Schermo.Premi(Proprieta, "CmdToolBar", 0)
                Assert.Equal("2", Schermo.Testo(Proprieta, "txtPosizione"))
                Schermo.Testo(Proprieta, "txtDimensione") = "150"
                Schermo.Scegli(Proprieta, "lueAllineamento", 2S)
                Schermo.Premi(Proprieta, "ConfToolBar", 0)
                Assert.Empty(Risposte.Messaggi)
                Assert.Equal(150, CInt(Archivio.Valore(Archivio.Azienda, "SELECT Dimensione FROM TabelleRigheCol WHERE Codice = 904 AND Tipo = 'C' AND Posizione = 2")))
                Dim Mappa As AppBase.VistaTabella = Schermo.Campo(Celle, "prvVistaTab")
                Assert.Equal(&H40, Mappa.LeggiInfoCella(3, 2) And &H60)
                Proprieta.Close()
            Finally
                Celle.Close()
                Elenco.Close()
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' The button of a cell's text opens its translations: a text added in another language is
    ''' stored beside the text of the table's language.
    ''' </summary>
    <Fact>
    Public Sub Traduzioni_TestoInUnAltraLingua()
        Tabella(905)
        Using Risposte As New Schermo
            Dim Elenco As AppBase.TabelleTesta = Nothing
            Dim Celle As AppBase.TabelleCelle = ApriCelle(Archivio.Accedi(), 905, Elenco)
            Try
                Dim V As GridView = Vista(Celle)
                V.FocusedRowHandle = 1
                Application.DoEvents()
                Dim Testo As DorleMex.XtraEditors.ButtonEdit = Schermo.Controllo(Celle, "Contenuto")
                GetType(DorleMex.XtraEditors.ButtonEdit).GetMethod("RaiseButtonClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Testo, New Object() {0, 0, 0})
                Application.DoEvents()
                Dim Traduzioni As Form = Application.OpenForms("TabelleCelleTestoTrad")
                Schermo.Premi(Traduzioni, "CmdToolBar", 0)
                Schermo.Scegli(Traduzioni, "CodTraduzione", 2)
                Schermo.Testo(Traduzioni, "Descrizione") = "Receivables"
                Schermo.Premi(Traduzioni, "ConfToolBar", 0)
                Assert.Empty(Risposte.Messaggi)
                Assert.Equal("Receivables", Archivio.Valore(Archivio.Azienda, "SELECT Contenuto FROM TabelleCelleContTesto WHERE Codice = 905 AND PosRiga = 2 AND PosCol = 1 AND CodTraduzione = 2"))
                Assert.Equal("Crediti", Archivio.Valore(Archivio.Azienda, "SELECT Contenuto FROM TabelleCelleContTesto WHERE Codice = 905 AND PosRiga = 2 AND PosCol = 1 AND CodTraduzione = 1"))
                Traduzioni.Close()
            Finally
                Celle.Close()
                Elenco.Close()
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' A double click on the formula of a cell being modified opens the formula editor: the function
    ''' chosen in its list, with the value of its parameter, becomes the formula of the cell, which
    ''' is saved and calculated.
    ''' </summary>
    <Fact>
    Public Sub EditorFormule_FormulaDellaCella()
        Tabella(906)
        Using Risposte As New Schermo
            Dim Elenco As AppBase.TabelleTesta = Nothing
            Dim Celle As AppBase.TabelleCelle = ApriCelle(Archivio.Accedi(), 906, Elenco)
            Try
                Vista(Celle).FocusedRowHandle = 2
                Vista(Celle).FocusedColumn = Vista(Celle).Columns(1)
                Application.DoEvents()
                Schermo.Premi(Celle, "CmdToolBar", 1)
                Dim Funzioni As New List(Of String)
                Dim Editor As New Timer
                Editor.Interval = 100
                AddHandler Editor.Tick, Sub()
                                            Dim Finestra As AppBase.FormulaSintassi = Application.OpenForms("FormulaSintassi")
                                            If Finestra Is Nothing OrElse Not Finestra.Visible Then Return
                                            Editor.Stop()
                                            Dim Sintassi As DataTable = Schermo.Campo(Finestra, "SintassiFormula").GetDataTable
                                            For Each Riga As DataRow In Sintassi.Rows
                                                Funzioni.Add(Riga("Sintassi"))
                                            Next
                                            Dim Lista As GridView = DirectCast(Schermo.Controllo(Finestra, "ZoomGrid"), AppComponents.AppGrid).GridView2
                                            For i As Integer = 0 To Lista.RowCount - 1
                                                If Lista.GetDataRow(i) IsNot Nothing AndAlso Lista.GetDataRow(i)("Sintassi") = "SOTTOCONTO(Conto;Sottoconto)" Then Lista.FocusedRowHandle = i
                                            Next
                                            Dim Parametri As Object = Schermo.Campo(Finestra, "ParamFormula")
                                            Parametri.MoveToFirst()
                                            Parametri.Item("Valore") = "'200'"
                                            Parametri.GetNextRow()
                                            Parametri.Item("Valore") = "'000'"
                                            DirectCast(Schermo.Controllo(Finestra, "Button1"), Button).PerformClick()
                                            DirectCast(Schermo.Controllo(Finestra, "Button3"), Button).PerformClick()
                                        End Sub
                Editor.Start()
                Dim Formula As DorleMex.XtraEditors.MemoEdit = Schermo.Controllo(Celle, "Formula")
                Formula.EditValue = ""
                GetType(Control).GetMethod("OnDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Formula, New Object() {EventArgs.Empty})
                Assert.Contains("CONTO(Conto)", Funzioni)
                Assert.DoesNotContain("DATIESTERNI(Nome colonna;Filtro)", Funzioni)
                Assert.Equal("SOTTOCONTO('200';'000')", Formula.EditValue)
                Schermo.Lascia(Formula)
                Schermo.Premi(Celle, "ConfToolBar", 0)
                Assert.Empty(Risposte.Messaggi)
                Assert.Equal("SOTTOCONTO('200';'000')", Archivio.Valore(Archivio.Azienda, "SELECT Formula FROM TabelleCelleForm WHERE Codice = 906 AND PosRiga = 3 AND PosCol = 2 AND TipoFormula = 1"))
            Finally
                Celle.Close()
                Elenco.Close()
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' The cells linked to the balance taxonomy by the XBRL note (XBRLTabelleCelle, on a concept of
    ''' the taxonomy of the balance's structure) are the ones the view highlights with "Tassonomie
    ''' di bilancio".
    ''' </summary>
    <Fact>
    Public Sub TassonomieXBRL_CelleCollegateEvidenziate()
        Tabella(908)
        Archivio.Esegui(Archivio.Catalogo, "DELETE FROM StruttureTeste WHERE Codice = 5", "DELETE FROM XBRLTassonomieRighe WHERE Codice = 7", _
          "INSERT INTO StruttureTeste (Codice, CodStruttura, DescStruttura, CodTassonomia) VALUES (5, 'S5', 'Struttura XBRL', 7)", _
          "INSERT INTO XBRLTassonomieRighe (Codice, TassonomiaID, Descrizione, Ordine) VALUES (7, 'itcc-ci_Crediti', 'Crediti', 1)")
        Archivio.Esegui(Archivio.Azienda, "DELETE FROM Nota WHERE Codice = 50", "DELETE FROM XBRLTabelleCelle WHERE NotaID = 50", _
          "INSERT INTO Nota (Codice, Descrizione, CodEntitaColl, Tipo) VALUES (50, 'Nota XBRL', 1, 3)", _
          "INSERT INTO XBRLTabelleCelle (NotaID, CodTassonomia, ID, TassonomiaID, CodInterno, PosRiga, PosCol) VALUES (50, 7, 1, 'itcc-ci_Crediti', 'T908', 2, 2)")
        Using Risposte As New Schermo
            Dim Elenco As AppBase.TabelleTesta = Nothing
            Dim Celle As AppBase.TabelleCelle = ApriCelle(Archivio.Accedi(), 908, Elenco)
            Try
                Schermo.Scegli(Celle, "lueEvidenziaCelle", 2S)
                Application.DoEvents()
                Assert.Equal(2, CInt(Schermo.Campo(Celle, "EvidenziaFormule")))
                Dim Collegate As AppDbTable = Schermo.Campo(Celle, "TabelleCelleTassonomie")
                Assert.Single(Collegate.SelectRow("PosRiga = 2 AND PosCol = 2"))
                Assert.Equal(1, Collegate.RecordCount)
                Assert.Empty(Risposte.Messaggi)
            Finally
                Celle.Close()
                Elenco.Close()
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Checking the box Evidenzia Formule highlights the formulas (mode 1); unchecking it again
    ''' highlights nothing (mode 0).
    ''' </summary>
    <Fact>
    Public Sub EvidenziaFormule_CasellaSpuntataEvidenzia()
        Tabella(918)
        Using Risposte As New Schermo
            Dim Elenco As AppBase.TabelleTesta = Nothing
            Dim Celle As AppBase.TabelleCelle = ApriCelle(Archivio.Accedi(), 918, Elenco)
            Try
                Dim Casella As DorleMex.XtraEditors.CheckEdit = Schermo.Campo(Celle, "chkEvidenziaFormule")
                Dim Modi As New List(Of Integer)
                For Each Stato As CheckState In {CheckState.Checked, CheckState.Unchecked}
                    Casella.CheckState = Stato
                    GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Casella, New Object() {EventArgs.Empty})
                    Modi.Add(CInt(Schermo.Campo(Celle, "EvidenziaFormule")))
                Next
                Assert.Equal({1, 0}, Modi.ToArray)
            Finally
                Celle.Close()
                Elenco.Close()
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' A row inserted below the focused one moves the rows after it and the references of the
    ''' formulas to them; deleting the row again puts them back.
    ''' </summary>
    <Fact>
    Public Sub InserisciEliminaRiga_FormuleRimappate()
        Tabella(909)
        Using Risposte As New Schermo
            Dim Elenco As AppBase.TabelleTesta = Nothing
            Dim Celle As AppBase.TabelleCelle = ApriCelle(Archivio.Accedi(), 909, Elenco)
            Try
                Vista(Celle).FocusedRowHandle = 1
                Application.DoEvents()
                DirectCast(Schermo.Campo(Celle, "MIInsertRowBelow"), MenuItem).PerformClick()
                Application.DoEvents()
                Assert.Equal(5, CInt(Archivio.Valore(Archivio.Azienda, "SELECT NumRighe FROM TabelleTesta WHERE Codice = 909")))
                Assert.Equal("Debiti", Archivio.Valore(Archivio.Azienda, "SELECT Contenuto FROM TabelleCelleContTesto WHERE Codice = 909 AND PosRiga = 4 AND PosCol = 1"))
                Assert.Equal("B2+B4", Archivio.Valore(Archivio.Azienda, "SELECT Formula FROM TabelleCelleForm WHERE Codice = 909 AND PosRiga = 5 AND PosCol = 2"))
                Assert.Equal("1,250.5", Mostrato(Celle, 5, 2))

                Vista(Celle).FocusedRowHandle = 2
                Application.DoEvents()
                DirectCast(Schermo.Campo(Celle, "MIDeleteRow"), MenuItem).PerformClick()
                Application.DoEvents()
                Assert.Equal(4, CInt(Archivio.Valore(Archivio.Azienda, "SELECT NumRighe FROM TabelleTesta WHERE Codice = 909")))
                Assert.Equal("B2+B3", Archivio.Valore(Archivio.Azienda, "SELECT Formula FROM TabelleCelleForm WHERE Codice = 909 AND PosRiga = 4 AND PosCol = 2"))
                Assert.Equal("Sei sicuro di voler eliminare la riga corrente?", Risposte.Messaggi.Single)
            Finally
                Celle.Close()
                Elenco.Close()
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' A double click on the window deletes the focused row only after the same question as the
    ''' menu's Elimina riga.
    ''' </summary>
    <Fact>
    Public Sub DoppioClicSullaFinestra_ChiedeConfermaPrimaDiEliminare()
        Tabella(916)
        Using Risposte As New Schermo
            Dim Elenco As AppBase.TabelleTesta = Nothing
            Dim Celle As AppBase.TabelleCelle = ApriCelle(Archivio.Accedi(), 916, Elenco)
            Try
                Vista(Celle).FocusedRowHandle = 2
                Application.DoEvents()
                GetType(Control).GetMethod("OnDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Celle, New Object() {EventArgs.Empty})
                Application.DoEvents()
                Assert.Equal("Sei sicuro di voler eliminare la riga corrente?", Risposte.Messaggi.Single)
                Assert.Equal(3, CInt(Archivio.Valore(Archivio.Azienda, "SELECT NumRighe FROM TabelleTesta WHERE Codice = 916")))
            Finally
                Celle.Close()
                Elenco.Close()
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' The column of a cell typed as letters gives its position as the view's headings count
    ''' them: A is 1, Z 26, AA 27, AB 28, BA 53.
    ''' </summary>
    <Fact>
    Public Sub ColonnaInLettere_PosizioneDellaColonna()
        Tabella(917)
        Using Risposte As New Schermo
            Dim Elenco As AppBase.TabelleTesta = Nothing
            Dim Celle As AppBase.TabelleCelle = ApriCelle(Archivio.Accedi(), 917, Elenco)
            Try
                Schermo.Premi(Celle, "CmdToolBar", "Modifica")
                Dim Posizioni As New List(Of Integer)
                For Each Lettere As String In {"A", "Z", "AA", "AB", "BA"}
                    Schermo.Scegli(Celle, "DescCol", Lettere)
                    Posizioni.Add(Schermo.Campo(Celle, "prvCelle").Item("PosCol"))
                Next
                Assert.Equal({1, 26, 27, 28, 53}, Posizioni.ToArray)
                Schermo.Premi(Celle, "ConfToolBar", "Annulla")
                Assert.Empty(Risposte.Messaggi)
            Finally
                Celle.Close()
                Elenco.Close()
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' A stored merge of A2:A3 is drawn by the view over its cells: the text of A2 is painted inside
    ''' the two cells, not in the band of the column headings above them.
    ''' </summary>
    <Fact>
    Public Sub CelleUnite_TestoDisegnatoSulleCelle()
        Tabella(910)
        Archivio.Esegui(Archivio.Azienda, "DELETE FROM TabelleCelleContTesto WHERE Codice = 910 AND PosRiga = 3", _
          "INSERT INTO TabelleCelleUnione (Codice, PosRiga, PosCol, Larghezza, Lunghezza) VALUES (910, 2, 1, 1, 2)")
        Using Risposte As New Schermo
            Dim Elenco As AppBase.TabelleTesta = Nothing
            Dim Celle As AppBase.TabelleCelle = ApriCelle(Archivio.Accedi(), 910, Elenco)
            Try
                ' The focused cell is drawn by the grid itself: the focus goes to row 4.
                Vista(Celle).FocusedRowHandle = 3
                Application.DoEvents()
                Dim Griglia As DataGridView = Griglie(Schermo.Controllo(Celle, "VistaTabGrid")).Single
                Dim Unite As Rectangle = Rectangle.Union(Griglia.GetCellDisplayRectangle(0, 1, False), Griglia.GetCellDisplayRectangle(0, 2, False))
                Dim Scuri As Integer = 0
                Using Immagine As New Bitmap(Griglia.Width, Griglia.Height)
                    Griglia.DrawToBitmap(Immagine, New Rectangle(0, 0, Griglia.Width, Griglia.Height))
                    For x As Integer = Unite.Left + 3 To Unite.Right - 4
                        For y As Integer = Unite.Top + 3 To Unite.Bottom - 4
                            If Immagine.GetPixel(x, y).GetBrightness < 0.4 Then Scuri += 1
                        Next
                    Next
                End Using
                Assert.True(Scuri > 10, "A2:A3 shows no text")
            Finally
                Celle.Close()
                Elenco.Close()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' A cell with a bottom border (Bordo) shows it as a black line under the cell, and its
    ''' right side keeps the grey grid line of the view.
    ''' </summary>
    <Fact>
    Public Sub BordoCella_DisegnatoNellaVista()
        Tabella(913)
        Archivio.Esegui(Archivio.Azienda, "UPDATE TabelleCelle SET Bordo = 16388 WHERE Codice = 913 AND PosRiga = 2 AND PosCol = 1")
        Using Risposte As New Schermo
            Dim Elenco As AppBase.TabelleTesta = Nothing
            Dim Celle As AppBase.TabelleCelle = ApriCelle(Archivio.Accedi(), 913, Elenco)
            Try
                Vista(Celle).FocusedRowHandle = 3
                Application.DoEvents()
                Dim Griglia As DataGridView = Griglie(Schermo.Controllo(Celle, "VistaTabGrid")).Single
                Dim A2 As Rectangle = Griglia.GetCellDisplayRectangle(0, 1, False)
                Using Immagine As New Bitmap(Griglia.Width, Griglia.Height)
                    Griglia.DrawToBitmap(Immagine, New Rectangle(0, 0, Griglia.Width, Griglia.Height))
                    Assert.Equal(Color.Black.ToArgb, Immagine.GetPixel(A2.Left + A2.Width \ 2, A2.Bottom - 1).ToArgb)
                    Assert.Equal(Color.LightGray.ToArgb, Immagine.GetPixel(A2.Right - 1, A2.Top + A2.Height \ 2).ToArgb)
                End Using
            Finally
                Celle.Close()
                Elenco.Close()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' A row inserted above a cell with a bottom border moves the cell down, and the view still
    ''' draws the border under it.
    ''' </summary>
    <Fact>
    Public Sub RigaInseritaSopra_BordoCellaDisegnato()
        Tabella(923)
        Archivio.Esegui(Archivio.Azienda, "UPDATE TabelleCelle SET Bordo = 16388 WHERE Codice = 923 AND PosRiga = 2 AND PosCol = 1")
        Using Risposte As New Schermo
            Dim Elenco As AppBase.TabelleTesta = Nothing
            Dim Celle As AppBase.TabelleCelle = ApriCelle(Archivio.Accedi(), 923, Elenco)
            Try
                Vista(Celle).FocusedRowHandle = 0
                Application.DoEvents()
                DirectCast(Schermo.Campo(Celle, "MIInsertRowBelow"), MenuItem).PerformClick()
                Vista(Celle).FocusedRowHandle = 4
                Application.DoEvents()
                Dim Griglia As DataGridView = Griglie(Schermo.Controllo(Celle, "VistaTabGrid")).Single
                Dim A3 As Rectangle = Griglia.GetCellDisplayRectangle(0, 2, False)
                Using Immagine As New Bitmap(Griglia.Width, Griglia.Height)
                    Griglia.DrawToBitmap(Immagine, New Rectangle(0, 0, Griglia.Width, Griglia.Height))
                    Assert.Equal(Color.Black.ToArgb, Immagine.GetPixel(A3.Left + A3.Width \ 2, A3.Bottom - 1).ToArgb)
                End Using
                Assert.Empty(Risposte.Messaggi)
            Finally
                Celle.Close()
                Elenco.Close()
            End Try
        End Using
    End Sub

    Friend Shared Function Griglie(ByVal Contenitore As Control) As IEnumerable(Of DataGridView)
        Return Contenitore.Controls.OfType(Of DataGridView).Concat(Contenitore.Controls.Cast(Of Control).SelectMany(AddressOf Griglie))
    End Function
End Class
