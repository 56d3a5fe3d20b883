' Wraps the Utenti user table and answers login and permission lookups. GetUserID filters this
' table by credentials, GetGroupID and GetArea query Utenti_ACL through a private UtentiACL, and
' GetMenuID queries GruppiMenu through a private GruppiMenu. Each lookup overwrites the helper's
' WhereString and Param slots before calling GetTable, so a helper never keeps the previous call's
' filter.
Imports AppDb
Public Class Utenti
    Inherits AppDb.AppDbTable

    Private prvUtentiACL As UtentiACL
    Private prvGruppiMenu As GruppiMenu
    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "Utenti"
        KeyFieldsList = "UserID"
        prvUtentiACL = New UtentiACL(DataAdapterConn, "Utenti_ACL")
        prvGruppiMenu = New GruppiMenu(DataAdapterConn, "GruppiMenu")
        ' Turns on default values, seeding EntitaLocale with "T" for the base class to apply.
        LoadDefaultValue = True
        DefaultValues("EntitaLocale") = "T"

    End Sub


    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property
    Public Sub GetTableSchema()
        MyBase.GetTableSchema()
    End Sub
    Public Function GetUserID(ByVal UserName As String, ByVal Password As String) As Integer
        ' Params are bound by position, so slot 0 must be UserName and slot 1 Password; NoMoreRows
        ' after the load means no match and gives -1, otherwise the current row's UserID is
        ' returned.
        MyBase.WhereString = "UserName=? AND Password=?"
        Param(0) = UserName
        Param(1) = Password
        MyBase.GetTable()
        If MyBase.NoMoreRows Then
            Return -1
        Else
            Return Item("UserID")
        End If
    End Function
    Public Function GetGroupID(ByVal UserId As String, ByVal CodApp As String) As Integer
        ' Slot order follows the placeholders: CodApp first, then UserId; a missing ACL row gives
        ' -1.
        prvUtentiACL.WhereString = "CodApp=? AND UserId=?"
        prvUtentiACL.Param(0) = CodApp
        prvUtentiACL.Param(1) = UserId
        prvUtentiACL.GetTable()
        If prvUtentiACL.NoMoreRows Then
            Return -1
        Else
            Return prvUtentiACL.Item("GruppoID")
        End If
    End Function

    Public Function GetArea(ByVal UserId As String, ByVal CodApp As String) As Boolean
        prvUtentiACL.WhereString = "CodApp=? AND UserId=?"
        prvUtentiACL.Param(0) = CodApp
        prvUtentiACL.Param(1) = UserId
        prvUtentiACL.GetTable()
        If prvUtentiACL.NoMoreRows Then
            Return False
        Else
            ' A missing ACL row or a null Area gives False, and only Area equal to "T" gives True;
            ' for example "F" gives False.
            If IsDBNull(prvUtentiACL.Item("Area")) Then Return False
            Return IIf(prvUtentiACL.Item("Area") = "T", True, False)
        End If
    End Function
    Public Function GetMenuID(ByVal GroupId As String, ByVal CodApp As String) As Integer
        ' Returns -1 when the group has no GruppiMenu row for that application.
        prvGruppiMenu.WhereString = "CodApp=? AND GruppoId=?"
        prvGruppiMenu.Param(0) = CodApp
        prvGruppiMenu.Param(1) = GroupId
        prvGruppiMenu.GetTable()
        If prvGruppiMenu.NoMoreRows Then
            Return -1
        Else
            Return prvGruppiMenu.Item("MenuID")
        End If
    End Function
    Public Function GetDataTable() As DataTable
        GetDataTable = GetIntDataTable()
    End Function

End Class
