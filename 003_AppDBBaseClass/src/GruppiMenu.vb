' Points the base table wrapper at GruppiMenu with the composite key CodApp, GruppoID; Utenti
' keeps an instance of it to look up a group's MenuID.
Imports AppDb
Public Class GruppiMenu
    Inherits AppDb.AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "GruppiMenu"
        KeyFieldsList = "CodApp,GruppoID"

    End Sub
    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property
End Class
