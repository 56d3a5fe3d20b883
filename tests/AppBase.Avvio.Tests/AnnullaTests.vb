''' <summary>
''' Annulla on the screens of Modifica.
''' </summary>
<Collection("Programma")>
Public Class AnnullaTests

    ''' <summary>
    ''' The Programma fixture is received and not kept.
    ''' </summary>
    Public Sub New(ByVal Prg As Programma)
    End Sub

    ''' <summary>
    ''' Divise: after Annulla of a Modifica and of an Inserisci the editors show the row that the
    ''' list shows, not the cancelled values.
    ''' </summary>
    <Fact>
    Public Sub Divise_AnnullaMostraLaRiga()
        ' USD is the only row added; the final check expects EUR to be the only other currency.
        Programma.Esegui(Programma.Catalogo, "INSERT INTO Divise (Codice, Descrizione, NumeroDecimali, TabellaGlobale, EntitaLocale) VALUES ('USD', 'Dollaro', 2, 'T', 'T')")
        Using Risposte As New Schermo
            Dim Principale As New Principale
            Dim Env As AppEnv = Programma.Accedi("admin", "admin")
            Env.ApplContainer = Principale
            Principale.AppEnv = Env
            Principale.Show()
            Try
                Principale.Comando(5)
                Dim Divise As Object = Principale.Figlia("AnagraficaDivise")
                Dim Vista As DevExpress.XtraGrid.Views.Grid.GridView = Divise.ListGrid.GridView2
                ' Handle 1 is expected to be the USD row, as the first check shows.
                Vista.FocusedRowHandle = 1
                Application.DoEvents()
                Schermo.Premi(Divise, "CmdToolBar", 1)
                Schermo.Testo(Divise, "txtDescrizione") = "Lira"
                ' ConfToolBar 1 is Annulla; the editors must go back to the focused row's values,
                ' not show Lira.
                Schermo.Premi(Divise, "ConfToolBar", 1)
                Assert.Equal("USD Dollaro", Schermo.Testo(Divise, "txtCodice") & " " & Schermo.Testo(Divise, "txtDescrizione"))
                ' Inserisci with a new code; after Annulla the editors must show USD again, not
                ' CHF Franco.
                Schermo.Premi(Divise, "CmdToolBar", 0)
                Schermo.Testo(Divise, "txtCodice") = "CHF"
                Schermo.Testo(Divise, "txtDescrizione") = "Franco"
                Schermo.Premi(Divise, "ConfToolBar", 1)
                Assert.Equal("USD Dollaro", Schermo.Testo(Divise, "txtCodice") & " " & Schermo.Testo(Divise, "txtDescrizione"))
                ' Neither Lira nor CHF reached the database: it still holds just EUR and USD.
                Assert.Equal({"EUR Euro", "USD Dollaro"}, Programma.Righe(Programma.Catalogo, "SELECT Codice, Descrizione FROM Divise ORDER BY Codice"))
            Finally
                Principale.Close()
                ' Removes USD even when an assertion fails, so later tests do not see it.
                Programma.Esegui(Programma.Catalogo, "DELETE FROM Divise WHERE Codice = 'USD'")
            End Try
        End Using
    End Sub

End Class
