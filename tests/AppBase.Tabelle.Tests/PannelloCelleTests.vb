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

    Private Shared Sub Vai(ByVal Celle As AppBase.TabelleCelle, ByVal Riga As Integer)
        Dim Vista As DevExpress.XtraGrid.Views.Grid.GridView = Schermo.Campo(Celle, "prvVistaTabView")
        Vista.FocusedRowHandle = Riga - 1
        Vista.FocusedColumn = Vista.Columns(1)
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
