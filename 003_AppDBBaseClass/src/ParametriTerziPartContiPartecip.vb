' Maps ParametriTerziPartContiPartecip through the shared base with a seven-column key from
' CodHolding to Sottoconto, turns default-value loading on, and returns the in-memory table as is.
Imports AppDb

Public Class ParametriTerziPartContiPartecip
    Inherits AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)

        MyBase.New(DataAdapterConn, Name)

        ' Imposta parametri specifici della classe
        FromString = "ParametriTerziPartContiPartecip"
        KeyFieldsList = "CodHolding,CodPeriodo,CodAzienda,CodAzPartecipata,CodAzProprietaria,Conto,Sottoconto"
        LoadDefaultValue = True
    End Sub

    Public Function GetDataTable() As DataTable

        Return Me.GetIntDataTable()

    End Function

End Class
