' Points the base wrapper at UtentiAziende keyed on the pair UserID, AziendaID, and exposes its
' FROM clause, its internal DataTable and the base GetTableSchema.
Imports AppDb
Public Class UtentiAziende
    Inherits AppDb.AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "UtentiAziende"
        KeyFieldsList = "UserID,AziendaID"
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
