''' <summary>
''' Extra data imported for a definition (DefinizioneDatiExt): one row per CodDefinizione and
''' CodInterno, holding either a numeric Valore or a Testo.
''' </summary>
Public Class DatiExtra
    Inherits AppDb.AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "DatiExtra"
        MyBase.KeyFieldsList = "CodDefinizione,CodInterno"
        MyBase.FieldsNameList = "CodDefinizione,CodInterno,Codice,Descrizione,Valore,Testo"
    End Sub

    Public Function GetDataTable() As DataTable
        Return MyBase.GetIntDataTable()
    End Function

End Class
