' Maps ParametriTerziPartContiEsclusi through the shared base with a six-column key from
' CodHolding to Sottoconto, loads default values, and returns the in-memory table as is.
Imports AppDb

Public Class ParametriTerziPartContiEsclusi
    Inherits AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)

        MyBase.New(DataAdapterConn, Name)

        ' Imposta parametri specifici della classe
        FromString = "ParametriTerziPartContiEsclusi"
        KeyFieldsList = "CodHolding,CodPeriodo,CodCapoArea,CodAzienda,Conto,Sottoconto"
        LoadDefaultValue = True
    End Sub

    Public Function GetDataTable() As DataTable

        Return Me.GetIntDataTable()

    End Function

End Class
