' Maps ParametriTerziPartContiDiffCons through the shared base with a six-column key from
' CodHolding to Sottoconto, turns default-value loading on, and returns the in-memory table as is.
Imports AppDb

Public Class ParametriTerziPartContiDiffCons
    Inherits AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)

        MyBase.New(DataAdapterConn, Name)

        ' Imposta parametri specifici della classe
        FromString = "ParametriTerziPartContiDiffCons"
        KeyFieldsList = "CodHolding,CodPeriodo,CodAzienda,CodAzPartecipata,Conto,Sottoconto"
        LoadDefaultValue = True
    End Sub

    Public Function GetDataTable() As DataTable

        Return Me.GetIntDataTable()

    End Function

End Class
