''' <summary>
''' Aggregation rules of an aggregated balance: each source company balance that flows into
''' BilancioID, with its weight (Fattore) and an optional account filter.
''' </summary>
Public Class RegoleAggregazione
    Inherits AppDb.AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "RegoleAggregazione"
        MyBase.KeyFieldsList = "BilancioID,CodAzienda,CodBilancio"
        MyBase.FieldsNameList = "BilancioID,CodAzienda,CodBilancio,TipoFiltro,Filtro,Fattore"
    End Sub

    Public Function GetDataTable() As DataTable
        Return MyBase.GetIntDataTable()
    End Function

    ''' <summary>
    ''' Filter on the source balance of one rule, for the rows of that balance. The account filter
    ''' (TipoFiltro, Filtro) is not applied, as DettaglioAggregato.VerificaConto keeps every row.
    ''' </summary>
    Public Shared Function SetFilter(ByVal Regola As DataRow) As String
        Return "BilancioID=" & CInt(Regola.Item("CodBilancio")).ToString
    End Function

End Class
