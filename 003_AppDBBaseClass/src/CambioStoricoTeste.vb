' Maps the CambioStoricoTeste headers, keyed by Codice. GetCodice finds the header for a company,
' a balance structure and a currency pair. It does this by loading the rows that match and reading
' Codice from the current row.
Option Explicit On 

Imports System.Data.OleDb
Imports System.Data.Odbc
Imports AppDb

Public Class CambioStoricoTeste
    Inherits AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)

        MyBase.FromString = "CambioStoricoTeste"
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

    Public Overloads Sub GetTableSchema()
        MyBase.GetTableSchema()
    End Sub

    ''' <summary>
    ''' Returns -1 when no header matches. With several matches, the value comes from whichever row
    ''' is current after GetTable. The filter stays set afterwards, so later reads on this instance
    ''' use it too.
    ''' </summary>
    Public Function GetCodice(ByVal AziendaID As Integer, ByVal StrutturaBilancioID As Integer, ByVal CodPrimaDivisa As String, ByVal CodSecondaDivisa As String) As Integer
        WhereString = "AziendaID = ? AND StrutturaBilancioID = ? AND PrimaDivisaID = ? AND SecondaDivisaID = ?"
        Param(0) = AziendaID
        Param(1) = StrutturaBilancioID
        Param(2) = CodPrimaDivisa
        Param(3) = CodSecondaDivisa

        GetTable()
        If NoMoreRows Then
            Return -1
        Else
            Return CInt(Item("Codice"))
        End If
    End Function

End Class
