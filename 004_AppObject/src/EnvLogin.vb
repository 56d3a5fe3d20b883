' Holds the credentials set through UserName and Password and, once GetLogin has run, the user
' number, group, menu and area access that the Utenti table returns for one application. GetLogin
' needs both credentials set first. Until it runs, LoginState stays at EnvLoginState.AppClose and
' the menu and group stay at -1.
Imports AppDB, AppDBBaseClass

Public Class EnvLogin
    Private prvLoginState As Integer
    Private prvUserName As String
    Private prvPassword As String
    Private prvUserMenu As Integer
    Private prvUserGroup As Integer
    Private prvUserArea As Boolean

    Private prvUser As Utenti

    Public Sub New()
        ' Starts in the same state that a rejected login leaves, so callers can test LoginState
        ' before any login has been tried.
        prvLoginState = EnvLoginState.AppClose
        prvUserMenu = -1
        prvUserGroup = -1
        prvUserArea = False
    End Sub

    ' Accediamo all'ultimo stato di login
    Public ReadOnly Property LoginState() As Integer
        Get
            Return prvLoginState
        End Get
    End Property

    Public ReadOnly Property UserMenu() As Integer
        Get
            Return prvUserMenu
        End Get
    End Property

    Public ReadOnly Property UserGroup() As UserGroup
        Get
            Return prvUserGroup
        End Get
    End Property

    Public ReadOnly Property UserArea() As Boolean
        Get
            Return prvUserArea
        End Get
    End Property

    Public Property UserName() As String
        Get
            Return prvUserName
        End Get
        Set(ByVal Value As String)
            prvUserName = Value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return prvPassword
        End Get
        Set(ByVal Value As String)
            prvPassword = Value
        End Set
    End Property

    ' restituisce la variabile prvLoginState con il numero dell'utente
    ' nel caso di errore prvLoginState resta uguale a -1
    Public Sub GetLogin(ByRef Conn As AppDbConnection, ByRef CodApp As Integer)
        prvUser = New Utenti(Conn, "Utenti")

        ' The user number from the lookup becomes the login state. A result equal to AppClose
        ' takes the branch that clears the menu, group and area.
        prvLoginState = prvUser.GetUserID(prvUserName, prvPassword)

        If prvLoginState = EnvLoginState.AppClose Then
            prvUserMenu = -1
            prvUserGroup = -1
            prvUserArea = False
        Else
            prvUserArea = prvUser.GetArea(prvLoginState, CodApp)
            prvUserGroup = prvUser.GetGroupID(prvLoginState, CodApp)

            ' Group -1 means the user has no group for this application, so no menu is looked up
            ' and UserMenu stays -1. EnvMenu.GetMenu turns that value into its fixed minimal menu.
            If prvUserGroup = -1 Then
                prvUserMenu = -1
            Else
                prvUserMenu = prvUser.GetMenuID(prvUserGroup, CodApp)
            End If
        End If
    End Sub

End Class
