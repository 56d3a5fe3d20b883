''' <summary>
''' The period selectors of the main window, as the user's configuration and the user's choice fill them.
''' </summary>
<Collection("Programma")>
Public Class PeriodiPrincipaleTests

    Public Sub New(ByVal Prg As Programma)
    End Sub

    Private Shared Function Mostrato(ByVal Voce As DorleMex.XtraBars.BarEditItem) As String
        Dim Elenco As Object = Voce.Edit.Properties
        Return Elenco.GetDisplayText(Voce.EditValue)
    End Function

    ''' <summary>
    ''' At the start the six selectors show the months and years of the user's configuration;
    ''' a year chosen for period A shows the two years before it in B and C.
    ''' </summary>
    <Fact>
    Public Sub PeriodiDellaConfigurazioneEDellaScelta()
        Programma.Esegui(Programma.Catalogo, "UPDATE UtentiConfigurazioni SET MeseA = 12, EsercizioA = 2024, MeseB = 12, EsercizioB = 2023, MeseC = 12, EsercizioC = 2022 WHERE UserID = 1")
        Using Risposte As New Schermo
            Dim Env As AppEnv = Programma.Accedi("admin", "admin")
            Dim Principale As New Principale
            Env.ApplContainer = Principale
            Principale.AppEnv = Env
            Principale.Show()
            Application.DoEvents()
            Try
                Assert.Equal("Dicembre 2024 Dicembre 2023 Dicembre 2022", String.Join(" ", Mostrato(Principale.MeseA), Mostrato(Principale.PeriodoA), Mostrato(Principale.MeseB), _
                                                                                Mostrato(Principale.PeriodoB), Mostrato(Principale.MeseC), Mostrato(Principale.PeriodoC)))
                Principale.PeriodoA.EditValue = CShort(2021)
                Dim Elenco As Object = Principale.PeriodoA.Edit.Properties
                Elenco.RaiseCloseUp(Nothing, CShort(2021))
                Assert.Equal("2021 2020 2019", String.Join(" ", Mostrato(Principale.PeriodoA), Mostrato(Principale.PeriodoB), Mostrato(Principale.PeriodoC)))
                Assert.Empty(Risposte.Messaggi)
            Finally
                Principale.Close()
            End Try
        End Using
    End Sub
End Class
