Namespace AppBase
    ''' <summary>
    ''' The imported balance data (DatiBilancio) of all the data sets linked to one balance
    ''' (BilanciDatiBilancio): account CodConto, description, amount and external company.
    ''' </summary>
    Public Class DEDatiBilancio
        Inherits AppDb.AppDbTable

        Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal CodiceBilancio As Integer)
            MyBase.New(DataAdapterConn, Name)
            MyBase.FromString = "DatiBilancio DB INNER JOIN BilanciDatiBilancio BDB ON (DB.CodDefinizione=BDB.DatiBilancioID)"
            MyBase.FieldsNameList = "DB.CodDefinizione AS CodDefinizione,DB.CodInterno AS CodInterno,DB.CodConto AS CodConto,DB.Descrizione AS Descrizione,DB.Importo AS Importo,DB.SocietaExt AS SocietaExt"
            MyBase.KeyFieldsList = "CodDefinizione,CodInterno"
            MyBase.WhereString = "BDB.BilancioID=?"
            MyBase.OrderFieldsList = "DB.CodConto"
            MyBase.Param(0) = CodiceBilancio
        End Sub

        Public Function GetDataTable() As DataTable
            Return MyBase.GetIntDataTable
        End Function

    End Class
End Namespace
