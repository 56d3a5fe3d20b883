' Builds the application's main menu from a user's menu number, either as a WinForms MainMenu or
' on the bar of a preset BarManager. A menu number of -1 gives a fixed menu with only
' configuration, base archive creation, exit and information. Any other number reads the MenuDefs
' rows for that menu, ordered by MenuItemOrder, and links items by ItemIndex and ItemParent. Every
' click handler goes through MgrMenuItemClick, so listeners only need to handle MenuItemClick. For
' the bar version, MenuManager must be assigned before GetMenu is called.
Option Explicit On

Imports AppDBBaseClass, DorleMex.XtraBars
Imports System.Windows.Forms

Public Class EnvMenu
    ''' <summary>
    ''' The values double as MergeOrder tags in the WinForms menu and as positions in
    ''' MenuManager.Items. Values 23 to 30 are not defined.
    ''' </summary>
    Public Enum ItemMenuBilancio
        File = 0
        Configurazione = 1
        Creazione_Archivi_Base = 2
        BackUp_Database = 3
        Importa_Dati = 4
        Holding = 5
        Associa_Società = 6
        Esporta_Info_Holding = 7
        Bilancio_Riclassificato = 8
        Bilancio_Aggregato = 9
        Bilancio_Consolidato = 10
        Importa_Tabelle = 11
        Esporta_Tabelle = 12
        Genera_Documenti = 38
        Uscita = 13
        Anagrafica = 14
        Divise = 15
        Cambi = 16
        Parametri_Bilancio = 17
        Modifica = 18
        Bilancio = 19
        Impostazioni = 20
        Info = 21
        Informazioni = 22
        Bilancio_Società = 31
        Tracciati = 32
        Strutture = 33
        Bilancio_Rettificato = 34
        Stili = 35
        Utenti = 36
        Periodi = 37
    End Enum

    Public Event MenuItemClick(ByVal sender As Object, ByVal e As EventArgs)
    Public MenuManager As BarManager

    Private Function ValidateItemMenu(ByRef ItemMenu As Integer, ByRef CodApp As EnvCodApp) As Boolean
        Dim Validate As Boolean = False

        Select Case CodApp
            Case EnvCodApp.APP_BILANCIO, EnvCodApp.APP_RENDICONTO, EnvCodApp.APP_CONSOLIDATO
                ' An undefined value gives Nothing from GetName, which VB compares as equal to "".
                ' For example, 38 (Genera_Documenti) passes and 25 fails. Other applications never
                ' pass.
                If System.Enum.GetName(GetType(ItemMenuBilancio), ItemMenu) <> "" Then
                    Validate = True
                Else
                End If
            Case Else
        End Select

        Return Validate
    End Function

    Public Sub GetMenu(ByRef Conn As AppDb.AppDbConnection, ByRef CodApp As Integer, ByRef UserMenu As Integer, ByRef MainMenu As MainMenu)
        If UserMenu = -1 Then
            Dim FileMenu As New MenuItem("File")
            Dim ConfigMenu As New MenuItem("Configurazione")
            Dim CreaArgBaseMenu As New MenuItem("Creazione Archivi Base")
            Dim ExitMenu As New MenuItem("Uscita")
            Dim InfoMenu As New MenuItem("?")
            Dim InfoItemMenu As New MenuItem("Informazioni")

            ' These MergeOrder values equal the ItemMenuBilancio values of the same items, just as
            ' the database branch copies ItemIndex into MergeOrder. Either way a handler can
            ' identify the clicked item by its MergeOrder.
            ConfigMenu.MergeOrder = 1
            CreaArgBaseMenu.MergeOrder = 2
            ExitMenu.MergeOrder = 13
            InfoItemMenu.MergeOrder = 22

            AddHandler ConfigMenu.Click, AddressOf Me.MgrMenuItemClick
            AddHandler CreaArgBaseMenu.Click, AddressOf Me.MgrMenuItemClick
            AddHandler ExitMenu.Click, AddressOf Me.MgrMenuItemClick
            AddHandler InfoItemMenu.Click, AddressOf Me.MgrMenuItemClick

            FileMenu.MenuItems.Add(ConfigMenu)
            FileMenu.MenuItems.Add(New MenuItem("-"))
            FileMenu.MenuItems.Add(CreaArgBaseMenu)
            FileMenu.MenuItems.Add(New MenuItem("-"))
            FileMenu.MenuItems.Add(ExitMenu)

            MainMenu.MenuItems.Add(FileMenu)

            InfoMenu.MenuItems.Add(InfoItemMenu)
            MainMenu.MenuItems.Add(InfoMenu)
        Else
            Dim MenuDefs As MenuDefs
            Dim MenuItemsSource As DataRow()
            Dim MenuItem As MenuItem

            MenuDefs = New MenuDefs(Conn, "MenuDefs")
            MenuDefs.WhereString = "MenuID=?"
            MenuDefs.OrderFieldsList = "MenuID, MenuItemOrder"
            MenuDefs.Param(0) = UserMenu
            MenuDefs.GetTable()

            If Not MenuDefs.NoMoreRows Then
                ' Every row with ItemType 0 becomes its own entry on the main menu. Its caption
                ' and children are filled in by GetMenuItems.
                MenuItemsSource = MenuDefs.SelectRow("ItemType = 0")
                For Cnt As Integer = 0 To MenuItemsSource.Length - 1
                    MenuItem = New MenuItem

                    GetMenuItems(MenuItem, New DataRow() {MenuItemsSource(Cnt)}, MenuDefs)

                    MainMenu.MenuItems.Add(MenuItem)
                Next
            End If

            MenuDefs.Dispose()
            MenuDefs = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Recursive walk over MenuDefs rows that attaches each row's children to the menu item passed
    ''' in. Only leaf rows get a click handler and a MergeOrder, so captions that open submenus
    ''' raise no MenuItemClick.
    ''' </summary>
    Private Sub GetMenuItems(ByRef srcMenuItem As MenuItem, ByVal Rows As DataRow(), ByRef MenuDefs As MenuDefs)
        Dim MenuItem As MenuItem
        Dim NewMenuItem As MenuItem
        Dim MenuItemsSource As DataRow()

        For Cnt As Integer = 0 To Rows.Length - 1
            ' A row's children are the rows whose ItemParent equals its ItemIndex, so a cycle in
            ' these fields would recurse without end.
            MenuItemsSource = MenuDefs.SelectRow("ItemParent = " & Rows(Cnt)("ItemIndex"))
            If MenuItemsSource.Length > 0 Then
                ' An ItemType 0 row has no item of its own. It captions the item passed in and
                ' adds its children there directly, while any other row with children becomes a
                ' new submenu.
                If Rows(Cnt)("ItemType") = 0 Then
                    srcMenuItem.Text = Rows(Cnt)("MenuCaption")
                    GetMenuItems(srcMenuItem, MenuItemsSource, MenuDefs)
                Else
                    MenuItem = New MenuItem(Rows(Cnt)("MenuCaption"))
                    GetMenuItems(MenuItem, MenuItemsSource, MenuDefs)
                    srcMenuItem.MenuItems.Add(MenuItem)
                End If
            Else
                If Rows(Cnt)("ItemType") = 0 Then
                    srcMenuItem.Text = Rows(Cnt)("MenuCaption")
                    srcMenuItem.MergeOrder = Rows(Cnt)("ItemIndex")
                    AddHandler srcMenuItem.Click, AddressOf Me.MgrMenuItemClick
                Else
                    NewMenuItem = New MenuItem(Rows(Cnt)("MenuCaption"))
                    NewMenuItem.MergeOrder = Rows(Cnt)("ItemIndex")
                    ' A BeginGroup of "T" puts a separator item just before this leaf.
                    If Rows(Cnt)("BeginGroup") = "T" Then
                        srcMenuItem.MenuItems.Add(New MenuItem("-"))
                    End If
                    srcMenuItem.MenuItems.Add(NewMenuItem)
                    AddHandler NewMenuItem.Click, AddressOf Me.MgrMenuItemClick
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Passes the original sender through so listeners can tell which MenuItem was clicked.
    ''' </summary>
    Private Sub MgrMenuItemClick(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent MenuItemClick(sender, e)
    End Sub

    ' L'integrazione dei menu di DevExpress con i menu Autogen prevede la stessa logica applicata 
    ' a sotto menu ... vengono infatti tolti i sotto menu delle opzioni che nel menu Autogen non
    ' hanno sotto menu.
    Public Sub GetMenu(ByRef Conn As AppDb.AppDbConnection, ByRef CodApp As EnvCodApp, ByRef UserMenu As Integer)
        If UserMenu = -1 Then
            ' Items 0, 1, 13, 21 and 22 are File, Configurazione, Uscita, Info and Informazioni in
            ' ItemMenuBilancio. Each submenu is cleared before its children are added, so links
            ' from the designer do not remain.
            MenuManager.Bars(0).AddItem(MenuManager.Items(0))
            DirectCast(MenuManager.Items(0), BarSubItem).ClearLinks()
            DirectCast(MenuManager.Items(0), BarSubItem).AddItem(MenuManager.Items(1))
            DirectCast(MenuManager.Items(0), BarSubItem).AddItem(MenuManager.Items(13))
            ' The link just added is the last one of Uscita, and BeginGroup on it draws a
            ' separator above it.
            MenuManager.Items(13).Links(MenuManager.Items(13).Links.Count - 1).BeginGroup = True

            MenuManager.Bars(0).AddItem(MenuManager.Items(21))
            DirectCast(MenuManager.Items(21), BarSubItem).ClearLinks()
            DirectCast(MenuManager.Items(21), BarSubItem).AddItem(MenuManager.Items(22))
        Else
            Dim MenuDefs As MenuDefs

            MenuDefs = New MenuDefs(Conn, "MenuDefs")
            MenuDefs.WhereString = "MenuID=?"
            MenuDefs.OrderFieldsList = "MenuID, MenuItemOrder"
            MenuDefs.Param(0) = UserMenu
            MenuDefs.GetTable()

            ' The bar is emptied so that only the rows that pass validation appear on it.
            MenuManager.Bars(0).ClearLinks()

            Do While Not MenuDefs.NoMoreRows
                ' ItemIndex is used both for the enum check and as a position in
                ' MenuManager.Items. A row that fails the check is skipped, along with its place
                ' in the menu, and its children are still attached if they pass.
                If Me.ValidateItemMenu(MenuDefs("ItemIndex"), CodApp) Then
                    If MenuDefs("ItemParent") = -1 Then
                        MenuManager.Items(MenuDefs("ItemIndex")).Caption = MenuDefs("MenuCaption")
                        MenuManager.Bars(0).AddItem(MenuManager.Items(MenuDefs("ItemIndex")))
                        ' A root item loses its existing links here. Because rows come in
                        ' MenuItemOrder order, a root row must come before its children, otherwise
                        ' the children already attached would be cleared.
                        DirectCast(MenuManager.Items(MenuDefs("ItemIndex")), BarSubItem).ClearLinks()
                    Else
                        If MenuDefs("ItemType") = 0 Then
                            ' An ItemType 0 row is a submenu, so its design links are cleared
                            ' before its own child rows fill it.
                            DirectCast(MenuManager.Items(MenuDefs("ItemIndex")), BarSubItem).ClearLinks()
                        End If
                        ' The parent item must be a BarSubItem, otherwise DirectCast throws
                        ' InvalidCastException.
                        DirectCast(MenuManager.Items(MenuDefs("ItemParent")), BarSubItem).AddItem(MenuManager.Items(MenuDefs("ItemIndex")))
                        MenuManager.Items(MenuDefs("ItemIndex")).Caption = MenuDefs("MenuCaption")
                        MenuManager.Items(MenuDefs("ItemIndex")).Enabled = IIf(MenuDefs("Enabled") = "T", True, False)
                        ' AddItem has just appended a link, so the last link of the item is the
                        ' one under this parent. Enabled and BeginGroup are only true when the
                        ' column holds "T".
                        MenuManager.Items(MenuDefs("ItemIndex")).Links(MenuManager.Items(MenuDefs("ItemIndex")).Links.Count - 1).BeginGroup = IIf(MenuDefs("BeginGroup") = "T", True, False)
                    End If
                End If
                MenuDefs.GetNextRow()
            Loop

            MenuDefs.Dispose()
            MenuDefs = Nothing
        End If
    End Sub

End Class
