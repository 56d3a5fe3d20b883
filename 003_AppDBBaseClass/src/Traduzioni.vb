' Wraps the Traduzioni table keyed by Codice, exposing its table name and the base class's
' in-memory DataTable so callers can bind or edit the loaded rows directly.
Imports System
Imports System.Data
Imports AppDb

Public Class Traduzioni : Inherits AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)

        MyBase.New(DataAdapterConn, Name)


        MyBase.FromString = "Traduzioni"
        MyBase.KeyFieldsList = "Codice"

    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

    Public Function GetDataTable() As DataTable
        Return Me.GetIntDataTable()
    End Function


End Class
