' Builds the main form's bar menu and routes clicks on its items. MenuBars picks a
' language-specific menu ID and loads the items from one of two places. It reads the Menu table
' over the global connection, or the BaseBarItems.xml file when that connection is closed or the
' database is not installed. It then hands the items to AppMenu to fill the first bar.
' InitializeMenu translates the period captions for English and then calls CustomizeMenu, which
' reads AppMenu and so needs MenuBars to have run first. Clicks raised by AppMenu are dispatched
' by item name to the numbered F methods.
Imports DorleMex.XtraBars
Imports AppObject
Imports AppBase
Imports System.ComponentModel
Imports System.Drawing.SystemIcons

Public Class AppMainNota

    ''' <summary>
    ''' Assigned only in MenuBars; declared WithEvents so its BarItemClick event reaches the handler
    ''' at the end of the class.
    ''' </summary>
    Public WithEvents AppMenu As AppMenu

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.WindowState = FormWindowState.Maximized
    End Sub

    Protected Overrides Sub MenuBars()
        Dim Table As DTMenu
        Dim Menu As DTMenu.Menu = DTMenu.Menu.BILANCIO

        If UCase(AppEnv.EnvLanguage) = "EN" Then
            ' English menus use the ID ten above the Italian one, so BILANCIO becomes BILANCIO
            ' plus 10.
            Menu += 10
        End If
        AppEnv.MenuID = Menu

        ' VB And evaluates both conditions; rows come from the database only when the connection
        ' is open and the database state is not NonInstallato.
        If AppEnv.EnvConnGlobal.EnvConnState = ConnectionState.Open And AppEnv.EnvConnGlobal.EnvDBState <> AppEnv.DBState.NonInstallato Then
            Table = New DTMenu(AppEnv.EnvConnGlobal.Conn, "Menu")
            Table.Param(0) = Menu
            Table.WhereString = "MenuID = ?"
            Table.OrderFieldsList = "MenuID,MenuItemOrder"
            Table.GetTable()

            Me.BarManager1.Bars.Item(0).ClearLinks()
            AppMenu = New AppMenu(BarManager1)
            AppMenu.MakeMenu(BarManager1.Bars.Item(0), Table.GetDataTable)
            ' MakeMenu has already consumed the DataTable, so the table wrapper can be released
            ' here.
            Table.Dispose()
            Table = Nothing
        Else
            Dim menuset As New DataSet
            Dim menu_name As String
            Select Case UCase(AppEnv.EnvLanguage)
                Case "EN"
                    menu_name = "Menu_EN"
                Case Else
                    menu_name = "Menu"
            End Select
            ' The relative path resolves against the current directory, and the file must contain
            ' a table named Menu or Menu_EN.
            menuset.ReadXml("BaseBarItems.xml")

            Me.BarManager1.Bars.Item(0).ClearLinks()
            AppMenu = New AppMenu(BarManager1)
            AppMenu.MakeMenu(BarManager1.Bars.Item(0), menuset.Tables(menu_name))
        End If

    End Sub

    Protected Overrides Sub InitializeMenu()
        ' Only English changes captions; every other language keeps the designer captions.
        Select Case UCase(AppEnv.EnvLanguage)
            Case "EN"
                Me.Azienda.Caption = "Company "
                Me.PeriodoA.Caption = "Period A "
                Me.PeriodoB.Caption = "Period B "
                Me.PeriodoC.Caption = "Period C "
        End Select
        CustomizeMenu()
    End Sub

    Protected Overrides Sub CustomizeMenu()
        ' Both balance items are enabled only when the local connection is open and none of
        ' company, year or month is -1.
        AppMenu.GetBarItem("Bilancio_Societa").Enabled = (AppEnv.EnvConnLocal.Conn.State = ConnectionState.Open And _
                                AppEnv.EnvAziende.AziendaCorrente <> -1 And _
                                AppEnv.EnvPeriodi.Esercizio <> -1 And _
                                AppEnv.EnvPeriodi.Mese <> -1)
        AppMenu.GetBarItem("Bilancio_Rettificato").Enabled = (AppEnv.EnvConnLocal.Conn.State = ConnectionState.Open And _
                               AppEnv.EnvAziende.AziendaCorrente <> -1 And _
                               AppEnv.EnvPeriodi.Esercizio <> -1 And _
                               AppEnv.EnvPeriodi.Mese <> -1)
    End Sub

    Private Sub _AppMenu_BarItemClick(ByRef e As DorleMex.XtraBars.ItemClickEventArgs) Handles AppMenu.BarItemClick
        ' Item names not listed match no case, so those clicks do nothing.
        Select Case e.Item.Name
            Case "Configurazione"
                F6()
            Case "BackUp_Database"
                F16()
            Case "Importa_Dati"
                F17()
            Case "Importa_Tabelle"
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
            Case "Strutture_Bilancio"
                F11()
            Case "Riclassifiche"
                F19()
            Case "Parametri_Bilancio"
                F3()
            Case "Tracciati"
                F9()
            Case "Stili"
                F7()
            Case "Tassonomie_XBRL"
                F27()
            Case "Bilancio_Societa"
                F23()
            Case "Bilancio_Rettificato"
                F26()
            Case "Utenti"
                F10()
            Case "Periodi"
                F14()
            Case "Informazioni"
                F99()
            Case "Attributi"
                F100()
        End Select
    End Sub

End Class
