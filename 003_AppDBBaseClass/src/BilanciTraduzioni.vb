' Maps the BilanciTraduzioni table, keyed by balance, account, sub-account and translation code,
' and returns its loaded rows through GetDataTable.
Option Explicit On 

Imports System.Data.OleDb
Imports System.Data.Odbc
Imports AppDb

Public Class BilanciTraduzioni
    Inherits AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)

        MyBase.FromString = "BilanciTraduzioni"
        KeyFieldsList = "BilancioID,Conto,Sottoconto,CodTraduzione"

    End Sub

    ''' <summary>
    ''' Makes the base source string visible to callers as read-only, so it cannot be changed from
    ''' outside.
    ''' </summary>
    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

    Public Function GetDataTable() As DataTable
        Return GetIntDataTable()
    End Function

End Class
