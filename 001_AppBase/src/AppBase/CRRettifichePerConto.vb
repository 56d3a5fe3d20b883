' Lists the adjustment lines of a balance, except Tipo 100 and 101, with the description of their
' Conto at the '000' level under a translation code and the company from CodAziendaDa. The
' constructor only prepares the command, and GetDataTable returns the base class's table.
Imports System

Imports AppDb

Namespace AppBase

Public Class CRRettifichePerConto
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

        ' BilanciTraduzioni is joined on balance and Conto only, then limited to SottoConto '000'.
        ' Every line, whatever its Sottoconto, takes its Conto's '000' description, and lines
        ' whose Conto has no '000' row under the code are dropped. No Abilita filter applies, and
        ' null Tipo fails the <> tests. Since SottoConto is always '000', the ORDER BY sorts by
        ' Conto only, and the order within a Conto is left to the database.
        CmdSel.CommandText = "SELECT RettificheTeste.Numero, RettificheTeste.Descrizione, " & _
                    "RettificheRighe.Conto, RettificheRighe.Sottoconto, " & _
                    "BilanciTraduzioni.Descrizione AS DescConto, " & _
                    "RettificheRighe.Dare, RettificheRighe.Avere, Aziende.CodAzienda " & _
                    "FROM RettificheRighe INNER JOIN " & _
                    " RettificheTeste ON RettificheRighe.Numero = RettificheTeste.Numero AND RettificheRighe.BilancioID = RettificheTeste.BilancioID INNER JOIN " & _
                    "BilanciTraduzioni ON RettificheRighe.BilancioID = BilanciTraduzioni.BilancioID AND RettificheRighe.Conto = BilanciTraduzioni.Conto " & _
                    "LEFT OUTER JOIN Aziende ON RettificheRighe.CodAziendaDa = Aziende.Codice " & _
                    "WHERE (RettificheTeste.BilancioID = ?) AND (RettificheTeste.Tipo <> 100) AND" & _
                    " (RettificheTeste.Tipo <> 101) AND (BilanciTraduzioni.CodTraduzione = ?) AND (BilanciTraduzioni.SottoConto = '000') " & _
                    "ORDER BY BilanciTraduzioni.Conto, BilanciTraduzioni.SottoConto"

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
