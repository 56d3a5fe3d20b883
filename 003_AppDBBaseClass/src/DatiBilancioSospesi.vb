' Maps the DatiBilancioSospesi rows, keyed by definition, account, external company and reference.
' Apart from setting the source and the key, it adds only a read-only view of the source string.
Option Explicit On 

Imports System.Data.OleDb
Imports System.Data.Odbc
Imports AppDb

Public Class DatiBilancioSospesi
    Inherits AppDbTable



    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)

        MyBase.FromString = "DatiBilancioSospesi"
        KeyFieldsList = "CodDefinizione,CodConto,SocietaExt,Riferimento"

    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

End Class
