' Maps the CambioVariabili definitions, keyed by Codice. With default loading on, new rows start
' with operator "*" and TabellaGlobale "T". GetDataTable returns the rows loaded so far.
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports AppDb
Public Class CambioVariabili
    Inherits AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)

        MyBase.FromString = "CambioVariabili"
        KeyFieldsList = "Codice"
        LoadDefaultValue = True
        DefaultValues("Operatore") = "*"
        DefaultValues("TabellaGlobale") = "T"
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
