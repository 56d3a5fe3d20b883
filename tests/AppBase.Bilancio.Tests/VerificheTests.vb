''' <summary>
''' What the screens of balances refuse or list, as a new user meets them.
''' </summary>
<Collection("Archivio")>
Public Class VerificheTests
    Private ReadOnly Arc As Archivio
    Private ReadOnly Env As AppEnv

    Public Sub New(ByVal Arc As Archivio)
        Me.Arc = Arc
        Arc.Svuota()
        Env = Arc.NuovoAppEnv()
    End Sub

    ''' <summary>
    ''' A new balance left off as the default of its structure and type, with no other default,
    ''' is refused with its message: nothing is saved and the form stays in edit mode.
    ''' </summary>
    <Fact>
    Public Sub NuovoBilancioSenzaPredefinitoRifiutato()
        Dim Messaggi As New Risposte()
        Using f As GestioneBilancioForm = Archivio.ApriBilancioSocieta(Env)
            Clicca(f, "btnNuovo")
            Scrivi(Campo(f, "ButtonEditDesc"), "Bilancio 2025")
            Scrivi(Campo(f, "chkPredefinito"), "F")
            Conferma(f)
            Application.DoEvents()

            Assert.Equal({"Per ogni struttura e tipo di bilancio deve esserci un bilancio predefinito."}, Messaggi.Testi.ToArray)
            Assert.Equal(0, CInt(Archivio.Valore(Archivio.Db(Archivio.Azienda), "SELECT COUNT(*) FROM BilanciTeste")))
            Assert.Equal(0, CInt(Archivio.Valore(Archivio.Db(Archivio.Azienda), "SELECT COUNT(*) FROM BilanciRighe")))
            Assert.True(CType(Campo(f, "ConfToolBar"), ToolBar).Visible)
        End Using
        Messaggi.Stop()
    End Sub

    ''' <summary>
    ''' The first balance of a period not yet in the archive: saving it creates the period, and the
    ''' list shows the balance with its commands on.
    ''' </summary>
    <Fact>
    Public Sub PrimoBilancioDiUnNuovoPeriodoNellElenco()
        Env.EnvPeriodi.SetPeriodo(EnvPeriodo.PeriodoA, 12, 2026)
        Dim Messaggi As New Risposte()
        Try
            Using f As GestioneBilancioForm = Archivio.ApriBilancioSocieta(Env)
                Clicca(f, "btnNuovo")
                Scrivi(Campo(f, "chkPredefinito"), "T")
                Conferma(f)

                Assert.Equal("2026", Archivio.Righe(Archivio.Catalogo, "SELECT p.Esercizio FROM Periodi p INNER JOIN [" & Archivio.Db(Archivio.Azienda) & "].dbo.BilanciTeste b ON b.Periodo = p.Codice"))
                Assert.Equal(1, f.ListGrid.GridView2.RowCount)
                Assert.True(CType(Campo(f, "btnDettaglio"), Object).Enabled)
            End Using
            Assert.Empty(Messaggi.Testi)
        Finally
            Messaggi.Stop()
            Archivio.Esegui(Archivio.Catalogo, "DELETE FROM Periodi WHERE Esercizio = 2026", "UPDATE Contatori SET Valore = 1 WHERE ID = 5")
        End Try
    End Sub

    ''' <summary>
    ''' A balance made on the screen is no holding's: Tabelle of the Bilancio Rettificato screen
    ''' generates its tables and opens them.
    ''' </summary>
    <Fact>
    Public Sub TabelleDelRettificatoDiUnBilancioNuovo()
        Dim Messaggi As New Risposte(DialogResult.Yes)
        Using f As GestioneBilancioForm = Archivio.ApriBilancioSocieta(Env)
            Clicca(f, "btnNuovo")
            Scrivi(Campo(f, "chkPredefinito"), "T")
            Conferma(f)
        End Using
        Dim r As New GestioneRettificato(Env.EnvLanguage)
        r.MdiParent = Env.ApplContainer
        r.AppEnv = Env
        r.Show()
        Application.DoEvents()
        Try
            Clicca(r, "btnTabelle")
            Assert.NotNull(Finestra(Of TabelleTesta)())
            Assert.Equal({"Generare Tabelle al Bilancio?"}, Messaggi.Testi.ToArray)
        Finally
            Messaggi.Stop()
            If Finestra(Of TabelleTesta)() IsNot Nothing Then Finestra(Of TabelleTesta)().Close()
            r.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The balance picker of Copia bilancio lists the balances of two companies in the same
    ''' period, each company under its own.
    ''' </summary>
    <Fact>
    Public Sub SelettoreConDueSocietaNelloStessoPeriodo()
        Arc.Bilancio(Archivio.Azienda, 100, "Bilancio Uno", "T")
        Arc.Bilancio(Archivio.AltraAzienda, 200, "Bilancio Due", "T")
        Dim Messaggi As New Risposte()
        Using f As GestioneBilancioForm = Archivio.ApriBilancioSocieta(Env)
            Menu(f, "MICopiaBilancio")
            Dim Selettore As SelezionaBilancio = Finestra(Of SelezionaBilancio)()
            Try
                Dim Vista As DevExpress.XtraGrid.Views.Grid.GridView = CType(Campo(Selettore, "AppGrid1"), AppComponents.AppGrid).GridView2
                For i As Integer = 0 To Vista.RowCount - 1
                    Vista.SetMasterRowExpanded(i, True)
                Next
                Dim Periodi As DataTable = CType(Campo(Selettore, "prvPeriodi"), DETabellePeriodi).GetDataTable
                Assert.Equal("1 901|1 902", String.Join("|", (From r As DataRow In Periodi.Rows Order By r("CodAzienda") Select r("Codice") & " " & r("CodAzienda")).ToArray))
            Finally
                Selettore.Close()
            End Try
        End Using
        Messaggi.Stop()
        Assert.Empty(Messaggi.Testi)
    End Sub
End Class
