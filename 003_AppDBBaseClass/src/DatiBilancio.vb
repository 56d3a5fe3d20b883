''' <summary>
''' Trial balance rows imported for a definition: one row per CodDefinizione and CodInterno with
''' the external account code, its description and amount.
''' </summary>
Public Class DatiBilancio
    Inherits AppDb.AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "DatiBilancio"
        MyBase.KeyFieldsList = "CodDefinizione,CodInterno"
        MyBase.FieldsNameList = "CodDefinizione,CodInterno,CodConto,Descrizione,Importo,SocietaExt"
    End Sub

    Public Function GetDataTable() As DataTable
        Return MyBase.GetIntDataTable()
    End Function

    Public Sub GetTableSchema()
        MyBase.GetTableSchema()
    End Sub

End Class
