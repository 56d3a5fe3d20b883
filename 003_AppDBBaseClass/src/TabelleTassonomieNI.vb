' Binds the TabelleTassonomieNI table, keyed by Codice alone, to the AppDbLGTable base, and
' exposes its source name and the DataTable from GetIntDataTable.
Imports AppDb
Imports System.Data.Odbc
Imports System.Data.OleDb
Public Class TabelleTassonomieNI
    Inherits AppDb.AppDbLGTable

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)

        MyBase.FromString = "TabelleTassonomieNI"
        KeyFieldsList = "Codice"

    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

    Public Function GetDataTable() As DataTable
        Return GetIntDataTable()
    End Function

End Class
