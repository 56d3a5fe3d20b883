Imports System
Imports System.Data
Imports AppDb


''' <summary>
''' Statement types keyed by Codice. With LoadDefaultValue on, each new row gets TabellaGlobale
''' "T" unless it is set otherwise.
''' </summary>
Public Class TipoBilancio : Inherits AppDbLGTable

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)

        MyBase.New(DataAdapterConn, Name)

        MyBase.FromString = "TipoBilancio"
        MyBase.KeyFieldsList = "Codice"
        MyBase.LoadDefaultValue = True

        'Setto la tabella globale che legge sempre i dati comuni a tutto il gruppo
        MyBase.DefaultValues("TabellaGlobale") = "T"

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
