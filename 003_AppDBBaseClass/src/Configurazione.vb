' Loads the Configurazione row for one application. The constructor fixes the filter, so CodiceApp
' 3 gives "CodApp = 3". Every read on this instance then returns only that code's rows.
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports AppDb

Public Class Configurazione
    Inherits AppDbTable




    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal CodiceApp As Integer)
        MyBase.New(DataAdapterConn, Name)

        MyBase.FromString = "Configurazione"
        KeyFieldsList = "CodApp"

        WhereString = "CodApp = " & CodiceApp.ToString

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
