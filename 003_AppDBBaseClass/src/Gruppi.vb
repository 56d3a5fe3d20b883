' Points the base table wrapper at Gruppi with the composite key CodApp, GruppoID, and exposes its
' FROM clause and the base class's internal DataTable read-only.
Imports AppDb
Public Class Gruppi
    Inherits AppDb.AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "Gruppi"
        KeyFieldsList = "CodApp,GruppoID"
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
