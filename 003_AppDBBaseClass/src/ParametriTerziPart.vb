' Maps ParametriTerziPart through the shared base with a four-column key from CodHolding to
' CodAzienda, loads default values, and returns the in-memory table as is.
Imports AppDb

Public Class ParametriTerziPart
    Inherits AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)

        MyBase.New(DataAdapterConn, Name)

        ' Imposta parametri specifici della classe
        FromString = "ParametriTerziPart"
        KeyFieldsList = "CodHolding,CodPeriodo,CodCapoArea,CodAzienda"
        LoadDefaultValue = True
    End Sub

    Public Function GetDataTable() As DataTable

        Return Me.GetIntDataTable()

    End Function

End Class
