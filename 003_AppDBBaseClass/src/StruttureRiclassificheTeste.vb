''' <summary>
''' Reclassification headers: each maps a source structure onto a destination structure; its
''' account pairs are in StruttureRiclassifiche under the same Codice.
''' </summary>
Public Class StruttureRiclassificheTeste
    Inherits AppDb.AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "StruttureRiclassificheTeste"
        MyBase.KeyFieldsList = "Codice"
        MyBase.FieldsNameList = "Codice,Descrizione,StrutturaSrc,StrutturaDest,UsaSecondaDivisa"
    End Sub

    Public Function GetDataTable() As DataTable
        Return MyBase.GetIntDataTable()
    End Function

End Class
