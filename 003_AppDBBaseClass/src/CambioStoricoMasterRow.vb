' Maps CambioStoricoMasterRow, where the key gives one row per account and sub-account under a
' Codice. It exposes the loaded rows and the base schema load.
Option Explicit On 

Imports System.Data.OleDb
Imports System.Data.Odbc
Imports AppDb

Public Class CambioStoricoMasterRow
    Inherits AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)

        MyBase.FromString = "CambioStoricoMasterRow"
        KeyFieldsList = "Codice,Conto,Sottoconto"

    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

    Public Function GetDataTable() As DataTable
        Return GetIntDataTable()
    End Function

    ''' <summary>
    ''' Public wrapper with the same name as the base GetTableSchema, so code outside the class can
    ''' load the schema.
    ''' </summary>
    Public Overloads Sub GetTableSchema()
        MyBase.GetTableSchema()
    End Sub

End Class
