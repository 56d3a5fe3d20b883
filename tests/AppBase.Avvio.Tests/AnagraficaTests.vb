''' <summary>
''' Modifica › Anagrafica Società with companies that have no external code.
''' </summary>
<Collection("Programma")>
Public Class AnagraficaTests

    ''' <summary>
    ''' The collection's Programma fixture is passed in and not kept; the tests use Programma's
    ''' shared members.
    ''' </summary>
    Public Sub New(ByVal Prg As Programma)
    End Sub

    ''' <summary>
    ''' Two companies without external code are changed in turn and saved with no message, their
    ''' external code left empty staying NULL; a name left empty gets the screen's message once and
    ''' is not saved.
    ''' </summary>
    <Fact>
    Public Sub Aziende_CampiLasciatiVuoti()
        ' Neither insert sets CodiceEsterno, and the later count expects it to still be NULL after
        ' both saves.
        Programma.Esegui(Programma.Catalogo, "INSERT INTO Aziende (Codice, CodAzienda, RagioneSociale) VALUES (961, '961', 'Alfa S.p.A.')", _
                         "INSERT INTO Aziende (Codice, CodAzienda, RagioneSociale) VALUES (962, '962', 'Beta S.p.A.')")
        Try
            ' The string names the Shared method below, so rename both together.
            Programma.InProprioProcesso(GetType(AnagraficaTests), "CampiVuoti")
        Finally
            ' This sits in Finally, so the two companies are removed even when the scenario fails.
            Programma.Esegui(Programma.Catalogo, "DELETE FROM Aziende WHERE Codice IN (961, 962)")
        End Try
    End Sub

    Public Shared Sub CampiVuoti()
        Using Risposte As New Schermo
            Dim Env As AppEnv = Programma.Accedi("admin", "admin")
            Dim Principale As New Principale
            Env.ApplContainer = Principale
            Principale.AppEnv = Env
            Principale.Show()
            Application.DoEvents()
            Try
                Principale.Comando(8)
                Dim Anagrafica As Object = Principale.Figlia("Aziende")
                Dim Vista As DevExpress.XtraGrid.Views.Grid.GridView = Anagrafica.ListGrid.GridView2
                For Each Codice As Integer In {961, 962}
                    ' Scans the grid for the row with this Codice; if none matches, the focus
                    ' stays where it was.
                    For i As Integer = 0 To Vista.RowCount - 1
                        If Vista.GetDataRow(i)("Codice") = Codice Then Vista.FocusedRowHandle = i
                    Next
                    ' Lets the focus change reach the screen before Modifica is pressed.
                    Application.DoEvents()
                    Schermo.Premi(Anagrafica, "CmdToolBar", 1)
                    Schermo.Testo(Anagrafica, "txtIndirizzo") = "Via Roma 1"
                    Schermo.Premi(Anagrafica, "ConfToolBar", 0)
                Next
                Assert.Empty(Risposte.Messaggi)
                ' Both rows were saved with the new address, and CodiceEsterno is still NULL
                ' rather than an empty string.
                Assert.Equal(2, CInt(Programma.Valore(Programma.Catalogo, "SELECT COUNT(*) FROM Aziende WHERE Indirizzo = 'Via Roma 1' AND CodiceEsterno IS NULL")))

                ' The focus is still on 962, the last company of the loop.
                Schermo.Premi(Anagrafica, "CmdToolBar", 1)
                Schermo.Testo(Anagrafica, "txtRagioneSociale") = ""
                Schermo.Premi(Anagrafica, "ConfToolBar", 0)
                ' Single also fails if the message came more than once.
                Assert.Equal("Codice e ragione sociale sono obbligatori.", Risposte.Messaggi.Single)
                Assert.Equal("Beta S.p.A.", Programma.Valore(Programma.Catalogo, "SELECT RagioneSociale FROM Aziende WHERE Codice = 962"))
                ' Annulla drops the refused edit before the window is closed.
                Schermo.Premi(Anagrafica, "ConfToolBar", 1)
            Finally
                Principale.Close()
            End Try
        End Using
    End Sub

End Class
