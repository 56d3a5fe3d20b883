''' <summary>
''' Rows that the screens of Modifica refuse, each with its message.
''' </summary>
<Collection("Programma")>
Public Class RifiutiTests

    ''' <summary>
    ''' The Programma parameter makes xUnit hand in the collection's shared fixture, so the database
    ''' and settings are ready before any test here runs.
    ''' </summary>
    Public Sub New(ByVal Prg As Programma)
    End Sub

    ''' <summary>
    ''' Divise: a currency code already there and more than 5 decimals are refused, each with its
    ''' message, and nothing is saved.
    ''' </summary>
    <Fact>
    Public Sub Divise_CodiceDoppioEDecimaliRifiutati()
        ' Schermo is created first so every message box is answered and its text kept in order for
        ' the check below.
        Using Risposte As New Schermo
            Dim Principale As New Principale
            Dim Env As AppEnv = Programma.Accedi("admin", "admin")
            Env.ApplContainer = Principale
            Principale.AppEnv = Env
            Principale.Show()
            Try
                Principale.Comando(5)
                ' Figlia returns Nothing when no child window of that name is open, and the Premi
                ' that follows would then fail.
                Dim Divise As Form = Principale.Figlia("AnagraficaDivise")
                Schermo.Premi(Divise, "CmdToolBar", 0)
                Schermo.Testo(Divise, "txtCodice") = "EUR"
                Schermo.Testo(Divise, "txtDescrizione") = "Euro bis"
                Schermo.Premi(Divise, "ConfToolBar", 0)
                Schermo.Premi(Divise, "ConfToolBar", 1)
                Schermo.Premi(Divise, "CmdToolBar", 0)
                Schermo.Testo(Divise, "txtCodice") = "USD"
                Schermo.Testo(Divise, "txtNumeroDecimali") = "6"
                Schermo.Premi(Divise, "ConfToolBar", 0)
                ' The order matters: the duplicate EUR is refused on the first confirm, then the 6
                ' decimals of USD exceed the limit of 5.
                Assert.Equal({"Codice divisa già esistente.", "Il numero di decimali non può essere maggiore di 5."}, Risposte.Messaggi.ToArray)
                ' Each row comes back as its columns joined by spaces; only the EUR row may be
                ' there, so neither refused row was written.
                Assert.Equal({"EUR Euro 2"}, Programma.Righe(Programma.Catalogo, "SELECT Codice, Descrizione, NumeroDecimali FROM Divise"))
            Finally
                Principale.Close()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Cambi: a rate with no currencies is refused with its message, and nothing is saved.
    ''' </summary>
    <Fact>
    Public Sub Cambi_SenzaDiviseRifiutato()
        ' Deleting before inserting lets the test run again on the same database and gives the
        ' lookup a period 502 to choose.
        Programma.Esegui(Programma.Catalogo, "DELETE FROM Periodi WHERE Codice = 502", "INSERT INTO Periodi (Codice, TipoPeriodo, Mese, Esercizio, DataFine) VALUES (502, 0, 12, 2024, '2024-12-31')")
        Using Risposte As New Schermo
            Dim Principale As New Principale
            Dim Env As AppEnv = Programma.Accedi("admin", "admin")
            Env.ApplContainer = Principale
            Principale.AppEnv = Env
            Principale.Show()
            Try
                Principale.Comando(13)
                Dim Cambi As Form = Principale.Figlia("Cambi")
                Schermo.Premi(Cambi, "CmdToolBar", 0)
                ' Only the period is chosen, with no currencies, so the confirm reaches the check
                ' on the two currencies.
                Schermo.Scegli(Cambi, "txtPeriodoID", 502)
                Schermo.Premi(Cambi, "ConfToolBar", 0)
                Assert.Equal({"Le due divise sono obbligatorie."}, Risposte.Messaggi.ToArray)
                Assert.Equal(0, CInt(Programma.Valore(Programma.Catalogo, "SELECT COUNT(*) FROM Cambi")))
            Finally
                Principale.Close()
            End Try
        End Using
    End Sub
End Class
