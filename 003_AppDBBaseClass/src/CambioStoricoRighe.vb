' Maps CambioStoricoRighe. Its four-part key gives each account and sub-account under a Codice one
' row per period.
Option Explicit On 

Imports System.Data.OleDb
Imports System.Data.Odbc
Imports AppDb

Public Class CambioStoricoRighe
    Inherits AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)

        MyBase.FromString = "CambioStoricoRighe"
        KeyFieldsList = "Codice,Conto,Sottoconto,PeriodoID"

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
    ''' Public entry point to the base GetTableSchema, so callers can load the schema before working
    ''' with rows.
    ''' </summary>
    Public Overloads Sub GetTableSchema()
        MyBase.GetTableSchema()
    End Sub

End Class
