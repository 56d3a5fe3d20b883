' Maps PercPossesso through the shared base with a four-column key from CodHolding to
' CodAzPosseduta, loads default values, and returns the in-memory table.
Imports AppDb

Public Class PercPossesso
    Inherits AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)

        MyBase.New(DataAdapterConn, Name)

        ' Imposta parametri specifici della classe
        FromString = "PercPossesso"
        KeyFieldsList = "CodHolding,CodPeriodo,CodAzienda,CodAzPosseduta"
        LoadDefaultValue = True
    End Sub

    Public Function GetDataTable() As DataTable

        Return Me.GetIntDataTable()

    End Function

End Class
