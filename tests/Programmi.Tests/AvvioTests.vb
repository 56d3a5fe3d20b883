''' <summary>
''' Bilancio.NET and Rendiconto.NET started as a user starts them: their own StartUp module reads
''' the licence (the AppCore stand-in, which allows no database), shows the program's login, then
''' its main window with the menu of the Menu table, whose commands are told apart by name.
''' </summary>
<Collection("Programma")>
Public Class AvvioTests

    Public Sub New(ByVal Prg As Programma)
    End Sub

    ''' <summary>
    ''' Bilancio.NET: the licence as the stand-in gives it, the administrator's login, the menu of
    ''' MenuID 1 with the balance commands off (no company), and two commands opening their screens.
    ''' </summary>
    <Fact>
    Public Sub Bilancio_AccessoEMenuDelDatabase()
        Programma.Esegui("Bilancio", "NotaUE.NET.exe", GetType(AvvioTests), "Bilancio")
    End Sub

    Public Shared Sub Bilancio()
        Programma.Impostazioni("Merger.NET")
        Guida.Quando("LoginNota", Sub(Accesso)
                                     Dim Env As AppEnv = Guida.Sessione
                                     Assert.Equal(0, Env.NumeroDBGestiti)
                                     Assert.False(Env.FonteDatiEsterna)
                                     Assert.Equal("1.0.0", Env.VersioneChkDB)
                                     Guida.Accedi(Accesso, "admin", "admin")
                                 End Sub)
        Guida.Quando("AppMainNota", Sub(Principale As Object)
                                        Assert.Equal("Bilancio.NET - Gestione Bilancio d'esercizio e Nota Integrativa", Principale.Text)
                                        Assert.Equal("File,Modifica,Bilancio,Impostazioni,?", Guida.Menu(Principale))
                                        Assert.False(Principale.AppMenu.GetBarItem("Bilancio_Societa").Enabled)
                                        Guida.Scegli(Principale.AppMenu.GetBarItem("Strutture_Bilancio"))
                                        Guida.Scegli(Principale.AppMenu.GetBarItem("Periodi"))
                                        Assert.Equal("Periodi,StruttureTeste", Guida.Figlie(Principale))
                                        Principale.Close()
                                    End Sub)
    End Sub

    ''' <summary>
    ''' With Logo_Small.png in the program's folder Bilancio.NET logs in through the neutral login
    ''' window, which shows that picture.
    ''' </summary>
    <Fact>
    Public Sub Bilancio_AccessoNeutroConLogo_Small()
        Dim Logo As String = Programma.Percorso("Bilancio", "Logo_Small.png")
        Using Immagine As New Bitmap(40, 20)
            Immagine.Save(Logo, Imaging.ImageFormat.Png)
        End Using
        Try
            Programma.Esegui("Bilancio", "NotaUE.NET.exe", GetType(AvvioTests), "BilancioNeutro")
        Finally
            File.Delete(Logo)
        End Try
    End Sub

    Public Shared Sub BilancioNeutro()
        Programma.Impostazioni("Merger.NET")
        Guida.Quando("LoginNotaNeutro", Sub(Accesso)
                                           Assert.Equal(New Size(40, 20), DirectCast(Guida.Controllo(Accesso, "Logo"), PictureBox).Image.Size)
                                           Guida.Accedi(Accesso, "admin", "admin")
                                       End Sub)
        Guida.Quando("AppMainNota", Sub(Principale) Principale.Close())
    End Sub

    ''' <summary>
    ''' A first run, with no settings: the connection fails, and the main window offers only File
    ''' (Configurazione, Uscita) and ?, Configurazione opening.
    ''' </summary>
    <Fact>
    Public Sub Bilancio_PrimoAvvioSenzaImpostazioni()
        Programma.Esegui("Bilancio", "NotaUE.NET.exe", GetType(AvvioTests), "PrimoAvvio")
    End Sub

    Public Shared Sub PrimoAvvio()
        Guida.Quando("LoginNota", Sub(Accesso) Guida.Accedi(Accesso, "admin", "admin"))
        Guida.Quando("AppMainNota", Sub(Principale As Object)
                                        Assert.Single(Guida.Messaggi)
                                        Assert.Equal("File,?", Guida.Menu(Principale))
                                        Guida.Scegli(Principale.BarManager1.Items(1))
                                        Assert.Equal("Configurazione", Guida.Figlie(Principale))
                                        Principale.Close()
                                    End Sub)
    End Sub

    ''' <summary>
    ''' Rendiconto.NET with the licence of the stand-in: the fund the administrator last used is
    ''' held back, so no fund is offered and the statements' commands stay off.
    ''' </summary>
    <Fact>
    Public Sub Rendiconto_LaLicenzaTrattieneIFondi()
        Programma.Esegui("Rendiconto", "Rendiconto.NET.exe", GetType(AvvioTests), "RendicontoSenzaLicenza")
    End Sub

    Public Shared Sub RendicontoSenzaLicenza()
        Programma.Impostazioni("Rendiconto.NET")
        Guida.Quando("LoginRend", Sub(Accesso)
                                     Assert.Equal(0, Guida.Sessione.NumeroDBGestiti)
                                     Guida.Accedi(Accesso, "admin", "admin")
                                 End Sub)
        Guida.Quando("AppMainRend", Sub(Principale As Object)
                                        Assert.Equal("File,Modifica,Rendiconto,Impostazioni,?", Guida.Menu(Principale))
                                        Assert.Empty(Principale.prvElencoAziende.GetDataTable.Select())
                                        Assert.False(Principale._AppMenu.GetBarItem("Rendiconto_Societa").Enabled)
                                        Assert.False(Principale._AppMenu.GetBarItem("Rendiconto_Rettificato").Enabled)
                                        Principale.Close()
                                    End Sub)
    End Sub

    ''' <summary>
    ''' Rendiconto.NET behind the licence check (one database allowed): the fund and period the
    ''' administrator last used are open, Attributi is off without the external data source, and
    ''' the fund register and the fund's statements open as the funds' screens.
    ''' </summary>
    <Fact>
    Public Sub Rendiconto_FondiERendiconto()
        Programma.Esegui("Rendiconto", "Rendiconto.NET.exe", GetType(AvvioTests), "Rendiconto")
    End Sub

    Public Shared Sub Rendiconto()
        Programma.Impostazioni("Rendiconto.NET")
        Guida.AccediComeAdmin("LoginRend")
        Guida.Quando("AppMainRend", Sub(Principale As Object)
                                        Dim Env As AppEnv = Principale.AppEnv
                                        Assert.Equal("Fondo ", Principale.Azienda.Caption)
                                        Assert.Equal(ConnectionState.Open, Env.EnvConnLocal.Conn.State)
                                        Assert.False(Principale._AppMenu.GetBarItem("Attributi").Enabled)
                                        Guida.Scegli(Principale._AppMenu.GetBarItem("Anagrafica"))
                                        Dim Anagrafica As Form = Principale.ActiveMdiChild
                                        Assert.Equal("Fondi", Anagrafica.GetType.Name)
                                        Assert.Equal("Anagrafica fondi", Anagrafica.Text)
                                        Assert.Equal("Fondo Prova", Guida.Controllo(Anagrafica, "txtRagioneSociale").Text)
                                        Guida.Scegli(Principale._AppMenu.GetBarItem("Rendiconto_Societa"))
                                        Dim Gestione As Form = Principale.ActiveMdiChild
                                        Assert.Equal("GestioneRendiconto", Gestione.GetType.Name)
                                        Assert.Equal("Rendiconto fondi", Gestione.Text)
                                        Principale.Close()
                                    End Sub)
    End Sub

    ''' <summary>
    ''' Rendiconto.NET behind the licence check: a new statement of the fund takes the fund's
    ''' default parameters; its adjusted statement, once generated, opens in the funds' detail,
    ''' whose squaring is the funds' layout.
    ''' </summary>
    <Fact>
    Public Sub Rendiconto_NuovoRendicontoERettificato()
        Programma.Esegui("Rendiconto", "Rendiconto.NET.exe", GetType(AvvioTests), "RendicontoRettificato")
    End Sub

    Public Shared Sub RendicontoRettificato()
        Programma.Impostazioni("Rendiconto.NET")
        Guida.AccediComeAdmin("LoginRend")
        Guida.Quando("AppMainRend", Sub(Principale As Object)
                                        Guida.Scegli(Principale._AppMenu.GetBarItem("Rendiconto_Societa"))
                                        Dim Gestione As Object = Principale.ActiveMdiChild
                                        Guida.Premi(Gestione, "btnNuovo")
                                        Assert.Equal("Rendiconto annuale", Gestione.ButtonEditDesc.EditValue)
                                        Gestione.ActiveControl = Gestione.chkPredefinito
                                        Gestione.chkPredefinito.EditValue = "T"
                                        Guida.Premi(Gestione, "Conferma")
                                        Assert.Empty(Guida.Messaggi)
                                        Guida.Scegli(Principale._AppMenu.GetBarItem("Rendiconto_Rettificato"))
                                        Dim Rettificato As Object = Principale.ActiveMdiChild
                                        Assert.Equal("GestioneRettificatoRend", Rettificato.GetType.Name)
                                        Assert.Equal("Rendiconto Rettificato", Rettificato.Text)
                                        Assert.Equal(1, Rettificato.ListGrid.GridView2.RowCount)
                                        Rettificato.ListGrid.GridView2.FocusedRowHandle = 0
                                        Guida.Dopo(Rettificato, Sub() Guida.Premi(Rettificato, "btnGenera"))
                                    End Sub)
        Guida.Quando("SelezionaRettifiche", Sub(Scelta) Guida.Dopo(Scelta, Sub() Guida.Premi(Scelta, "Conferma")))
        Guida.Quando("DettaglioRettificato", Sub(Dettaglio)
                                                Assert.Equal("DettaglioRettificatoRend", Dettaglio.GetType.Name)
                                                Guida.Dopo(Dettaglio, Sub() Guida.Premi(Dettaglio, "btnQuadratura"))
                                            End Sub)
        Guida.Quando("QuadraturaLayout", Sub(Quadratura)
                                            Assert.Equal("QuadraturaLayoutRend", Quadratura.GetType.Name)
                                            Quadratura.Close()
                                        End Sub)
        Guida.Quando("DettaglioRettificato", Sub(Dettaglio) Dettaglio.Close())
        Guida.Quando("AppMainRend", Sub(Principale) Principale.Close())
    End Sub

End Class
