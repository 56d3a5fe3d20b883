' Builds the export query for one balance: each of its rows, with the description in one
' translation and the adjusted amounts where they exist, sorted by account and sub-account. The
' constructor sets this query as the select command of the base adapter, and GetDataTable returns
' the table the base builds from it.
Imports AppObject
Imports AppDb

Namespace AppBase
Public Class EsportaBilancio
    Inherits AppDb.AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, BilancioID As Integer, CodTraduzione As Integer)
        MyBase.New(DataAdapterConn, Name)
        Dim SelectCommand As AppDbCommand = New AppDbCommand(DataAdapterConn.ProviderType)
        SelectCommand.Connection = DataAdapterConn
        SelectCommand.Parameters.Add(New AppDbDataParameter(DataAdapterConn.ProviderType))
        ' The parameters bind by position to the "?" markers, so CodTraduzione (in the translation
        ' join) must come first and BilancioID second.
        SelectCommand.Parameters(0).ParameterName = "@param0"
        SelectCommand.Parameters(0).Value = CodTraduzione

        SelectCommand.Parameters.Add(New AppDbDataParameter(DataAdapterConn.ProviderType))
        SelectCommand.Parameters(1).ParameterName = "@param1"
        SelectCommand.Parameters(1).Value = BilancioID
        ' Both joins are LEFT joins, and the translation code sits in the ON clause instead of
        ' WHERE, so balance rows with no translation or no adjustment still appear. In those rows
        ' Descrizione, ImportoRett or ImportoSDRett come back as DBNull.
        SelectCommand.CommandText = "SELECT BilanciRighe.ContoEsterno AS ContoEsterno,BilanciRighe.Conto AS Conto,BilanciRighe.Sottoconto AS Sottoconto,BilanciTraduzioni.Descrizione AS Descrizione,BilanciRighe.Importo AS Importo,BilanciRighe.ImportoSD AS ImportoSD,BRR.Importo AS ImportoRett,BRR.ImportoSD AS ImportoSDRett FROM (BilanciRighe LEFT OUTER JOIN BilanciTraduzioni ON BilanciRighe.BilancioID = BilanciTraduzioni.BilancioID AND BilanciRighe.Conto = BilanciTraduzioni.Conto AND BilanciRighe.Sottoconto = BilanciTraduzioni.SottoConto AND BilanciTraduzioni.CodTraduzione = ?) LEFT OUTER JOIN BilanciRigheRettificate BRR ON BilanciRighe.BilancioID = BRR.BilancioID AND BilanciRighe.Conto = BRR.Conto AND BilanciRighe.Sottoconto = BRR.SottoConto WHERE BilanciRighe.BilancioID = ? ORDER BY BilanciRighe.Conto, BilanciRighe.Sottoconto"
        Me.GetIntDataAdapter.SelectCommand = SelectCommand
    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

    Public Function GetDataTable() As DataTable
        Return MyBase.GetIntDataTable()
    End Function

End Class
End Namespace
