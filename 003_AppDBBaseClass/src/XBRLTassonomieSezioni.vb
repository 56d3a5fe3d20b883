' Points the AppDbLGTable base at XBRLTassonomieSezioni, limiting the read fields to SezioneID,
' Ordine and Descrizione with SezioneID as key, and exposes its FROM clause and DataTable.
Imports AppDb
Public Class XBRLTassonomieSezioni
    Inherits AppDbLGTable

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "XBRLTassonomieSezioni"
        FieldsNameList = "SezioneID,Ordine,Descrizione"
        KeyFieldsList = "SezioneID"

    End Sub
    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property
    Public Function GetDataTable() As DataTable
        GetDataTable = MyBase.GetIntDataTable
    End Function
End Class
