' Binds the TabelleCelleTassonomieNI table, keyed by Codice, PosRiga and PosCol, to the
' AppDbLGTable base, and exposes its source name and the DataTable from GetIntDataTable.
Imports AppDb
Imports System.Data.Odbc
Imports System.Data.OleDb
Public Class TabelleCelleTassonomieNI
    Inherits AppDb.AppDbLGTable

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)

        MyBase.FromString = "TabelleCelleTassonomieNI"
        KeyFieldsList = "Codice,PosRiga,PosCol"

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
