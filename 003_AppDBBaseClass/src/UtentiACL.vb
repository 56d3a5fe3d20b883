' Points the base wrapper at Utenti_ACL keyed on CodApp and UserId; Utenti reuses one instance for
' GetGroupID and GetArea, and GetTableSchema just forwards to the base implementation.
Imports AppDb
Public Class UtentiACL
    Inherits AppDb.AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "Utenti_ACL"
        KeyFieldsList = "CodApp,UserId"

    End Sub
    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property
    Public Function GetDataTable() As DataTable
        GetDataTable = MyBase.GetIntDataTable()
    End Function
    Public Sub GetTableSchema()
        MyBase.GetTableSchema()
    End Sub
End Class
