' Lists the adjusted lines of a reclassification's source balance next to the destination account
' each maps to, with descriptions from both sides, for one reclassification head. BilanciTeste is
' picked by Codice equal to BilancioID. Its RiclassificaBilSrc names the balance whose
' BilanciRigheRettificate lines are read, and BilanciRiclassifiche rows under the head's Codice
' map each source Conto/Sottoconto to ContoDest/SottocontoDest. The constructor only prepares the
' command with five positional parameters, and GetDataTable returns the base class's table.
Imports System

Imports AppDb

Namespace AppBase

Public Class CRRiclassifica
    Inherits AppDbTable

    ''' <summary>
    ''' RiclassificaBilSrc is used only to pick source descriptions; the lines themselves come from
    ''' the balance named in the head's own RiclassificaBilSrc column.
    ''' </summary>
    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal RiclassificaBilSrc As Int32, _
                        ByVal BilancioID As Int32, ByVal CodTraduzione As Int32)
        MyBase.New(DataAdapterConn, Name)

        Dim CmdSel As New AppDbCommand(DataAdapterConn.ProviderType)

        CmdSel.Connection = DataAdapterConn
        ' Values follow the markers: RiclassificaBilSrc and CodTraduzione for the source
        ' descriptions, then BilancioID and CodTraduzione for the destination descriptions, then
        ' BilancioID for BilanciTeste.Codice.
        CmdSel.Parameters.Add(New AppDbDataParameter(DataAdapterConn.ProviderType))
        CmdSel.Parameters(0).ParameterName = "@param0"
        CmdSel.Parameters(0).Value = RiclassificaBilSrc
        CmdSel.Parameters.Add(New AppDbDataParameter(DataAdapterConn.ProviderType))
        CmdSel.Parameters(1).ParameterName = "@param1"
        CmdSel.Parameters(1).Value = CodTraduzione
        CmdSel.Parameters.Add(New AppDbDataParameter(DataAdapterConn.ProviderType))
        CmdSel.Parameters(2).ParameterName = "@param2"
        CmdSel.Parameters(2).Value = BilancioID
        CmdSel.Parameters.Add(New AppDbDataParameter(DataAdapterConn.ProviderType))
        CmdSel.Parameters(3).ParameterName = "@param3"
        CmdSel.Parameters(3).Value = CodTraduzione
        CmdSel.Parameters.Add(New AppDbDataParameter(DataAdapterConn.ProviderType))
        CmdSel.Parameters(4).ParameterName = "@param4"
        CmdSel.Parameters(4).Value = BilancioID

        ' Source descriptions are found only when RiclassificaBilSrc equals the head's own
        ' RiclassificaBilSrc, because the join also matches on the lines' BilancioID. Both
        ' description subqueries read translation code CodTraduzione. Lines with no
        ' BilanciRiclassifiche row still appear, with null ContoDest and SottocontoDest. A line is
        ' kept only if both Importo and ImportoSD are nonzero and not null. '000' rows are left out.
        CmdSel.CommandText = "SELECT BilanciTeste.CodRiclassifica, BilanciTeste.RiclassificaBilSrc, " & _
                    "BilanciRigheRettificate.Conto, BilanciRigheRettificate.Sottoconto, BilanciTraduzioni.Descrizione, " & _
                    "BilanciRigheRettificate.Importo, BilanciRigheRettificate.ImportoSD, BilanciTeste.Codice, " & _
                    "BilanciRiclassifiche.ContoDest, BilanciRiclassifiche.SottocontoDest, BilanciTradusioniDest.Descrizione AS DescrizioneDest " & _
                    "FROM (SELECT BilancioID, Conto, SottoConto, CodTraduzione, Descrizione FROM BilanciTraduzioni WHERE BilancioID = ? AND CodTraduzione = ?) AS BilanciTraduzioni RIGHT OUTER JOIN " & _
                    "BilanciTeste INNER JOIN " & _
                    "BilanciRigheRettificate ON BilanciTeste.RiclassificaBilSrc = BilanciRigheRettificate.BilancioID ON " & _
                    "BilanciTraduzioni.BilancioID = BilanciRigheRettificate.BilancioID AND " & _
                    "BilanciTraduzioni.Conto = BilanciRigheRettificate.Conto AND " & _
                    "BilanciTraduzioni.SottoConto = BilanciRigheRettificate.Sottoconto LEFT OUTER JOIN " & _
                    "(SELECT BilancioID, Conto, SottoConto, CodTraduzione, Descrizione FROM BilanciTraduzioni WHERE BilancioID = ? AND CodTraduzione = ?) AS BilanciTradusioniDest RIGHT OUTER JOIN " & _
                    "BilanciRiclassifiche ON BilanciTradusioniDest.Conto = BilanciRiclassifiche.ContoDest AND " & _
                    "BilanciTradusioniDest.SottoConto = BilanciRiclassifiche.SottocontoDest AND " & _
                    "BilanciTradusioniDest.BilancioID = BilanciRiclassifiche.Codice ON BilanciTeste.Codice = " & _
                    "BilanciRiclassifiche.Codice AND BilanciRigheRettificate.Conto = BilanciRiclassifiche.ContoSrc AND BilanciRigheRettificate.Sottoconto = BilanciRiclassifiche.SottoContoSrc " & _
                    "WHERE (BilanciTeste.Codice = ?) AND (BilanciRigheRettificate.Importo <> 0) AND (BilanciRigheRettificate.ImportoSD <> 0) AND " & _
                        "(BilanciRigheRettificate.Sottoconto <> '000') " & _
                    "ORDER BY BilanciTeste.RiclassificaBilSrc, BilanciRigheRettificate.Conto, BilanciRigheRettificate.Sottoconto"

        ' A source line mapped to several destinations appears once per destination. Destination
        ' descriptions come from BilancioID's translations, because the join ties
        ' BilanciTradusioniDest.BilancioID to BilanciRiclassifiche.Codice, which the WHERE fixes
        ' to BilancioID. The command is stored here, not executed.
        Me.GetIntDataAdapter.SelectCommand = CmdSel
    End Sub


    ''' <summary>
    ''' Re-exposes the base class's FromString value unchanged.
    ''' </summary>
    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

    ''' <summary>
    ''' Returns the base class's table; its select command is set only in the constructor.
    ''' </summary>
    Public Function GetDataTable() As DataTable
        Return MyBase.GetIntDataTable()
    End Function

End Class
End Namespace
