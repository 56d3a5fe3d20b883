' Lists the source-data rows (DatiBilancio) of one balance whose Trascodifica mapping points at a
' Conto/SottoConto that has no BilanciRighe row in that balance. The constructor only prepares the
' select command, and GetDataTable returns the base class's table.
Imports System

Imports AppDb

Namespace AppBase

Public Class CRDatiBilancioContiEliminati
    Inherits AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal BilancioID As Int32)
        MyBase.New(DataAdapterConn, Name)

        Dim CmdSel As New AppDbCommand(DataAdapterConn.ProviderType)

        CmdSel.Connection = DataAdapterConn
        CmdSel.Parameters.Add(New AppDbDataParameter(DataAdapterConn.ProviderType))
        CmdSel.Parameters(0).ParameterName = "@param0"
        ' The single marker is Trascodifica.CodiceBilancio.
        CmdSel.Parameters(0).Value = BilancioID

        ' A DatiBilancio row counts only when its definition is linked to the same balance as the
        ' mapping. The LEFT join with the IS NULL test keeps just the mappings with no matching
        ' BilanciRighe row. Amounts are not summed, so each DatiBilancio row gives its own result
        ' row.
        CmdSel.CommandText = "SELECT Trascodifica.ContoDatiBil, Trascodifica.Conto, Trascodifica.SottoConto, " & _
                                "DatiBilancio.Descrizione, DatiBilancio.Importo, BilanciRighe.BilancioID " & _
                                "FROM Trascodifica INNER JOIN " & _
                                "BilanciDatiBilancio INNER JOIN " & _
                                "DatiBilancio ON BilanciDatiBilancio.DatiBilancioID = DatiBilancio.CodDefinizione ON " & _
                                "Trascodifica.ContoDatiBil = DatiBilancio.CodConto AND " & _
                                "Trascodifica.CodiceBilancio = BilanciDatiBilancio.BilancioID LEFT OUTER JOIN " & _
                                "BilanciRighe ON Trascodifica.Conto = BilanciRighe.Conto AND " & _
                                "Trascodifica.SottoConto = BilanciRighe.Sottoconto AND " & _
                                "Trascodifica.CodiceBilancio = BilanciRighe.BilancioID " & _
                                "WHERE (Trascodifica.CodiceBilancio = ?) AND BilanciRighe.BilancioID Is NULL"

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
