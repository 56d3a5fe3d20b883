' Wraps Tracciati_Righe_Parametri, the parameters of layout field rows, identified by Codice,
' Sequenza and NomeCampoInt. New rows get TabellaGlobale "T" by default, and Tracciati loads it
' filtered by code, or by code and sequence.
Imports System
Imports System.Data
Imports AppDb


Public Class TracciatoParametri : Inherits AppDbLGTable

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)

        MyBase.New(DataAdapterConn, Name)

        MyBase.FromString = "Tracciati_Righe_Parametri"
        MyBase.KeyFieldsList = "Codice,Sequenza,NomeCampoInt"
        MyBase.LoadDefaultValue = True

        'Setto la tabella globale che legge sempre i dati comuni a tutto il gruppo
        MyBase.DefaultValues("TabellaGlobale") = "T"

    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

    Public Overrides Function Validating()
    End Function

    Public Function GetDataTable() As DataTable
        Return Me.GetIntDataTable()
    End Function

End Class
