' Points the AppDbLGTable base at XBRLTassonomieRigheForm with the key Codice,
' TassonomiaIDRisultato, TassonomiaID, and exposes its FROM clause and internal DataTable
' read-only.
Imports AppDb
Public Class XBRLTassonomieRigheForm
    Inherits AppDbLGTable

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "XBRLTassonomieRigheForm"
        KeyFieldsList = "Codice,TassonomiaIDRisultato,TassonomiaID"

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
