' Maps the external data definitions, keyed by Codice, and exposes to callers its adapter, its
' loaded table and its schema load.
Option Explicit On 

Imports System.Data.OleDb
Imports System.Data.Odbc
Imports AppDb

Public Class DefinizioneDatiExt
    Inherits AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)

        MyBase.FromString = "DefinizioneDatiExt"
        KeyFieldsList = "Codice"

    End Sub

    ''' <summary>
    ''' Setting a new source also resets the key to Codice, so a derived class that changes the
    ''' source keeps the same key.
    ''' </summary>
    Protected Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
        Set(ByVal Value As String)
            MyBase.FromString = Value
            KeyFieldsList = "Codice"
        End Set
    End Property

    ''' <summary>
    ''' Fixed limit of 5 decimal places, reported to callers. Nothing in this class checks values
    ''' against it.
    ''' </summary>
    Public ReadOnly Property MaxDecimalPositionAllowed() As Integer
        Get
            Return 5
        End Get
    End Property

    Public Function GetDataAdapter() As AppDbDataAdapter
        Return GetIntDataAdapter()
    End Function

    Public Function GetDataTable() As DataTable
        Return GetIntDataTable()
    End Function

    Public Overloads Sub GetTableSchema()
        MyBase.GetTableSchema()
    End Sub


End Class
