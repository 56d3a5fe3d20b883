' Points the AppDbLGTable base at XBRLTassonomieRighe keyed on Codice and TassonomiaID.
' RefreshUpdateCmd clears the adapter's update parameters before rebuilding the DB_UPDATE
' statement, so the rebuilt parameters are not appended to the old ones.
Imports AppDb
Public Class XBRLTassonomieRighe
    Inherits AppDbLGTable

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "XBRLTassonomieRighe"
        KeyFieldsList = "Codice,TassonomiaID"

    End Sub
    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property
    Public Function GetDataTable() As DataTable
        GetDataTable = MyBase.GetIntDataTable
    End Function
    Public Sub RefreshUpdateCmd()
        GetIntDataAdapter.UpdateCommand.Parameters.Clear()
        Me.BuildSQlStr(AppDbTable.AvaiableOperationType.DB_UPDATE)
    End Sub

End Class
