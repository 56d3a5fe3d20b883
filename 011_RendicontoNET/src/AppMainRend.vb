''' <summary>
''' The application's main maximized window, specializing AppBase.AppMain: it builds the vertical
''' menu bar, fills the company lookup and opens child forms when menu items are clicked. MenuBars
''' loads menu rows from the Menu table of the global database when that database is open and
''' installed, otherwise from the local BaseBarItems.xml file, and hands them to AppObject.AppMenu.
''' The BarItemClick event of that AppMenu is routed by item name to the F-numbered handlers.
''' InitializeMenu and CustomizeMenu translate captions and toggle items through the same _AppMenu,
''' so they depend on MenuBars having created it first.
''' </summary>
Public Class AppMainRend

    Inherits AppBase.AppMain

    ''' <summary>
    ''' Declared WithEvents so that _AppMenu_BarItemClick receives clicks; it is replaced each time
    ''' MenuBars runs, which moves the handler to the new instance.
    ''' </summary>
    Public WithEvents _AppMenu As AppObject.AppMenu

    Public Sub New()
        MyBase.New()

        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        'Aggiungere il codice di inizializzazione dopo la chiamata a InitializeComponent

        Me.WindowState = FormWindowState.Maximized
    End Sub

    Protected Overrides Sub SetRepositoryAzienda()
        ' The lookup stores Codice as the key and shows the company name. PopulateColumns must run
        ' after the data source is set and before ListFields is indexed, because the named columns
        ' come from the table returned by prvElencoAziende.
        Me.RepositoryAzienda.Properties.LookUpData.DataSource = prvElencoAziende.GetDataTable
        Me.RepositoryAzienda.Properties.PopulateColumns()
        Me.RepositoryAzienda.Properties.LookUpData.DisplayField = "RagioneSociale"
        Me.RepositoryAzienda.Properties.LookUpData.KeyField = "Codice"
        ' Internal codes stay hidden, CodAzienda is shown under the caption "Codice" and the
        ' company name under "Fondo".
        Me.RepositoryAzienda.Properties.LookUpData.ListFields("Codice").Visible = False
        Me.RepositoryAzienda.Properties.LookUpData.ListFields("CodiceEsterno").Visible = False
        Me.RepositoryAzienda.Properties.LookUpData.ListFields("CodAzienda").Caption = "Codice"
        Me.RepositoryAzienda.Properties.LookUpData.ListFields("RagioneSociale").Caption = "Fondo"
        Me.RepositoryAzienda.Properties.PopupWidth = 300
    End Sub

    Protected Overrides Sub MenuBars()
        Dim prvDTMenu As DTMenu
        Dim menuID As DTMenu.Menu
        Dim dsMenu As DataSet
        Dim cartella As String

        ' For the "EN" language the query filters on the RENDICONTO menu ID plus 10 instead of the
        ' base ID.
        menuID = DTMenu.Menu.RENDICONTO
        If AppEnv.EnvLanguage.ToUpper = "EN" Then menuID = menuID + 10

        ' The menu is read from the database only when the global connection is open and its state
        ' is not NonInstallato; otherwise the XML branch below still gives the application a menu.
        If AppEnv.EnvConnGlobal.EnvConnState = ConnectionState.Open AndAlso AppEnv.EnvConnGlobal.EnvDBState <> AppEnv.DBState.NonInstallato Then
            prvDTMenu = New DTMenu(AppEnv.EnvConnGlobal.Conn, "Menu")
            ' Param(0) fills the single "?" placeholder of WhereString; with one MenuID selected,
            ' the ordering leaves the table sorted by MenuItemOrder when MakeMenu receives it.
            prvDTMenu.Param(0) = menuID
            prvDTMenu.WhereString = "MenuID = ?"
            prvDTMenu.OrderFieldsList = "MenuID,MenuItemOrder"
            prvDTMenu.GetTable()

            'Azzera tutti i BarItem della barra dei menu verticale
            BarManager1.Bars(0).ClearLinks()

            ' A new AppMenu is built after the bar's links have been cleared, so a repeated call
            ' starts from an empty bar.
            Me._AppMenu = New AppObject.AppMenu(BarManager1)
            Me._AppMenu.MakeMenu(BarManager1.Bars(0), prvDTMenu.GetDataTable)
            ' The menu table is released once MakeMenu has been given its data.
            prvDTMenu.Dispose()
            prvDTMenu = Nothing
        Else
            dsMenu = New DataSet
            ' The XML file holds one table per language; cartella picks "Menu_EN" for English and
            ' "Menu" for any other setting, and the file is read from a relative path.
            Select Case AppEnv.EnvLanguage.ToUpper
                Case "EN"
                    cartella = "Menu_EN"
                Case Else
                    cartella = "Menu"
            End Select
            dsMenu.ReadXml("BaseBarItems.xml")

            'Azzera tutti i BarItem della barra dei menu verticale
            BarManager1.Bars(0).ClearLinks()

            Me._AppMenu = New AppObject.AppMenu(BarManager1)
            Me._AppMenu.MakeMenu(BarManager1.Bars(0), dsMenu.Tables(cartella))
        End If

        ' Default caption; InitializeMenu replaces it with "Company " for English.
        Me.Azienda.Caption = "Fondo "
    End Sub

    ''' <summary>
    ''' Dereferences _AppMenu, so MenuBars must have run before. Only "EN" changes the captions, and
    ''' Attributi is enabled only when AppEnv.FonteDatiEsterna is true.
    ''' </summary>
    Protected Overrides Sub InitializeMenu()
        Select Case AppEnv.EnvLanguage.ToUpper
            Case "EN"
                Me.Azienda.Caption = "Company "
                Me.PeriodoA.Caption = "Period A "
                Me.PeriodoB.Caption = "Period B "
                Me.PeriodoC.Caption = "Period C "
        End Select

        'Verifica attributi
        Me._AppMenu.GetBarItem("Attributi").Enabled = AppEnv.FonteDatiEsterna

        'Specifico per l'applicazione
        Me.CustomizeMenu()
    End Sub

    'Specifico per l'applicazione
    Protected Overrides Sub CustomizeMenu()
        'Caso apertura applicazione

        Me._AppMenu.GetBarItem("Rendiconto_Societa").Enabled = If(AppEnv.EnvConnLocal.Conn.State <> ConnectionState.Open Or AppEnv.EnvAziende.AziendaCorrente = -1 Or AppEnv.EnvPeriodi.Esercizio = -1 Or AppEnv.EnvPeriodi.Mese = -1, False, True)
        ' Like the line above, enabled only when the local connection is open and company, fiscal
        ' year and month are all set; for example Mese = -1 disables both report items even with a
        ' company chosen.
        Me._AppMenu.GetBarItem("Rendiconto_Rettificato").Enabled = If(AppEnv.EnvConnLocal.Conn.State <> ConnectionState.Open Or AppEnv.EnvAziende.AziendaCorrente = -1 Or AppEnv.EnvPeriodi.Esercizio = -1 Or AppEnv.EnvPeriodi.Mese = -1, False, True)
    End Sub

    Protected Overrides Sub F8()
        ' Single-instance pattern shared by F8, F25, F3, F11, F23 and F26: a form is created only
        ' if none exists or the previous one was disposed, otherwise the open one is activated.
        If frmAziende Is Nothing OrElse frmAziende.IsDisposed Then
            frmAziende = New Fondi()
            frmAziende.MdiParent = Me
            frmAziende.AppEnv = AppEnv
            frmAziende.Show()
        Else
            frmAziende.Activate()
        End If
    End Sub

    '<summary>
    'F25
    'Generazione Documenti
    Protected Overrides Sub F25()
        If frmStampaWord Is Nothing OrElse frmStampaWord.IsDisposed Then
            frmStampaWord = New AppBase.StampaWord()
            frmStampaWord.MdiParent = Me
            frmStampaWord.AppEnv = AppEnv
            frmStampaWord.Show()
        Else
            frmStampaWord.Activate()
        End If
    End Sub

    '<summary>
    'F3
    'Parametri Bilancio
    Protected Overrides Sub F3()
        If frmParametriBilancio Is Nothing OrElse frmParametriBilancio.IsDisposed Then
            frmParametriBilancio = New ParametriRendiconto()
            frmParametriBilancio.MdiParent = Me
            frmParametriBilancio.AppEnv = AppEnv
            frmParametriBilancio.Show()
        Else
            frmParametriBilancio.Activate()
        End If
    End Sub

    '<summary>
    'F11
    'Strutture bilancio
    Protected Overrides Sub F11()
        If frmStruttureTeste Is Nothing OrElse frmStruttureTeste.IsDisposed Then
            frmStruttureTeste = New StruttureTesteRend()
            frmStruttureTeste.MdiParent = Me
            frmStruttureTeste.AppEnv = AppEnv
            frmStruttureTeste.Show()
        Else
            frmStruttureTeste.Activate()
        End If
    End Sub

    Protected Overrides Sub F23()
        If frmGestioneBilancio Is Nothing OrElse frmGestioneBilancio.IsDisposed Then
            frmGestioneBilancio = New GestioneRendiconto()
            ' The two report forms take AppEnv.ApplContainer as their MDI parent rather than this
            ' window.
            frmGestioneBilancio.MdiParent = AppEnv.ApplContainer
            frmGestioneBilancio.AppEnv = AppEnv
            frmGestioneBilancio.Show()
        Else
            frmGestioneBilancio.Activate()
        End If
    End Sub

    Protected Overrides Sub F26()
        If frmGestioneRettificato Is Nothing OrElse frmGestioneRettificato.IsDisposed Then
            frmGestioneRettificato = New GestioneRettificatoRend()
            frmGestioneRettificato.MdiParent = AppEnv.ApplContainer
            frmGestioneRettificato.AppEnv = AppEnv
            frmGestioneRettificato.Show()
        Else
            frmGestioneRettificato.Activate()
        End If
    End Sub

    '<summary>
    'F1
    'Importazione Tabelle
    Protected Overrides Sub F1()
        ' The previous dialog is disposed before being replaced, since a form shown with
        ' ShowDialog is not disposed when it closes.
        If frmImportazioneTababelle IsNot Nothing Then frmImportazioneTababelle.Dispose()
        frmImportazioneTababelle = New ImportazioneTabelleRend()
        frmImportazioneTababelle.AppEnv = AppEnv
        frmImportazioneTababelle.ShowDialog()
    End Sub

    '<summary>
    'F17
    'Importazione Dati
    Protected Overrides Sub F17()
        ' A new import dialog is created on every call and shown modally, blocking until the user
        ' closes it.
        frmImportazioneDati = New ImportazioneDatiRend()
        frmImportazioneDati.AppEnv = AppEnv
        frmImportazioneDati.ShowDialog()
    End Sub

    ''' <summary>
    ''' Dispatches on the clicked item's Name, which must match the names built from the menu table;
    ''' names not listed do nothing, and handlers not overridden here come from AppBase.AppMain.
    ''' </summary>
    Private Sub _AppMenu_BarItemClick(ByRef e As DorleMex.XtraBars.ItemClickEventArgs) Handles _AppMenu.BarItemClick
        Select Case e.Item.Name
            Case "Configurazione"
                F6()
            Case "BackUp_Database"
                F16()
            Case "Importa_Dati_Rendiconto"
                F17()
            Case "Importa_Dati_Tabelle"
                F1()
            Case "Parametri_Importazione"
                F2()
            Case "Generazione_Documenti"
                F25()
            Case "Uscita"
                F4()
            Case "Anagrafica"
                F8()
            Case "Divise"
                F5()
            Case "Cambi"
                F13()
            Case "Cambio_Storico"
                F28()
            Case "Strutture_Rendiconto"
                F11()
            Case "Riclassifiche"
                F19()
            Case "Parametri_Rendiconto"
                F3()
            Case "Tracciati"
                F9()
            Case "Stili"
                F7()
            Case "Attributi"
                F100()
            Case "Tassonomie_XBRL"
                F27()
            Case "Rendiconto_Societa"
                F23()
            Case "Rendiconto_Rettificato"
                F26()
            Case "Utenti"
                F10()
            Case "Periodi"
                F14()
            Case "Informazioni"
                F99()
        End Select
    End Sub
End Class
