' Builds the main window's menu bar from Menu rows through AppMenu, then drives it with simulated
' mouse input. DTMenu loads the rows of one MenuID ordered by MenuItemOrder. MakeMenu turns rows
' with ItemParent -1 into submenus on the bar and the other rows into commands under their parent.
' Clic stores the item that BarItemClick reports in Cliccato, where the test checks it. Premi,
' Rilascia and Mouse call the bar control's protected mouse handlers at the centre of a link, so
' the window must be shown and its messages pumped first.
Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms
Imports DorleMex.XtraBars

<Collection("Programma")>
Public Class MenuTests
    Private ReadOnly Prg As Programma
    Private Cliccato As BarItem

    Public Sub New(ByVal Prg As Programma)
        Me.Prg = Prg
    End Sub

    ''' <summary>
    ''' The Menu rows of one MenuID become the submenus and commands of the main window's bar, in
    ''' their order and with their captions and states; pressing a submenu opens it, and clicking a
    ''' command in it raises BarItemClick with that command.
    ''' </summary>
    <Fact>
    Public Sub RigheDelMenu_VociDellaBarraEClic()
        ' The rows are inserted out of order, so the captions below prove the bar follows
        ' MenuItemOrder: File (1) comes before Modifica (4), and Configurazione (2) before Uscita
        ' (3). Rows of MenuID 11 fall outside the filter, so Settings is never built.
        Programma.Esegui(Programma.Catalogo, "DELETE FROM Menu", _
                 "INSERT INTO Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 20, -1, 0, 'Menu_Modifica', 'Modifica', 4, 'T', 'F')", _
                 "INSERT INTO Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 10, -1, 0, 'Menu_File', 'File', 1, 'T', 'F')", _
                 "INSERT INTO Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 17, 10, 1, 'Uscita', 'Uscita', 3, 'T', 'T')", _
                 "INSERT INTO Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 11, 10, 1, 'Configurazione', 'Configurazione', 2, 'T', 'F')", _
                 "INSERT INTO Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 21, 20, 1, 'Anagrafica', 'Anagrafica Società', 5, 'F', 'F')", _
                 "INSERT INTO Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (11, 10, -1, 0, 'Menu_File', 'File', 1, 'T', 'F')", _
                 "INSERT INTO Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (11, 11, 10, 1, 'Settings', 'Settings', 2, 'T', 'F')")
        Dim Env As AppEnv = Prg.NuovoAppEnv()

        Dim Finestra As New Form
        Finestra.StartPosition = FormStartPosition.Manual
        Finestra.Bounds = New Rectangle(0, 0, 400, 300)
        Dim Manager As New BarManager
        Dim Dock As New BarDockControl
        Manager.DockControls.Add(Dock)
        Finestra.Controls.Add(Dock)
        Manager.Form = Finestra
        Dim Barra As New Bar(Manager, "MainMenu")

        Dim Tabella As New DTMenu(Env.EnvConnGlobal.Conn, "Menu")
        Tabella.Param(0) = DTMenu.Menu.BILANCIO
        Tabella.WhereString = "MenuID = ?"
        Tabella.OrderFieldsList = "MenuID,MenuItemOrder"
        Tabella.GetTable()
        Dim Menu As New AppMenu(Manager)
        ' The handler is attached before the items exist, so every command created by MakeMenu
        ' raises it.
        AddHandler Menu.BarItemClick, AddressOf Clic
        Menu.MakeMenu(Barra, Tabella.GetDataTable)

        Assert.Equal("File,Modifica", Join(Didascalie(Barra.ItemLinks), ","))
        Dim File As BarSubItem = Menu.GetBarItem("Menu_File")
        Assert.Equal("Configurazione,Uscita", Join(Didascalie(File.ItemLinks), ","))
        ' Uscita has BeginGroup 'T', so a separator comes before it in the File submenu.
        Assert.True(File.ItemLinks(1).BeginGroup)
        Assert.False(Menu.GetBarItem("Anagrafica").Enabled)
        Assert.Null(Menu.GetBarItem("Settings"))

        Try
            Finestra.Show()
            ' Pumping the messages lets the shown bar lay out its links, so each link has the
            ' rectangle that Mouse reads.
            Application.DoEvents()
            ' A press alone opens a submenu, while the command below needs both press and release
            ' before BarItemClick is raised.
            Premi(File.Links(0))
            Application.DoEvents()
            Dim Configurazione As BarItemLink = Menu.GetBarItem("Configurazione").Links(0)
            Assert.True(DirectCast(File.Links(0), BarSubItemLink).Opened)
            Premi(Configurazione)
            Rilascia(Configurazione)
            Application.DoEvents()
            Assert.Same(Menu.GetBarItem("Configurazione"), Cliccato)
        Finally
            ' Closing in Finally keeps a failed assert from leaving the window open.
            Finestra.Close()
        End Try
    End Sub

    ''' <summary>
    ''' ByRef matches the argument of the BarItemClick event.
    ''' </summary>
    Private Sub Clic(ByRef e As ItemClickEventArgs)
        Cliccato = e.Item
    End Sub

    Private Shared Function Didascalie(ByVal Links As BarItemLinks) As String()
        ' With no links the bound is -1, which gives an empty array, so Join returns an empty
        ' string.
        Dim Testi(Links.Count - 1) As String
        For i As Integer = 0 To Links.Count - 1
            Testi(i) = Links(i).Caption
        Next
        Return Testi
    End Function

    ''' <summary>
    ''' A left button press and release in the middle of the link, as the window receives them.
    ''' </summary>
    Private Shared Sub Premi(ByVal Link As BarItemLink)
        Mouse(Link, "OnMouseDown")
    End Sub

    Private Shared Sub Rilascia(ByVal Link As BarItemLink)
        Mouse(Link, "OnMouseUp")
    End Sub

    Private Shared Sub Mouse(ByVal Link As BarItemLink, ByVal Evento As String)
        ' Centre = top-left corner plus half the width and height, using integer division; for
        ' example, a rectangle at (10,0) of size 60x20 gives (40,10).
        Dim Centro As Point = Link.LinkViewInfo.LinkRect.Location + New Size(Link.LinkViewInfo.LinkRect.Width \ 2, Link.LinkViewInfo.LinkRect.Height \ 2)
        ' OnMouseDown and OnMouseUp are protected members of Control, so they are reached by
        ' reflection with NonPublic and invoked on the control that hosts the link, as a single
        ' left click with no wheel movement.
        GetType(Control).GetMethod(Evento, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Link.BarControl, New Object() {New MouseEventArgs(MouseButtons.Left, 1, Centro.X, Centro.Y, 0)})
    End Sub
End Class
