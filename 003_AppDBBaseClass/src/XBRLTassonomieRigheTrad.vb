' Points the AppDbLGTable base at XBRLTassonomieRigheTrad keyed on Codice, TassonomiaID,
' CodTraduzione and ID, and exposes its FROM clause and internal DataTable read-only.
Imports AppDb

Public Class XBRLTassonomieRigheTrad
    Inherits AppDbLGTable

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "XBRLTassonomieRigheTrad"
        KeyFieldsList = "Codice,TassonomiaID,CodTraduzione,ID"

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
