' Lists every adjustment line of a balance, whatever its Tipo or Abilita, with its account
' description under a translation code, ordered by account and then adjustment number. The
' constructor only prepares the command, and GetDataTable returns the base class's table.
Imports System

Imports AppDb

Namespace AppBase

Public Class CRRettificheBT
    Inherits AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal BilancioID As Int32, ByVal CodTraduzione As Int32)
        MyBase.New(DataAdapterConn, Name)

        Dim CmdSel As New AppDbCommand(DataAdapterConn.ProviderType)

        CmdSel.Connection = DataAdapterConn
        CmdSel.Parameters.Add(New AppDbDataParameter(DataAdapterConn.ProviderType))
        CmdSel.Parameters(0).ParameterName = "@param0"
        CmdSel.Parameters(0).Value = BilancioID
        CmdSel.Parameters.Add(New AppDbDataParameter(DataAdapterConn.ProviderType))
        CmdSel.Parameters(1).ParameterName = "@param1"
        CmdSel.Parameters(1).Value = CodTraduzione

        ' Columns are aliased to the names CRBilancioTrascodifica returns (DescBil, and CodConto
        ' holding the adjustment Numero), so code reading those names works on either table. The
        ' WHERE test on BilanciTraduzioni.CodTraduzione rejects the nulls of unmatched rows, so
        ' lines whose account has no description under the code are dropped despite the outer
        ' join.
        CmdSel.CommandText = "SELECT RettificheRighe.Conto, RettificheRighe.Sottoconto, " & _
                    "BilanciTraduzioni.Descrizione AS DescBil, " & _
                    "RettificheTeste.Numero AS CodConto, RettificheTeste.Descrizione, RettificheRighe.Dare, RettificheRighe.Avere " & _
                    "FROM RettificheTeste INNER JOIN " & _
                    "RettificheRighe ON RettificheTeste.BilancioID = RettificheRighe.BilancioID AND " & _
                    "RettificheTeste.Numero = RettificheRighe.Numero LEFT OUTER JOIN " & _
                    "BilanciTraduzioni ON RettificheRighe.BilancioID = BilanciTraduzioni.BilancioID AND " & _
                    "RettificheRighe.Conto = BilanciTraduzioni.Conto AND " & _
                    "RettificheRighe.Sottoconto = BilanciTraduzioni.SottoConto " & _
                    "WHERE (RettificheTeste.BilancioID = ?) AND (BilanciTraduzioni.CodTraduzione = ?) " & _
                    "ORDER BY RettificheRighe.Conto, RettificheRighe.Sottoconto, RettificheTeste.Numero"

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
