' Serves as the main MDI window of the application: it opens the global and per-company
' connections, loads the company list and the user's saved choices, and drives the company and
' period selectors in the toolbar. On load it sets the UI culture, reads the configuration, fills
' the company lookup, restores three period slots (A, B, C) and builds the menu. When the user
' picks a company or a period, the handlers write the choice into the shared AppEnv object and
' then re-enable or disable the menu. The numbered Overridable Fn methods open the child windows
' and are the points where derived main windows change the menu's behaviour.
Imports System.Resources
Imports System.ComponentModel
Imports AppObject
Imports AppDB
Imports AppDBBaseClass
Imports DorleMex.XtraEditors.Controls
Imports DorleMex.XtraBars
Imports DorleMex.XtraEditors.Repository
Imports DorleMex.XtraEditors


Namespace AppBase
''' <summary>
''' The main form and base class for the application's main windows; most state lives in the shared
''' AppEnv object, so a derived form must assign AppEnv before Load runs.
''' </summary>
Public Class AppMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' AppEnv is read in the first lines of AppMain_Load, so it must be assigned between
    ''' construction and Show. Every child window opened from the menu gets this same instance.
    ''' </summary>
    Public AppEnv As AppEnv
    ' Form Variables
    Protected frmStruttureTeste As StruttureTeste
    Protected frmParametriBilancio As ParametriBilancio
    Protected frmGestioneBilancio As GestioneBilancioForm
    Protected frmGestioneRettificato As GestioneRettificato
    Protected frmCambi As Cambi
    Protected CurrRiclassificheTeste As StruttureRiclassificheTeste
    Protected frmBackupDB As BackupDB
    Protected frmSelBackupDB As SelezionaBackupDB
    Private frmCreaArchiviBase As InitRestore
    Private frmConfigurazione As Configurazione
    Private frmTraciati As TracciatiTeste
    Private frmStili As Stili
    Private frmDivise As AnagraficaDivise
    Private frmUtenti As Utenti
    Private frmPeriodi As Periodi
    Private frmParametriImportazione As ParametriImportazione
    Protected frmImportazioneTababelle As ImportazioneTabelle
    Protected frmImportazioneDati As ImportazioneDati
    Protected frmStampaWord As StampaWord
    Protected frmXBRLTassonomie As XBRLTassonomieTeste
    Protected frmCambioStorico As CambioStorico
    ''' <summary>
    ''' Declared WithEvents so that frmAziende_AziendaChenged can listen to the company window and
    ''' refresh the selector when the company data changes.
    ''' </summary>
    Public WithEvents frmAziende As Aziende
    ''' <summary>
    ''' Holds the company table that feeds the Azienda lookup. It is also used to turn a company
    ''' Codice into its RagioneSociale and CodAzienda.
    ''' </summary>
    Public prvElencoAziende As AppDBBaseClass.Aziende
    ''' <summary>
    ''' Holds the years 1988 through 2028 as lookup items; SetRepositoryPeriodi fills it and the
    ''' three year editors share it.
    ''' </summary>
    Dim ElencoAnno As New ArrayList
    ''' <summary>
    ''' Guards RepositoryAzienda_Validating against re-entry, because that handler assigns
    ''' Azienda.EditValue itself.
    ''' </summary>
    Dim Flag As Boolean = False
    ''' <summary>
    ''' GetObject on this manager follows the thread's CurrentUICulture, so the titles and captions
    ''' come out in the language set in the constructor.
    ''' </summary>
    Dim ResourceMgr As New ResourceManager("AppBase._AppMain", System.Reflection.Assembly.GetExecutingAssembly)
    ''' <summary>
    ''' Language is a culture name such as "it-IT". It is applied to the current thread before
    ''' InitializeComponent runs, so the designer's localized resources load in that culture.
    ''' </summary>
    Public Sub New(ByRef Language As String)
        MyBase.New()

        'Questa chiamata è richiesta da Progettazione Windows Form.
        If Not Language Is Nothing Then
            ' If the culture name is not recognised, CultureInfo throws; the user sees a message
            ' and the thread keeps its previous UI culture.
            Try
                System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(Language, False)
            Catch
                MessageBox.Show("The language you have selected is not avaiable!" & _
                    ControlChars.CrLf & _
                    "The application will use the default language", "Application message", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End Try
        End If

        'Aggiungere il codice di inizializzazione dopo la chiamata a InitializeComponent
        InitializeComponent()

    End Sub
    ''' <summary>
    ''' Used by the derived main windows, which keep the thread's current culture.
    ''' </summary>
    Public Sub New()
        Me.New(Nothing)
    End Sub



    ''' <summary>
    ''' Startup sequence. It works in full only when the global connection is open and the login did
    ''' not end with AppClose; otherwise it builds only the menu and hides two bars.
    ''' </summary>
    Private Sub AppMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' In the designer AppEnv is not set, so the method stops before touching it.
        If Me.DesignMode Then Return
        ' Hands the bar manager to the menu object so that GetMenu and the menu code can work on
        ' this form's bars.
        AppEnv.EnvMenu.MenuManager = BarManager1
        ' VB's And evaluates both sides, so EnvLogin is read even when the connection is not open.
        If AppEnv.EnvConnGlobal.EnvConnState = ConnectionState.Open And Not AppEnv.EnvLogin.LoginState = EnvLoginState.AppClose Then
            ' The configuration is read first, because CaricaContesto and the later steps rely on
            ' what AppEnv has loaded.
            AppEnv.GetAppConfig()
            ' Loads the company list, the user configuration and the stored periods, and may open
            ' the per-company local connection.
            CaricaContesto()
            AppEnv.EnvTabManager.InitializeTabManager()
            'Inizializzazione Repository Periodi Mesi
            SetRepositoryPeriodi()
            'Leggo configurazione utente
            PeriodoC.EditValue = SetEsercizio(AppEnv.EnvUser.EsercizioConfig("C"))
            ' The lookups must already have their data sources from SetRepositoryPeriodi so these
            ' values can be matched. A saved year outside 1988-2028 arrives from SetEsercizio as
            ' -1 and matches no row.
            MeseC.EditValue = AppEnv.EnvUser.MeseConfig("C")
            PeriodoB.EditValue = SetEsercizio(AppEnv.EnvUser.EsercizioConfig("B"))
            MeseB.EditValue = AppEnv.EnvUser.MeseConfig("B")
            PeriodoA.EditValue = SetEsercizio(AppEnv.EnvUser.EsercizioConfig("A"))
            MeseA.EditValue = AppEnv.EnvUser.MeseConfig("A")
            'Memorizzazione dei valori nella classe AppEnv per poterli utilizazre nel contesto
            AppEnv.EnvPeriodi.SetPeriodo(EnvPeriodo.PeriodoA, CInt(MeseA.EditValue), CInt(PeriodoA.EditValue))
            ' All three slots are written into EnvPeriodi so the rest of the application reads the
            ' same month and year shown in the toolbar. CInt turns the Int16 lookup key into
            ' Integer.
            AppEnv.EnvPeriodi.SetPeriodo(EnvPeriodo.PeriodoB, CInt(MeseB.EditValue), CInt(PeriodoB.EditValue))
            AppEnv.EnvPeriodi.SetPeriodo(EnvPeriodo.PeriodoC, CInt(MeseC.EditValue), CInt(PeriodoC.EditValue))

            ' The menu has to exist before InitializeMenu, because CustomizeMenu enables or
            ' disables items by category.
            MenuBars()
            InitializeMenu()
            ' Clearing the Hidden flag makes the third and fourth bars visible; the other branch
            ' hides them instead.
            BarManager1.Bars(2).Options = BarManager1.Bars(2).Options And Not BarOptionFlags.Hidden
            BarManager1.Bars(3).Options = BarManager1.Bars(3).Options And Not BarOptionFlags.Hidden


        Else
            ' Without a usable login or connection the menu is still built from the global
            ' connection, so the window keeps its menu items.
            AppEnv.EnvMenu.GetMenu(AppEnv.EnvConnGlobal.Conn, AppEnv.CodiceApplicazione, AppEnv.EnvLogin.UserMenu)
            BarManager1.Bars(2).Visible = False
            BarManager1.Bars(3).Visible = False

        End If
        ' A relative path, so Logo.ico is looked up in the process working directory.
        Me.Icon = New Icon("Logo.ico")
        'Carico stringhe costanti dal file resource
        Select Case AppEnv.CodiceApplicazione
            ' The caption is replaced only for the APP_CONSOLIDATO application code and its three
            ' types; in any other case the designer's Text stays.
            Case EnvCodApp.APP_CONSOLIDATO
                Select Case AppEnv.TipoApplicazione
                    Case EnvTypeApp.APP_CONSOLIDATO
                        Me.Text = ResourceMgr.GetObject("Titolo_Consolidato")
                    Case EnvTypeApp.APP_CONSOLIDATO_BILANCIO
                        Me.Text = ResourceMgr.GetObject("Titolo_Consolidato_Bilancio")
                    Case EnvTypeApp.APP_CONSOLIDATO_SITO
                        Me.Text = ResourceMgr.GetObject("Titolo_Consolidato_Sito")
                End Select
        End Select

    End Sub
    ''' <summary>
    ''' Builds the company context. It loads the companies visible to the user, binds them to the
    ''' selector, restores the user configuration and periods, and, if a company was already
    ''' current, makes it active and opens its database.
    ''' </summary>
    Protected Overridable Sub CaricaContesto()
        ' Administrators see every company; other users get a list filtered by their UserID
        ' through the overload with the extra argument.
        If AppEnv.EnvUser.UserGroup = UserGroup.Administrators Then
            prvElencoAziende = New AppDBBaseClass.Aziende(AppEnv.EnvConnGlobal.Conn, "Aziende")
        Else
            prvElencoAziende = New AppDBBaseClass.Aziende(AppEnv.EnvConnGlobal.Conn, "Aziende", AppEnv.EnvUser.UserID)
        End If

        ' SetRepositoryAzienda and GetRagioneSociale rely on these four columns, and the list is
        ' sorted by RagioneSociale.
        prvElencoAziende.FieldsNameList = "Codice,CodAzienda,CodiceEsterno,RagioneSociale"
        prvElencoAziende.OrderFieldsList = "RagioneSociale"
        ' The table has to be loaded here, because the lookup binding on the next line reads it.
        prvElencoAziende.GetTable(AppEnv.NumeroDBGestiti)
        SetRepositoryAzienda()
        ' GetUserConfig runs before the AziendaCorrente check below, which reads EnvAziende.
        AppEnv.EnvUser.GetUserConfig(AppEnv.CodiceApplicazione, AppEnv.EnvLogin.LoginState)
        AppEnv.EnvPeriodi.GetPeriodo()
        ' -1 stands for "no company selected" everywhere in this class.
        If Not AppEnv.EnvAziende.AziendaCorrente = -1 Then
            Azienda.EditValue = AppEnv.EnvAziende.AziendaCorrente
            Dim Row() As DataRow
            ' The role is always set to Consolidata here, which is the same role SetRuoloAzienda
            ' sets.
            AppEnv.EnvAziende.SetAzienda(AppEnv.EnvAziende.AziendaCorrente, prvElencoAziende.GetRagioneSociale(AppEnv.EnvAziende.AziendaCorrente))
            AppEnv.EnvAziende.SetRuolo(StruttureHolding.RuoloSocieta.Consolidata)
            ' Codice is numeric, so the filter is a plain expression such as "Codice = 7". If no
            ' row matches, CodAzienda is not set and no local connection is opened.
            Row = prvElencoAziende.SelectRow("Codice = " & AppEnv.EnvAziende.AziendaCorrente.ToString)
            If Row.Length > 0 Then
                AppEnv.EnvAziende.CodAzienda = Row(0)("CodAzienda")
                ' The local database name is "Merger" plus the code padded to three digits. Code 7
                ' gives "Merger007"; PadLeft never truncates, so 1234 gives "Merger1234".
                AppEnv.EnvConnLocal.EnvConnOpen("Merger" & AppEnv.EnvAziende.AziendaCorrente.ToString.PadLeft(3, "0"))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the menu from the global connection for this application and for the user's menu
    ''' profile. It then resets MenuID to -1.
    ''' </summary>
    Protected Overridable Sub MenuBars()
        'Creo menu
        AppEnv.EnvMenu.GetMenu(AppEnv.EnvConnGlobal.Conn, AppEnv.CodiceApplicazione, AppEnv.EnvLogin.UserMenu)
        AppEnv.MenuID = -1
    End Sub

    Protected Overridable Sub InitializeMenu()
        'menu dinamico in base a Utente e azienda selezionata(da definire)
        CustomizeMenu()
    End Sub
    ''' <summary>
    ''' The items of the "Bilancio" category are usable only when a company is selected, because
    ''' those windows work on the current company's data. The method is called again after every
    ''' company or period change.
    ''' </summary>
    Protected Overridable Sub CustomizeMenu()
        Dim cat As Integer
        Dim Item As BarItem

        If AppEnv.EnvAziende.AziendaCorrente = -1 Then
            cat = BarManager1.Categories.IndexOf("Bilancio")
            For Each Item In BarManager1.Items
                If Item.CategoryIndex = cat Then Item.Enabled = False
            Next
        Else
            cat = BarManager1.Categories.IndexOf("Bilancio")
            For Each Item In BarManager1.Items
                If Item.CategoryIndex = cat Then Item.Enabled = True
            Next

        End If
    End Sub

    ''' <summary>
    ''' Empty here. The period handlers call it after each change, so a derived window can react to
    ''' new periods.
    ''' </summary>
    Protected Overridable Sub SetHolding()

    End Sub

    ''' <summary>
    ''' Called after every change of company. A derived window can override it to give a role other
    ''' than Consolidata.
    ''' </summary>
    Protected Overridable Sub SetRuoloAzienda()
        AppEnv.EnvAziende.SetRuolo(StruttureHolding.RuoloSocieta.Consolidata)
    End Sub

    ''' <summary>
    ''' Binds the company table to the lookup: the list shows RagioneSociale, the stored value is
    ''' Codice, and only CodAzienda and RagioneSociale stay visible, with localized captions.
    ''' </summary>
    Protected Overridable Sub SetRepositoryAzienda()
        RepositoryAzienda.Properties.LookUpData.DataSource = prvElencoAziende.GetDataTable
        ' The list columns are generated from the data source, so the ListFields lookups by name
        ' below work only after this call.
        RepositoryAzienda.Properties.PopulateColumns()
        RepositoryAzienda.Properties.LookUpData.DisplayField = "RagioneSociale"
        RepositoryAzienda.Properties.LookUpData.KeyField = "Codice"
        RepositoryAzienda.Properties.LookUpData.ListFields("Codice").Visible = False
        RepositoryAzienda.Properties.LookUpData.ListFields("CodiceEsterno").Visible = False
        RepositoryAzienda.Properties.LookUpData.ListFields("CodAzienda").Caption = ResourceMgr.GetObject("Codice")
        RepositoryAzienda.Properties.LookUpData.ListFields("RagioneSociale").Caption = ResourceMgr.GetObject("Azienda")

    End Sub


    '..............................................................
    Private Function SetEsercizio(ByVal Esercizio As Integer) As Integer
        ' Accepts years 1988 through 2028, the same span as the year lookups. For example, 1987 or
        ' 2029 gives -1 and 2028 stays 2028.
        If Esercizio < 1988 Or Esercizio > 2028 Then
            Return -1
        Else
            Return Esercizio
        End If
    End Function
    ''' <summary>
    ''' Saves the user configuration on close, but only under the same condition as the full startup
    ''' in AppMain_Load.
    ''' </summary>
    Private Sub AppMain_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        If AppEnv.EnvConnGlobal.EnvConnState = ConnectionState.Open And Not AppEnv.EnvLogin.LoginState = EnvLoginState.AppClose Then
            AppEnv.EnvUser.SetUserConfig(AppEnv.CodiceApplicazione, AppEnv.EnvLogin.LoginState)
        End If

    End Sub
    ''' <summary>
    ''' Searches the MDI children by Name and stops at the first match. If asked, it brings that
    ''' child to the front; it returns False when none matches.
    ''' </summary>
    Private Function MdiChildrenIsLoaded(ByVal MdiChildrenName As String, ByVal MdiChildrenActivete As Boolean) As Boolean
        Dim i As Integer
        Dim ChildForms() As Form = Me.MdiChildren

        For i = 0 To ChildForms.Length - 1
            If ChildForms(i).Name = MdiChildrenName Then
                If MdiChildrenActivete Then
                    ChildForms(i).Activate()
                End If
                Return True
            End If
        Next
        Return False
    End Function

#Region "Menu Item Click"
    ''' <summary>
    ''' The Fn methods are the actions behind the menu items. Each item click only calls one of
    ''' them, so a derived window can override a single action.
    ''' </summary>
    Protected Overridable Sub F1()
        ' This window opens modally. Any earlier instance is disposed first, and a fresh one is
        ' created on every call.
        If frmImportazioneTababelle IsNot Nothing Then frmImportazioneTababelle.Dispose()
        frmImportazioneTababelle = New ImportazioneTabelle
        frmImportazioneTababelle.AppEnv = AppEnv
        frmImportazioneTababelle.ShowDialog()
    End Sub
    ''' <summary>
    ''' Same reuse pattern as the others, but the window's parent is AppEnv.ApplContainer rather
    ''' than this form.
    ''' </summary>
    Protected Overridable Sub F2()
        If frmParametriImportazione Is Nothing OrElse frmParametriImportazione.IsDisposed Then
            frmParametriImportazione = New ParametriImportazione
            frmParametriImportazione.MdiParent = AppEnv.ApplContainer
            frmParametriImportazione.AppEnv = AppEnv
            frmParametriImportazione.Show()
        Else
            frmParametriImportazione.Activate()
        End If

    End Sub
    Protected Overridable Sub F3()
        ' The parent here is this form (Me). For a derived main window that is not ApplContainer,
        ' the children of the two groups can end up in different containers.
        If frmParametriBilancio Is Nothing OrElse frmParametriBilancio.IsDisposed Then
            frmParametriBilancio = New ParametriBilancio
            frmParametriBilancio.MdiParent = Me
            frmParametriBilancio.AppEnv = AppEnv
            frmParametriBilancio.Show()
        Else
            frmParametriBilancio.Activate()
        End If

    End Sub
    Protected Overridable Sub F4()
        Me.Close()
    End Sub
    Protected Overridable Sub F5()
        If frmDivise Is Nothing OrElse frmDivise.IsDisposed Then
            ' Some windows take EnvLanguage in their constructor and others take no argument.
            frmDivise = New AnagraficaDivise(AppEnv.EnvLanguage)
            frmDivise.MdiParent = Me
            frmDivise.AppEnv = AppEnv
            frmDivise.Show()
        Else
            frmDivise.Activate()
        End If
    End Sub
    ''' <summary>
    ''' The configuration window receives the six period editors themselves, not their values, so it
    ''' can read or change what the toolbar shows.
    ''' </summary>
    Protected Overridable Sub F6()

        If frmConfigurazione Is Nothing OrElse frmConfigurazione.IsDisposed Then

            frmConfigurazione = New Configurazione(AppEnv.EnvLanguage)
            frmConfigurazione.MdiParent = AppEnv.ApplContainer
            frmConfigurazione.AppEnv = AppEnv
            frmConfigurazione.PeriodoA = PeriodoA
            frmConfigurazione.PeriodoB = PeriodoB
            frmConfigurazione.PeriodoC = PeriodoC
            frmConfigurazione.MeseA = MeseA
            frmConfigurazione.MeseB = MeseB
            frmConfigurazione.MeseC = MeseC
            frmConfigurazione.Show()

        Else

            frmConfigurazione.Activate()

        End If

    End Sub
    Protected Overridable Sub F7()

        If frmStili Is Nothing OrElse frmStili.IsDisposed Then

            frmStili = New Stili
            frmStili.MdiParent = Me
            frmStili.AppEnv = AppEnv
            frmStili.Show()

        Else

            frmStili.Activate()

        End If

    End Sub
    ''' <summary>
    ''' Its AziendaChenged event is handled in frmAziende_AziendaChenged because the field is
    ''' declared WithEvents.
    ''' </summary>
    Protected Overridable Sub F8()


        If frmAziende Is Nothing OrElse frmAziende.IsDisposed Then
            frmAziende = New Aziende(AppEnv.EnvLanguage)
            frmAziende.MdiParent = Me
            frmAziende.AppEnv = AppEnv
            frmAziende.Show()
        Else
            frmAziende.Activate()
        End If
    End Sub

    Protected Overridable Sub F9()
        If frmTraciati Is Nothing OrElse frmTraciati.IsDisposed Then
            frmTraciati = New TracciatiTeste(AppEnv.EnvLanguage)
            frmTraciati.MdiParent = Me
            frmTraciati.appenv = AppEnv
            frmTraciati.Show()
        Else
            frmTraciati.Activate()
        End If
    End Sub
    Protected Overridable Sub F10()
        If frmUtenti Is Nothing OrElse frmUtenti.IsDisposed Then
            frmUtenti = New Utenti
            frmUtenti.MdiParent = AppEnv.ApplContainer
            frmUtenti.AppEnv = AppEnv
            frmUtenti.Show()
        Else
            frmUtenti.Activate()
        End If
    End Sub
    Protected Overridable Sub F11()
        If frmStruttureTeste Is Nothing OrElse frmStruttureTeste.IsDisposed Then
            frmStruttureTeste = New StruttureTeste()
            frmStruttureTeste.MdiParent = Me
            frmStruttureTeste.AppEnv = AppEnv
            frmStruttureTeste.Show()
        Else
            frmStruttureTeste.Activate()
        End If
    End Sub
    Protected Overridable Sub F13()
        If frmCambi Is Nothing OrElse frmCambi.IsDisposed Then
            frmCambi = New Cambi(AppEnv.EnvLanguage)
            frmCambi.MdiParent = Me
            frmCambi.AppEnv = AppEnv
            frmCambi.Show()
        Else
            frmCambi.Activate()
        End If
    End Sub
    Protected Overridable Sub F14()
        If frmPeriodi Is Nothing OrElse frmPeriodi.IsDisposed Then
            frmPeriodi = New Periodi
            frmPeriodi.MdiParent = AppEnv.ApplContainer
            frmPeriodi.AppEnv = AppEnv
            frmPeriodi.Show()
        Else
            frmPeriodi.Activate()
        End If
    End Sub
    Protected Overridable Sub F15()
        If frmCreaArchiviBase Is Nothing OrElse frmCreaArchiviBase.IsDisposed Then
            frmCreaArchiviBase = New InitRestore
            frmCreaArchiviBase.MdiParent = Me
            frmCreaArchiviBase.AppEnv = AppEnv
            frmCreaArchiviBase.Show()
        Else
            frmCreaArchiviBase.Activate()
        End If
    End Sub
    Protected Overridable Sub F16()
        If frmSelBackupDB Is Nothing OrElse frmSelBackupDB.IsDisposed Then
            frmSelBackupDB = New SelezionaBackupDB
            frmSelBackupDB.MdiParent = Me
            frmSelBackupDB.AppEnv = AppEnv
            frmSelBackupDB.Show()
        Else
            frmSelBackupDB.Activate()
        End If
    End Sub
    ''' <summary>
    ''' Modal like F1, but no earlier instance is disposed: each call creates a new window.
    ''' </summary>
    Protected Overridable Sub F17()
        frmImportazioneDati = New ImportazioneDati
        frmImportazioneDati.AppEnv = AppEnv
        frmImportazioneDati.ShowDialog()
    End Sub
    Protected Overridable Sub F18()

    End Sub
    ''' <summary>
    ''' This window takes the environment through MyEnv instead of AppEnv.
    ''' </summary>
    Protected Overridable Sub F19()
        If CurrRiclassificheTeste Is Nothing OrElse CurrRiclassificheTeste.IsDisposed Then
            CurrRiclassificheTeste = New StruttureRiclassificheTeste
            CurrRiclassificheTeste.MdiParent = AppEnv.ApplContainer
            CurrRiclassificheTeste.MyEnv = AppEnv
            CurrRiclassificheTeste.Show()
        Else
            CurrRiclassificheTeste.Activate()
        End If
    End Sub
    Protected Overridable Sub F20()

    End Sub
    Protected Overridable Sub F21()

    End Sub
    Protected Overridable Sub F22()

    End Sub
    Protected Overridable Sub F23()
        If frmGestioneBilancio Is Nothing OrElse frmGestioneBilancio.IsDisposed Then

            frmGestioneBilancio = New GestioneBilancioForm(AppEnv.EnvLanguage)
            frmGestioneBilancio.MdiParent = AppEnv.ApplContainer
            frmGestioneBilancio.AppEnv = AppEnv
            frmGestioneBilancio.Show()

        Else

            frmGestioneBilancio.Activate()

        End If
    End Sub
    Protected Overridable Sub F24()

    End Sub
    'WORD 
    Protected Overridable Sub F25()
        If frmStampaWord Is Nothing OrElse frmStampaWord.IsDisposed Then
            frmStampaWord = New StampaWord
            frmStampaWord.MdiParent = Me
            frmStampaWord.AppEnv = AppEnv
            frmStampaWord.Show()
        Else
            frmStampaWord.Activate()
        End If
    End Sub
    Protected Overridable Sub F26()
        If frmGestioneRettificato Is Nothing OrElse frmGestioneRettificato.IsDisposed Then

            frmGestioneRettificato = New GestioneRettificato(AppEnv.EnvLanguage)
            frmGestioneRettificato.MdiParent = AppEnv.ApplContainer
            frmGestioneRettificato.AppEnv = AppEnv
            frmGestioneRettificato.Show()

        Else

            frmGestioneRettificato.Activate()

        End If
    End Sub

    Protected Overridable Sub F27()
        If frmXBRLTassonomie Is Nothing OrElse frmXBRLTassonomie.IsDisposed Then
            frmXBRLTassonomie = New XBRLTassonomieTeste
            frmXBRLTassonomie.MdiParent = Me
            frmXBRLTassonomie.AppEnv = AppEnv
            frmXBRLTassonomie.Show()
        Else
            frmXBRLTassonomie.Activate()
        End If
    End Sub

    Protected Overridable Sub F28()
        If frmCambioStorico Is Nothing OrElse frmCambioStorico.IsDisposed Then
            frmCambioStorico = New CambioStorico
            frmCambioStorico.MdiParent = Me
            frmCambioStorico.AppEnv = AppEnv
            frmCambioStorico.Show()
        Else
            frmCambioStorico.Activate()
        End If
    End Sub

#End Region
    ''' <summary>
    ''' Gestione Attributi
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub F100()
        ' A Static local keeps its value between calls for this form instance, so it caches the
        ' window the same way the fields above do.
        Static frmAttributi As Attributi
        If frmAttributi Is Nothing OrElse frmAttributi.IsDisposed Then
            frmAttributi = New Attributi
            frmAttributi.MdiParent = Me
            frmAttributi.MyEnv = AppEnv
            frmAttributi.Show()
        Else
            frmAttributi.Activate()
        End If
    End Sub
    Protected Overridable Sub F99()
        ' Same Static caching as in F100, here for the about window.
        Static frmAbautBox As AbautBox
        If frmAbautBox Is Nothing OrElse frmAbautBox.IsDisposed Then
            frmAbautBox = New AbautBox
            frmAbautBox.MdiParent = Me
            frmAbautBox.AppEnv = AppEnv
            frmAbautBox.Show()
        Else
            frmAbautBox.Activate()
        End If
    End Sub



    ''' <summary>
    ''' Each ItemClick handler forwards to one Fn method. Most numbers match, but BarButtonItem12
    ''' goes to F26, NewBilancio to F23, BarButtonItem23 to F24, BarButtonItem104 to F25 and Stili
    ''' to F7.
    ''' </summary>
    Private Sub BarButtonItem1_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles BarButtonItem1.ItemClick
        F1()
    End Sub
    Private Sub BarButtonItem2_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles BarButtonItem2.ItemClick
        F2()
    End Sub
    Private Sub BarButtonItem3_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles BarButtonItem3.ItemClick
        F3()
    End Sub
    Private Sub BarButtonItem4_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles BarButtonItem4.ItemClick
        F4()
    End Sub
    Private Sub BarButtonItem5_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles BarButtonItem5.ItemClick
        F5()
    End Sub
    Private Sub BarButtonItem6_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles BarButtonItem6.ItemClick
        F6()
    End Sub

    Private Sub Stili_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles Stili.ItemClick
        F7()
    End Sub
    Private Sub BarButtonItem9_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles BarButtonItem9.ItemClick
        F9()
    End Sub
    Private Sub BarButtonItem8_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles BarButtonItem8.ItemClick
        F8()
    End Sub
    Private Sub BarButtonItem10_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles BarButtonItem10.ItemClick
        F10()
    End Sub
    Private Sub BarButtonItem11_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles BarButtonItem11.ItemClick
        F11()
    End Sub
    Private Sub BarButtonItem12_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles BarButtonItem12.ItemClick
        F26()
    End Sub
    Private Sub BarButtonItem13_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles BarButtonItem13.ItemClick
        F13()
    End Sub
    Private Sub BarButtonItem14_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles BarButtonItem14.ItemClick
        F14()
    End Sub
    Private Sub BarButtonItem15_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles BarButtonItem15.ItemClick
        F15()
    End Sub
    Private Sub BarButtonItem16_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles BarButtonItem16.ItemClick
        F16()
    End Sub
    Private Sub BarButtonItem17_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles BarButtonItem17.ItemClick
        F17()
    End Sub
    Private Sub BarButtonItem18_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles BarButtonItem18.ItemClick
        F18()
    End Sub
    Private Sub BarButtonItem19_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles BarButtonItem19.ItemClick
        F19()
    End Sub
    Private Sub BarButtonItem20_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles BarButtonItem20.ItemClick
        F20()
    End Sub
    Private Sub BarButtonItem21_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles BarButtonItem21.ItemClick
        F21()
    End Sub
    Private Sub BarButtonItem22_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles BarButtonItem22.ItemClick
        F22()
    End Sub
    Private Sub NewBilancio_ItemClick(ByVal sender As Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles NewBilancio.ItemClick
        F23()
    End Sub
    Private Sub BarButtonItem23_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles BarButtonItem23.ItemClick
        F24()
    End Sub
    Private Sub BarButtonItem104_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles BarButtonItem104.ItemClick
        F25()
    End Sub

    ''' <summary>
    ''' When the company window reports a change, the list is reloaded so that added or renamed
    ''' companies show up. The selector is then set back to the current company.
    ''' </summary>
    Private Sub frmAziende_AziendaChenged() Handles frmAziende.AziendaChenged
        ' Reloads prvElencoAziende's table. The lookup was bound to it in SetRepositoryAzienda.
        prvElencoAziende.GetTable(AppEnv.NumeroDBGestiti)
        Azienda.EditValue = AppEnv.EnvAziende.AziendaCorrente
    End Sub
#Region "Evento Validating e CloasUp"
    ''' <summary>
    ''' As in AppWindows.SinglePageForm: Mono's Form validates, when it closes, every editor of the
    ''' windows inside it too; .NET validates only the active control.
    ''' </summary>
    Public Overrides Function ValidateChildren() As Boolean
        Return Validate()
    End Function

    ''' <summary>
    ''' Makes the company chosen in the selector the current one. It is the only place in this class
    ''' where a user's pick changes the company and its local connection.
    ''' </summary>
    Private Sub RepositoryAzienda_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles RepositoryAzienda.Validating
        ' Assigning Azienda.EditValue below can raise Validating again, so the flag stops the
        ' nested call.
        If Flag Then Exit Sub
        Flag = True

        ' A cleared selector means "no company": the value becomes -1, CodAzienda becomes empty
        ' and the local connection is closed.
        If Azienda.EditValue Is Nothing Or Azienda.EditValue Is DBNull.Value Then
            Azienda.EditValue = -1
            AppEnv.EnvAziende.SetAzienda(Azienda.EditValue, prvElencoAziende.GetRagioneSociale(Azienda.EditValue))
            AppEnv.EnvAziende.CodAzienda = ""
            If Not AppEnv.EnvConnLocal.Conn.State = ConnectionState.Closed Then AppEnv.EnvConnLocal.Conn.Close()
        Else
            ' If the same company is picked again, the code does not reconnect.
            If AppEnv.EnvAziende.AziendaCorrente <> Azienda.EditValue Then

                AppEnv.EnvAziende.SetAzienda(Azienda.EditValue, prvElencoAziende.GetRagioneSociale(Azienda.EditValue))
                ' The first row whose Codice matches gives CodAzienda, in the same way as in
                ' CaricaContesto.
                AppEnv.EnvAziende.CodAzienda = prvElencoAziende.SelectRow("Codice = " & AppEnv.EnvAziende.AziendaCorrente.ToString)(0)("CodAzienda")
                ' Reopens the local connection under the new database name, for example
                ' "Merger012" for company 12.
                AppEnv.EnvConnLocal.EnvConnOpen("Merger" & AppEnv.EnvAziende.AziendaCorrente.ToString.PadLeft(3, "0"))
            End If

        End If
        ' The role and the menu are refreshed in every case, including when the company did not
        ' change.
        SetRuoloAzienda()
        CustomizeMenu()
        Flag = False
    End Sub

    ''' <summary>
    ''' Choosing the year of slot A also moves B and C back one and two years. After every change it
    ''' reloads the periods and refreshes the menu.
    ''' </summary>
    Private Sub RepositoryPeriodoA_CloseUp(ByVal sender As Object, ByVal e As DorleMex.XtraEditors.Controls.CloseUpEventArgs) Handles RepositoryPeriodoA.CloseUp
        ' An empty choice becomes -1, the same marker SetEsercizio uses for an invalid year.
        If PeriodoA.EditValue Is Nothing Or PeriodoA.EditValue Is DBNull.Value Then PeriodoA.EditValue = -1
        If Not AppEnv.EnvPeriodi.Esercizio("A") = CInt(PeriodoA.EditValue) Then

            AppEnv.EnvPeriodi.SetPeriodo(EnvPeriodo.PeriodoA, AppEnv.EnvPeriodi.Mese("A"), CInt(PeriodoA.EditValue))
            If Not PeriodoA.EditValue = -1 Then
                ' The years stay inside the lookup's span. For 2020, B becomes 2019 and C 2018;
                ' for 1990, B is 1989 and C 1988; for 1989 or 1988 both become 1988.
                If CInt(PeriodoA.EditValue) > 1989 Then
                    PeriodoB.EditValue = PeriodoA.EditValue - 1
                    PeriodoC.EditValue = PeriodoA.EditValue - 2
                Else
                    PeriodoB.EditValue = 1988
                    PeriodoC.EditValue = 1988

                End If
                ' B and C are written to EnvPeriodi only when they differ from the stored value,
                ' and each keeps its own month.
                If Not AppEnv.EnvPeriodi.Esercizio("B") = CInt(PeriodoB.EditValue) Then AppEnv.EnvPeriodi.SetPeriodo(EnvPeriodo.PeriodoB, AppEnv.EnvPeriodi.Mese("B"), CInt(PeriodoB.EditValue))
                If Not AppEnv.EnvPeriodi.Esercizio("C") = CInt(PeriodoC.EditValue) Then AppEnv.EnvPeriodi.SetPeriodo(EnvPeriodo.PeriodoC, AppEnv.EnvPeriodi.Mese("C"), CInt(PeriodoC.EditValue))
            End If
        End If
        ' Reads the periods back after the writes, so AppEnv's derived period data matches the
        ' three slots.
        AppEnv.EnvPeriodi.GetPeriodo()
        SetHolding()
        CustomizeMenu()

    End Sub

    ''' <summary>
    ''' Choosing the month of slot A copies that month to B and C, so the three periods compare the
    ''' same month in different years.
    ''' </summary>
    Private Sub RepositoryMeseA_CloseUp(ByVal sender As Object, ByVal e As DorleMex.XtraEditors.Controls.CloseUpEventArgs) Handles RepositoryMeseA.CloseUp

        If MeseA.EditValue Is Nothing Or MeseA.EditValue Is DBNull.Value Then MeseA.EditValue = -1
        If Not AppEnv.EnvPeriodi.Mese("A") = MeseA.EditValue Then

            AppEnv.EnvPeriodi.SetPeriodo(EnvPeriodo.PeriodoA, MeseA.EditValue, AppEnv.EnvPeriodi.Esercizio("A"))
            If Not MeseA.EditValue = -1 Then
                ' The editors are updated too, and each slot is written to EnvPeriodi only when
                ' its month differs.
                MeseB.EditValue = MeseA.EditValue
                If Not AppEnv.EnvPeriodi.Mese("B") = MeseB.EditValue Then AppEnv.EnvPeriodi.SetPeriodo(EnvPeriodo.PeriodoB, MeseB.EditValue, AppEnv.EnvPeriodi.Esercizio("B"))
                MeseC.EditValue = MeseA.EditValue
                If Not AppEnv.EnvPeriodi.Mese("C") = MeseC.EditValue Then AppEnv.EnvPeriodi.SetPeriodo(EnvPeriodo.PeriodoC, MeseC.EditValue, AppEnv.EnvPeriodi.Esercizio("C"))
            End If
        End If
        AppEnv.EnvPeriodi.GetPeriodo()
        SetHolding()
        CustomizeMenu()
    End Sub

    ''' <summary>
    ''' Slots B and C can be changed on their own. This handler and the next three update only their
    ''' own slot and do not reload periods or refresh the menu.
    ''' </summary>
    Private Sub RepositoryPeriodoB_CloseUp(ByVal sender As Object, ByVal e As DorleMex.XtraEditors.Controls.CloseUpEventArgs) Handles RepositoryPeriodoB.CloseUp
        If PeriodoB.EditValue Is Nothing Or PeriodoB.EditValue Is DBNull.Value Then PeriodoB.EditValue = -1
        If Not AppEnv.EnvPeriodi.Esercizio("B") = CInt(PeriodoB.EditValue) Then AppEnv.EnvPeriodi.SetPeriodo(EnvPeriodo.PeriodoB, AppEnv.EnvPeriodi.Mese("B"), CInt(PeriodoB.EditValue))
    End Sub

    Private Sub RepositoryPeriodoC_CloseUp(ByVal sender As Object, ByVal e As DorleMex.XtraEditors.Controls.CloseUpEventArgs) Handles RepositoryPeriodoC.CloseUp
        If PeriodoC.EditValue Is Nothing Or PeriodoC.EditValue Is DBNull.Value Then PeriodoC.EditValue = -1
        If Not AppEnv.EnvPeriodi.Esercizio("C") = CInt(PeriodoC.EditValue) Then AppEnv.EnvPeriodi.SetPeriodo(EnvPeriodo.PeriodoC, AppEnv.EnvPeriodi.Mese("C"), CInt(PeriodoC.EditValue))
    End Sub

    Private Sub RepositoryMeseB_CloseUp(ByVal sender As Object, ByVal e As DorleMex.XtraEditors.Controls.CloseUpEventArgs) Handles RepositoryMeseB.CloseUp
        If MeseB.EditValue Is Nothing Or MeseB.EditValue Is DBNull.Value Then MeseB.EditValue = -1
        If Not AppEnv.EnvPeriodi.Mese("B") = MeseB.EditValue Then AppEnv.EnvPeriodi.SetPeriodo(EnvPeriodo.PeriodoB, MeseB.EditValue, AppEnv.EnvPeriodi.Esercizio("B"))
    End Sub

    Private Sub RepositoryMeseC_CloseUp(ByVal sender As Object, ByVal e As DorleMex.XtraEditors.Controls.CloseUpEventArgs) Handles RepositoryMeseC.CloseUp
        If MeseC.EditValue Is Nothing Or MeseC.EditValue Is DBNull.Value Then MeseC.EditValue = -1
        If Not AppEnv.EnvPeriodi.Mese("C") = MeseC.EditValue Then AppEnv.EnvPeriodi.SetPeriodo(EnvPeriodo.PeriodoC, MeseC.EditValue, AppEnv.EnvPeriodi.Esercizio("C"))
    End Sub
#End Region

    ''' <summary>
    ''' Binds the three year lookups and the three month lookups. The year list is shared, and the
    ''' month list comes from EnvPeriodi in the current language.
    ''' </summary>
    Private Sub SetRepositoryPeriodi()
        Dim Index As Integer
        ' 41 items, 1988 through 2028. StoreValue is an Int16 and Description is the year as text.
        For Index = 1988 To 2028
            ElencoAnno.Add(New ValueDescriptionItem(CType(Index, Int16), Index.ToString))
        Next
        ' PopulateColumns creates StoreValue and Description from the item type; StoreValue is
        ' then hidden, so only the text shows.
        RepositoryPeriodoA.Properties.LookUpData.DataSource = ElencoAnno
        RepositoryPeriodoA.Properties.PopulateColumns()
        RepositoryPeriodoA.Properties.LookUpData.DisplayField = "Description"
        RepositoryPeriodoA.Properties.LookUpData.KeyField = "StoreValue"
        RepositoryPeriodoA.Properties.LookUpData.ListFields("StoreValue").Visible = False
        RepositoryPeriodoA.Properties.LookUpData.ListFields("Description").Caption = ResourceMgr.GetObject("Anno")

        ' NomeMesi is called once for each month lookup, so the three lookups get their own data
        ' source objects.
        RepositoryMeseA.Properties.LookUpData.DataSource = AppEnv.EnvPeriodi.NomeMesi(AppEnv.EnvLanguage)
        RepositoryMeseA.Properties.PopulateColumns()
        RepositoryMeseA.Properties.LookUpData.DisplayField = "Description"
        RepositoryMeseA.Properties.LookUpData.KeyField = "StoreValue"
        RepositoryMeseA.Properties.LookUpData.ListFields("StoreValue").Visible = False
        RepositoryMeseA.Properties.LookUpData.ListFields("Description").Caption = ResourceMgr.GetObject("Mese")


        RepositoryPeriodoB.Properties.LookUpData.DataSource = ElencoAnno
        RepositoryPeriodoB.Properties.PopulateColumns()
        RepositoryPeriodoB.Properties.LookUpData.DisplayField = "Description"
        RepositoryPeriodoB.Properties.LookUpData.KeyField = "StoreValue"
        RepositoryPeriodoB.Properties.LookUpData.ListFields("StoreValue").Visible = False
        RepositoryPeriodoB.Properties.LookUpData.ListFields("Description").Caption = ResourceMgr.GetObject("Anno")

        RepositoryMeseB.Properties.LookUpData.DataSource = AppEnv.EnvPeriodi.NomeMesi(AppEnv.EnvLanguage)
        RepositoryMeseB.Properties.PopulateColumns()
        RepositoryMeseB.Properties.LookUpData.DisplayField = "Description"
        RepositoryMeseB.Properties.LookUpData.KeyField = "StoreValue"
        RepositoryMeseB.Properties.LookUpData.ListFields("StoreValue").Visible = False
        RepositoryMeseB.Properties.LookUpData.ListFields("Description").Caption = ResourceMgr.GetObject("Mese")

        RepositoryPeriodoC.Properties.LookUpData.DataSource = ElencoAnno
        RepositoryPeriodoC.Properties.PopulateColumns()
        RepositoryPeriodoC.Properties.LookUpData.DisplayField = "Description"
        RepositoryPeriodoC.Properties.LookUpData.KeyField = "StoreValue"
        RepositoryPeriodoC.Properties.LookUpData.ListFields("StoreValue").Visible = False
        RepositoryPeriodoC.Properties.LookUpData.ListFields("Description").Caption = ResourceMgr.GetObject("Anno")

        RepositoryMeseC.Properties.LookUpData.DataSource = AppEnv.EnvPeriodi.NomeMesi(AppEnv.EnvLanguage)
        RepositoryMeseC.Properties.PopulateColumns()
        RepositoryMeseC.Properties.LookUpData.DisplayField = "Description"
        RepositoryMeseC.Properties.LookUpData.KeyField = "StoreValue"
        RepositoryMeseC.Properties.LookUpData.ListFields("StoreValue").Visible = False
        RepositoryMeseC.Properties.LookUpData.ListFields("Description").Caption = ResourceMgr.GetObject("Mese")


    End Sub

    ''' <summary>
    ''' Builds a readable listing of the bar manager: every item's caption, each bar's links, and
    ''' the links of every BarSubItem.
    ''' </summary>
    Private Function ItemDescription(ByVal bm As BarManager) As String

        Dim i As Integer
        ' The text starts with a count header, for example "Items (2):" followed by lines such as
        ' "  Item0: (File)".
        Dim descr As String = "Items (" + bm.Items.Count.ToString() + "):"
        For i = 0 To bm.Items.Count - 1
            descr += vbCrLf + "  Item" + i.ToString() + ": (" + bm.Items(i).Caption + ")"
        Next i

        descr += vbCrLf + vbCrLf + "Links:"

        Dim j As Integer
        ' Declare a reference to Bar instances to manipulate them.
        Dim b As Bar
        For i = 0 To bm.Bars.Count - 1
            b = bm.Bars(i)
            descr += vbCrLf + "  Bar" + i.ToString() + " - " + b.Name + "(" + b.LinkCount.ToString() + "):"
            For j = 0 To b.LinkCount - 1
                descr += vbCrLf + "    Link" + j.ToString() + ": (" + b.ItemLinks(j).Caption + ") "
                b.ItemLinks(1).Links(1).Visible = False
            Next j
        Next i
        Dim l As Integer
        Dim bsi As BarSubItem

        ' A second pass over the items picks only the BarSubItem ones and lists the links of each,
        ' using GetLink for every index below LinkCount.
        For i = 0 To bm.Items.Count - 1
            If TypeOf bm.Items(i) Is BarSubItem Then
                bsi = CType(bm.Items(i), BarSubItem)
                descr += vbCrLf + "  SubItem: (" + bsi.Caption + ")" + "(" + bsi.LinkCount.ToString() + "):"
                For l = 0 To bsi.LinkCount - 1
                    descr += vbCrLf + "    Link" + l.ToString() + ": (" + bsi.GetLink(l).Caption + ")"
                Next l
            End If
        Next i
        Return descr
    End Function

    Private Sub BarButtonItem7_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs)
        F99()
    End Sub
End Class
End Namespace
