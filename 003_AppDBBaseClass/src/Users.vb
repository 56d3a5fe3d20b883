' Points the base wrapper at the Utenti table keyed on UserID, the same table and key Utenti uses,
' but without its ACL and menu helpers, lookups or default values.
Imports AppDb
Public Class Users
    Inherits AppDb.AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "Utenti"
        KeyFieldsList = "UserID"
    End Sub
    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property
    Public Function GetDataTable() As DataTable
        GetDataTable = MyBase.GetIntDataTable
    End Function
End Class
