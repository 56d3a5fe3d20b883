''' <summary>
''' The cell editor's data-entry commands as the view follows them: a cell changed on the property
''' panel or deleted, the formulas that read it, Valorizza right after.
''' </summary>
<Collection("Archivio")>
Public Class PannelloCelleTests

    Public Sub New(ByVal Arc As Archivio)
    End Sub

    Private Shared Function Valore(ByVal Codice As Integer, ByVal Riga As Integer) As Decimal
        Return CDec(Archivio.Valore(Archivio.Azienda, "SELECT Valore1 FROM TabelleCelleContNum WHERE Codice = " & Codice & " AND PosRiga = " & Riga & " AND PosCol = 2"))
    End Function

    Private Shared Sub Vai(ByVal Celle As AppBase.TabelleCelle, ByVal Riga As Integer, Optional ByVal Colonna As Integer = 2)
        Dim Vista As DevExpress.XtraGrid.Views.Grid.GridView = Schermo.Campo(Celle, "prvVistaTabView")
        Vista.FocusedRowHandle = Riga - 1
        Vista.FocusedColumn = Vista.Columns(Colonna - 1)
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' A formula changed on the property panel (Modifica, Conferma) is calculated at once, with
    ''' the total that reads it: the first Valorizza stores both.
    ''' </summary>
    <Fact>
    Public Sub Valorizza_DopoUnaFormulaCambiataSulPannello()
        CelleTests.Tabella(911)
        Using Risposte As New Schermo
            Dim Elenco As AppBase.TabelleTesta = Nothing
            Dim Celle As AppBase.TabelleCelle = CelleTests.ApriCelle(Archivio.Accedi(), 911, Elenco)
            Try
                Vai(Celle, 2)
                Schermo.Premi(Celle, "CmdToolBar", 1)
                Schermo.Testo(Celle, "Formula") = "CONTO('100')*3"
                Schermo.Premi(Celle, "ConfToolBar", 0)
                Schermo.Premi(Celle, "CmdToolBar", "Valorizza")
                Assert.Empty(Risposte.Messaggi)
                Assert.Equal(3000D, Valore(911, 2))
                Assert.Equal(3250.5D, Valore(911, 4))
            Finally
                Celle.Close()
                Elenco.Close()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Annulla of a Modifica and of an Inserisci saves nothing, and the fields and the border boxes
    ''' show the cell that the list shows, not the cancelled values.
    ''' </summary>
    <Fact>
    Public Sub Annulla_CampiEBordiDellaCellaDellaLista()
        CelleTests.Tabella(914)
        Archivio.Esegui(Archivio.Azienda, "UPDATE TabelleCelle SET Bordo = 4096 WHERE Codice = 914 AND PosRiga = 3 AND PosCol = 1")
        Using Risposte As New Schermo
            Dim Elenco As AppBase.TabelleTesta = Nothing
            Dim Celle As AppBase.TabelleCelle = CelleTests.ApriCelle(Archivio.Accedi(), 914, Elenco)
            Dim Lista As DevExpress.XtraGrid.Views.Grid.GridView = Celle.ListGrid.GridView2
            Dim Sopra As DorleMex.XtraEditors.CheckEdit = Schermo.Controllo(Celle, "BordoLatoUp")
            Dim Sinistra As DorleMex.XtraEditors.CheckEdit = Schermo.Controllo(Celle, "BordoLatoSx")
            Try
                Vai(Celle, 3, 1)
                Schermo.Premi(Celle, "CmdToolBar", 1)
                Schermo.Testo(Celle, "Contenuto") = "Da annullare"
                Schermo.Scegli(Celle, "BordoLatoUp", "T")
                Schermo.Premi(Celle, "ConfToolBar", 1)
                Assert.Equal("Debiti F", Schermo.Testo(Celle, "Contenuto") & " " & Sopra.EditValue)

                Vai(Celle, 3, 3)
                Schermo.Premi(Celle, "CmdToolBar", 0)
                Schermo.Testo(Celle, "Contenuto") = "Nuova"
                Schermo.Scegli(Celle, "BordoLatoSx", "T")
                Schermo.Premi(Celle, "ConfToolBar", 1)
                Dim Riga As DataRow = Lista.GetDataRow(Lista.FocusedRowHandle)
                Assert.Equal(Riga("PosRiga") & Riga("PosCol") & Riga("Contenuto").ToString & " True", Schermo.Testo(Celle, "PosRiga") & Schermo.Testo(Celle, "PosCol") & Schermo.Testo(Celle, "Contenuto") & " " & IsDBNull(Sinistra.EditValue))
                Assert.Equal({"8 4096"}, Archivio.Righe(Archivio.Azienda, "SELECT COUNT(*), MAX(Bordo) FROM TabelleCelle WHERE Codice = 914"))
                Assert.Empty(Risposte.Messaggi)
            Finally
                Celle.Close()
                Elenco.Close()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' A cell given its four borders on the panel is saved with them (the right one is the highest
    ''' bit), shows them when Celle is opened again and draws them in the view; Inserisci of a cell
    ''' shows its own empty boxes.
    ''' </summary>
    <Fact>
    Public Sub QuattroBordi_SalvatiRiapertiEDisegnati()
        CelleTests.Tabella(915)
        Dim Lati() As String = {"BordoLatoUp", "BordoLatoSx", "BordoLatoDw", "BordoLatoDx"}
        Dim Caselle As Func(Of Control, String) = Function(f) String.Join(",", From Lato In Lati Select Convert.ToString(CType(Schermo.Controllo(f, Lato), DorleMex.XtraEditors.BaseEdit).EditValue))
        Using Risposte As New Schermo
            Dim Elenco As AppBase.TabelleTesta = Nothing
            Dim Celle As AppBase.TabelleCelle = CelleTests.ApriCelle(Archivio.Accedi(), 915, Elenco)
            Try
                Vai(Celle, 2, 2)
                Schermo.Premi(Celle, "CmdToolBar", 1)
                For Each Lato As String In Lati
                    Schermo.Scegli(Celle, Lato, "T")
                Next
                Schermo.Premi(Celle, "ConfToolBar", 0)
                Assert.Equal({"61455"}, Archivio.Righe(Archivio.Azienda, "SELECT Bordo FROM TabelleCelle WHERE Codice = 915 AND PosRiga = 2 AND PosCol = 2"))
                Vai(Celle, 2, 3)
                Schermo.Premi(Celle, "CmdToolBar", 0)
                Assert.Equal(",,,", Caselle(Celle))
                Schermo.Premi(Celle, "ConfToolBar", 1)
            Finally
                Celle.Close()
                Elenco.Close()
            End Try
            Celle = CelleTests.ApriCelle(Archivio.Accedi(), 915, Elenco)
            Try
                Vai(Celle, 2, 2)
                Assert.Equal("T,T,T,T", Caselle(Celle))
                Vai(Celle, 4, 3)
                Dim Griglia As DataGridView = CelleTests.Griglie(Schermo.Controllo(Celle, "VistaTabGrid")).Single
                Dim B2 As Rectangle = Griglia.GetCellDisplayRectangle(1, 1, False)
                Using Immagine As New Bitmap(Griglia.Width, Griglia.Height)
                    Griglia.DrawToBitmap(Immagine, New Rectangle(0, 0, Griglia.Width, Griglia.Height))
                    Dim Punti() As Point = {New Point(B2.Left + B2.Width \ 2, B2.Top - 1), New Point(B2.Left - 1, B2.Top + B2.Height \ 2), New Point(B2.Left + B2.Width \ 2, B2.Bottom - 1), New Point(B2.Right - 1, B2.Top + B2.Height \ 2)}
                    Assert.Equal(Enumerable.Repeat(Color.Black.ToArgb, 4), From P In Punti Select Immagine.GetPixel(P.X, P.Y).ToArgb)
                End Using
                Assert.Empty(Risposte.Messaggi)
            Finally
                Celle.Close()
                Elenco.Close()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' An exchange formula typed on the panel for a cell whose stored exchange formula row has no
    ''' text is saved in that row.
    ''' </summary>
    <Fact>
    Public Sub FormulaCambio_SalvataSullaRigaSenzaTesto()
        CelleTests.Tabella(922)
        Archivio.Esegui(Archivio.Azienda, "INSERT INTO TabelleCelleForm (Codice, PosRiga, PosCol, TipoFormula, Formula) VALUES (922, 2, 2, 3, NULL)")
        Using Risposte As New Schermo
            Dim Elenco As AppBase.TabelleTesta = Nothing
            Dim Celle As AppBase.TabelleCelle = CelleTests.ApriCelle(Archivio.Accedi(), 922, Elenco)
            Try
                Vai(Celle, 2)
                Schermo.Premi(Celle, "CmdToolBar", 1)
                Schermo.Testo(Celle, "FormulaCambio") = "B2*2"
                Schermo.Premi(Celle, "ConfToolBar", 0)
                Assert.Empty(Risposte.Messaggi)
                Assert.Equal({"B2*2"}, Archivio.Righe(Archivio.Azienda, "SELECT Formula FROM TabelleCelleForm WHERE Codice = 922 AND TipoFormula = 3"))
            Finally
                Celle.Close()
                Elenco.Close()
            End Try
        End Using
    End Sub

    ''' <summary>A cell deleted in the view is emptied there, and the total that read it drops it.</summary>
    <Fact>
    Public Sub CellaEliminata_VistaETotale()
        CelleTests.Tabella(912)
        Using Risposte As New Schermo
            Dim Elenco As AppBase.TabelleTesta = Nothing
            Dim Celle As AppBase.TabelleCelle = CelleTests.ApriCelle(Archivio.Accedi(), 912, Elenco)
            Try
                Vai(Celle, 3)
                Schermo.Premi(Celle, "CmdToolBar", 2)
                Assert.Equal("", CelleTests.Mostrato(Celle, 3, 2))
                Assert.Equal("1,000", CelleTests.Mostrato(Celle, 4, 2))
                Assert.Equal({"Eliminare il record selezionato?"}, Risposte.Messaggi.ToArray)
            Finally
                Celle.Close()
                Elenco.Close()
            End Try
        End Using
    End Sub
End Class
