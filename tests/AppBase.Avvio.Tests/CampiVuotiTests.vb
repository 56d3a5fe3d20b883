''' <summary>
''' Modifica › Divise with editors left empty.
''' </summary>
<Collection("Programma")>
Public Class CampiVuotiTests

    Public Sub New(ByVal Prg As Programma)
    End Sub

    ''' <summary>
    ''' A new currency whose number of decimals is emptied and whose symbol is never touched is
    ''' saved with no message, both fields NULL.
    ''' </summary>
    <Fact>
    Public Sub Divise_DecimaliVuoti()
        Using Risposte As New Schermo
            Dim Principale As New Principale
            Dim Env As AppEnv = Programma.Accedi("admin", "admin")
            Env.ApplContainer = Principale
            Principale.AppEnv = Env
            Principale.Show()
            Try
                Principale.Comando(5)
                Dim Divise As Form = Principale.Figlia("AnagraficaDivise")
                Schermo.Premi(Divise, "CmdToolBar", 0)
                Schermo.Testo(Divise, "txtCodice") = "CHF"
                Schermo.Testo(Divise, "txtDescrizione") = "Franco svizzero"
                Schermo.Testo(Divise, "txtNumeroDecimali") = ""
                Schermo.Premi(Divise, "ConfToolBar", 0)
                Assert.Empty(Risposte.Messaggi)
                Assert.Equal(1, CInt(Programma.Valore(Programma.Catalogo, "SELECT COUNT(*) FROM Divise WHERE Codice = 'CHF' AND NumeroDecimali IS NULL AND Simbolo IS NULL")))
            Finally
                Principale.Close()
                Programma.Esegui(Programma.Catalogo, "DELETE FROM Divise WHERE Codice = 'CHF'")
            End Try
        End Using
    End Sub

End Class
