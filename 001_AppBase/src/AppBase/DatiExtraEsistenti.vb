' Reads the DatiExtra codes linked to one bilancio through BilanciDatiExtra. Call
' LeggiDatiBilancio first, because GetDataTable only returns whatever that read left in the shared
' internal table.
Namespace AppBase
Public Class DatiExtraEsistenti
    Inherits AppDb.AppDbTable
    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        Me.FromString = "DatiExtra DE INNER JOIN BilanciDatiExtra BDE ON DE.CodDefinizione=BDE.DatiExtraID"
        Me.FieldsNameList = "CodDefinizione,CodInterno,Codice"
    End Sub
    Public Sub LeggiDatiBilancio(ByVal CodiceBilancio As Integer)
        ' Reset empties the table, so no rows from an earlier bilancio mix with the new read.
        MyBase.GetIntDataTable.Reset()
        MyBase.ParameterType = AppDb.AppDbTable.ParameterTypeAvaiable.PositionalParameters
        MyBase.WhereString = "BilancioID=?"
        MyBase.param(0) = CodiceBilancio
        MyBase.GetTable()
    End Sub
    Public Function GetDataTable() As DataTable
        GetDataTable = MyBase.GetIntDataTable
    End Function
End Class

End Namespace
