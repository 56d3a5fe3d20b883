' Wraps the AttributiValori table with a three-column key; with default loading on, Descrizione
' starts as an empty string, and GetDataTable exposes the loaded rows.
Imports AppDb

Public Class AttributiValori
    Inherits appdbtable

    Public Sub New(ByRef DataAdapterConn As AppDBConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        FromString = "AttributiValori"
        KeyFieldsList = "CodiceAttributo,Codice,Descrizione"
        LoadDefaultValue = True
        DefaultValues("Descrizione") = ""
    End Sub

    Public Function GetDataTable() As DataTable
        Return MyBase.GetIntDataTable
    End Function

End Class
