Imports System.Text.RegularExpressions
Imports DorleMex.XtraBars

<Collection("Archivi")>
Public Class PrimiDatiTests
    Private ReadOnly Db As Archivi

    Public Sub New(ByVal Db As Archivi)
        Me.Db = Db
    End Sub

    ''' <summary>
    ''' The administrator of the base archives logs in to either program as an administrator
    ''' with the area of the whole group and the program's own menu.
    ''' </summary>
    <Fact>
    Public Sub Amministratore_AccedeAEntrambiIProgrammi()
        For Each Programma As Integer() In New Integer()() {New Integer() {EnvCodApp.APP_BILANCIO, DTMenu.Menu.BILANCIO}, _
                                                            New Integer() {EnvCodApp.APP_RENDICONTO, DTMenu.Menu.RENDICONTO}}
            Dim Login As New EnvLogin
            Login.UserName = "admin"
            Login.Password = "admin"
            Login.GetLogin(Db.Globale, Programma(0))
            Assert.Equal(1, Login.LoginState)
            Assert.Equal(UserGroup.Administrators, Login.UserGroup)
            Assert.True(Login.UserArea)
            Assert.Equal(Programma(1), Login.UserMenu)
        Next
    End Sub

    ''' <summary>
    ''' The Menu rows of each program, Italian and English (MenuID + 10), build a bar that holds
    ''' every command its main window dispatches by name, and no command it does not.
    ''' </summary>
    <Fact>
    Public Sub MenuDelDatabase_HannoOgniComandoDelProgramma()
        Dim Mancanti As New ArrayList
        For Each MenuID As Integer In New Integer() {DTMenu.Menu.BILANCIO, DTMenu.Menu.BILANCIO + 10, DTMenu.Menu.RENDICONTO, DTMenu.Menu.RENDICONTO + 10}
            Dim Comandi() As String = Dispatch(IIf(MenuID Mod 10 = DTMenu.Menu.BILANCIO, "AppMainNota.vb", "AppMainRend.vb"))
            Dim Tabella As New DTMenu(Db.Globale, "Menu")
            Tabella.Param(0) = MenuID
            Tabella.WhereString = "MenuID = ?"
            Tabella.OrderFieldsList = "MenuID,MenuItemOrder"
            Tabella.GetTable()
            Mancanti.AddRange(Confronta("Menu " & MenuID, Tabella.GetDataTable, Comandi, Comandi))
        Next
        Assert.True(Mancanti.Count = 0, Join(Mancanti.ToArray, vbLf))
    End Sub

    ''' <summary>
    ''' The menus of a first run (BaseBarItems.xml of each program, tables Menu and Menu_EN) build
    ''' a bar with the commands that work without a database and the items the main window
    ''' reaches by name, and only commands that it dispatches.
    ''' </summary>
    <Fact>
    Public Sub MenuDelPrimoAvvio_HannoIComandiSenzaDatabase()
        Dim Mancanti As New ArrayList
        For Each Cartella As String In New String() {"Bilancio", "Rendiconto"}
            Dim Sorgente As String = IIf(Cartella = "Bilancio", "AppMainNota.vb", "AppMainRend.vb")
            Dim Richiesti As New ArrayList(New String() {"Configurazione", "Informazioni", "Uscita"})
            For Each Nome As Match In Regex.Matches(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Sorgente)), "GetBarItem\(""(\w+)""\)")
                Richiesti.Add(Nome.Groups(1).Value)
            Next
            Dim Menu As New DataSet
            Menu.ReadXml(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Cartella, "BaseBarItems.xml"))
            For Each Tabella As String In New String() {"Menu", "Menu_EN"}
                Mancanti.AddRange(Confronta(Cartella & " " & Tabella, Menu.Tables(Tabella), Richiesti.ToArray(GetType(String)), Dispatch(Sorgente)))
            Next
        Next
        Assert.True(Mancanti.Count = 0, Join(Mancanti.ToArray, vbLf))
    End Sub

    ''' <summary>
    ''' The names that the main window's BarItemClick handler dispatches (its Case lines).
    ''' </summary>
    Private Shared Function Dispatch(ByVal Sorgente As String) As String()
        Dim Testo As String = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Sorgente))
        Dim Inizio As Integer = Testo.IndexOf("Select Case e.Item.Name")
        Dim Nomi As New ArrayList
        For Each Nome As Match In Regex.Matches(Testo.Substring(Inizio, Testo.IndexOf("End Select", Inizio) - Inizio), "Case ""(\w+)""")
            Nomi.Add(Nome.Groups(1).Value)
        Next
        Return Nomi.ToArray(GetType(String))
    End Function

    ''' <summary>
    ''' Builds the bar from the rows as the main window does and lists what is wrong: a required
    ''' name that GetBarItem does not find, a command that the window does not dispatch.
    ''' </summary>
    Private Shared Function Confronta(ByVal Menu As String, ByVal Righe As DataTable, ByVal Richiesti() As String, ByVal Comandi() As String) As ArrayList
        Dim Errori As New ArrayList
        Dim Manager As New BarManager
        Dim Costruttore As New AppMenu(Manager)
        Costruttore.MakeMenu(New Bar(Manager, "MainMenu"), Righe)
        For Each Nome As String In Richiesti
            If Costruttore.GetBarItem(Nome) Is Nothing Then Errori.Add(Menu & ": manca " & Nome)
        Next
        For Each Riga As DataRow In Righe.Select("ItemType <> 0")
            If Array.IndexOf(Comandi, Riga("Name")) < 0 Then Errori.Add(Menu & ": " & Riga("Name").ToString & " non è un comando")
        Next
        Return Errori
    End Function
End Class
