' Maps the BilanciTraduzioniTemp table. Its key is account, sub-account and translation code, with
' no balance column in it.
Option Explicit On 

Imports System.Data.OleDb
Imports System.Data.Odbc
Imports AppDb

Public Class BilanciTraduzioniTemp
    Inherits AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)

        MyBase.FromString = "BilanciTraduzioniTemp"
        KeyFieldsList = "Conto,Sottoconto,CodTraduzione"
        ' Sorts by translation code first, so the rows of one translation stay together, and then
        ' by account and sub-account.
        OrderFieldsList = "CodTraduzione,Conto,Sottoconto"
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
