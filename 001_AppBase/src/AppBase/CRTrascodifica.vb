' Returns the Trascodifica mappings of one balance beside the summed source-data amount of the
' account each maps from, with the mapping's CapoConto, Segno and Regola columns. The constructor
' only prepares the command, and GetDataTable returns the base class's table.
Imports System

Imports AppDb

Namespace AppBase

Public Class CRTrascodifica
    Inherits AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal BilancioID As Int32)
        MyBase.New(DataAdapterConn, Name)

        Dim CmdSel As New AppDbCommand(DataAdapterConn.ProviderType)

        CmdSel.Connection = DataAdapterConn
        CmdSel.Parameters.Add(New AppDbDataParameter(DataAdapterConn.ProviderType))
        CmdSel.Parameters(0).ParameterName = "@param0"
        CmdSel.Parameters(0).Value = BilancioID
        CmdSel.Parameters.Add(New AppDbDataParameter(DataAdapterConn.ProviderType))
        CmdSel.Parameters(1).ParameterName = "@param1"
        CmdSel.Parameters(1).Value = BilancioID

        ' Both markers take BilancioID, first for BilanciDatiBilancio.BilancioID and then for
        ' Trascodifica.CodiceBilancio. The inner join drops mappings whose ContoDatiBil has no
        ' data in the balance, and an account summed under two descriptions yields two rows per
        ' mapping. With no ORDER BY, row order is up to the database.
        CmdSel.CommandText = "SELECT DB.CodConto, DB.Descrizione, Trascodifica.Conto, Trascodifica.SottoConto, DB.Importo, Trascodifica.CapoConto, Trascodifica.Segno, Trascodifica.Regola " & _
                                "FROM Trascodifica INNER JOIN " & _
                                "(SELECT DatiBilancio.CodConto, DatiBilancio.Descrizione, " & _
                                "SUM(DatiBilancio.Importo) AS Importo " & _
                                "FROM DatiBilancio INNER JOIN " & _
                                "BilanciDatiBilancio ON DatiBilancio.CodDefinizione = BilanciDatiBilancio.DatiBilancioID " & _
                                "WHERE (BilanciDatiBilancio.BilancioID = ?) " & _
                                "GROUP BY DatiBilancio.CodConto, DatiBilancio.Descrizione) DB " & _
                                "ON Trascodifica.ContoDatiBil = DB.CodConto " & _
                            "WHERE (Trascodifica.CodiceBilancio = ?)"

        Me.GetIntDataAdapter.SelectCommand = CmdSel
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
