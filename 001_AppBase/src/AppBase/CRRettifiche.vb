' Picks one of four queries over the adjustment heads (RettificheTeste) and lines
' (RettificheRighe) of a balance. Each line gets its account description under a translation code
' and a company code from Aziende. RettificheIntercompany chooses between heads of Tipo 100 or 101
' and all other heads, and Abilita chooses between heads marked 'T' and all heads. All four texts
' share the same two markers in the same order, so both parameters are set once before the choice.
' The constructor only prepares the command, and GetDataTable returns the base class's table,
' whose columns depend on the flags.
Imports System

Imports AppDb

Namespace AppBase

Public Class CRRettifiche
    Inherits AppDbTable

    ''' <summary>
    ''' The column set varies: with Abilita false, the lines' CodAziendaDa and CodAziendaA follow
    ''' Codice, and with RettificheIntercompany false, RettificheTeste.Note is added last. Code
    ''' reading the table by position must allow for both.
    ''' </summary>
    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal BilancioID As Int32, ByVal CodTraduzione As Int32, _
                   ByVal Abilita As Boolean, ByVal RettificheIntercompany As Boolean)
        MyBase.New(DataAdapterConn, Name)

        Dim CmdSel As New AppDbCommand(DataAdapterConn.ProviderType)

        CmdSel.Connection = DataAdapterConn
        ' In every variant the first marker is RettificheTeste.BilancioID and the second is
        ' BilanciTraduzioni.CodTraduzione.
        CmdSel.Parameters.Add(New AppDbDataParameter(DataAdapterConn.ProviderType))
        CmdSel.Parameters(0).ParameterName = "@param0"
        CmdSel.Parameters(0).Value = BilancioID
        CmdSel.Parameters.Add(New AppDbDataParameter(DataAdapterConn.ProviderType))
        CmdSel.Parameters(1).ParameterName = "@param1"
        CmdSel.Parameters(1).Value = CodTraduzione

        ' Intercompany variants look up the company through the line's CodAziendaA, while the
        ' others use CodAziendaDa. CodAzienda therefore refers to a different side of the line
        ' depending on this flag.
        If RettificheIntercompany Then
            If Abilita Then
                ' A line is kept only when BilanciTraduzioni has a row for its balance, Conto and
                ' Sottoconto under the code. The Aziende join is outer, so a line without a
                ' matching company still appears, with null CodAzienda. Heads with null Tipo pass
                ' neither the 100/101 test here nor the <> tests below, so they appear in no
                ' variant.
                CmdSel.CommandText = "SELECT RettificheTeste.Numero, RettificheRighe.Codice, RettificheTeste.Descrizione, " & _
                            "BilanciTraduzioni.Conto, BilanciTraduzioni.SottoConto, BilanciTraduzioni.Descrizione AS DescConto, " & _
                            "RettificheRighe.Dare, RettificheRighe.Avere, RettificheTeste.EffettoSuPNTotale, RettificheTeste.EffettoSuUTotale, " & _
                            "RettificheTeste.EffettoSuPN, RettificheTeste.EffettoSuU, Aziende.CodAzienda " & _
                            "FROM RettificheRighe INNER JOIN " & _
                            " RettificheTeste ON RettificheRighe.Numero = RettificheTeste.Numero AND RettificheRighe.BilancioID = RettificheTeste.BilancioID INNER JOIN " & _
                            "BilanciTraduzioni ON RettificheRighe.BilancioID = BilanciTraduzioni.BilancioID AND RettificheRighe.Conto = BilanciTraduzioni.Conto AND RettificheRighe.Sottoconto = BilanciTraduzioni.SottoConto " & _
                            "LEFT OUTER JOIN Aziende ON RettificheRighe.CodAziendaA = Aziende.Codice " & _
                            "WHERE RettificheTeste.BilancioID = ? AND RettificheTeste.Abilita = 'T' AND " & _
                            "BilanciTraduzioni.CodTraduzione = ? AND (RettificheTeste.Tipo = 100 OR RettificheTeste.Tipo = 101) " & _
                            "ORDER BY RettificheTeste.Numero, RettificheRighe.Codice"
            Else
                ' With no Abilita filter, heads with any Abilita value are included.
                CmdSel.CommandText = "SELECT RettificheTeste.Numero, RettificheRighe.Codice, RettificheRighe.CodAziendaDa, RettificheRighe.CodAziendaA, RettificheTeste.Descrizione, " & _
                            "BilanciTraduzioni.Conto, BilanciTraduzioni.SottoConto, BilanciTraduzioni.Descrizione AS DescConto, " & _
                            "RettificheRighe.Dare, RettificheRighe.Avere, RettificheTeste.EffettoSuPNTotale, RettificheTeste.EffettoSuUTotale, " & _
                            "RettificheTeste.EffettoSuPN, RettificheTeste.EffettoSuU, Aziende.CodAzienda " & _
                            "FROM RettificheRighe INNER JOIN " & _
                            " RettificheTeste ON RettificheRighe.Numero = RettificheTeste.Numero AND RettificheRighe.BilancioID = RettificheTeste.BilancioID INNER JOIN " & _
                            "BilanciTraduzioni ON RettificheRighe.BilancioID = BilanciTraduzioni.BilancioID AND RettificheRighe.Conto = BilanciTraduzioni.Conto AND RettificheRighe.Sottoconto = BilanciTraduzioni.SottoConto " & _
                            "LEFT OUTER JOIN Aziende ON RettificheRighe.CodAziendaA = Aziende.Codice " & _
                            "WHERE RettificheTeste.BilancioID = ? AND " & _
                            "BilanciTraduzioni.CodTraduzione = ? AND (RettificheTeste.Tipo = 100 OR RettificheTeste.Tipo = 101) " & _
                            "ORDER BY RettificheTeste.Numero, RettificheRighe.Codice"
            End If
        Else
            If Abilita Then
                ' Ordering by Numero then Codice keeps each adjustment's lines together in every
                ' variant.
                CmdSel.CommandText = "SELECT RettificheTeste.Numero, RettificheRighe.Codice, RettificheTeste.Descrizione, " & _
                            "BilanciTraduzioni.Conto, BilanciTraduzioni.SottoConto, BilanciTraduzioni.Descrizione AS DescConto, " & _
                            "RettificheRighe.Dare, RettificheRighe.Avere, RettificheTeste.EffettoSuPNTotale, RettificheTeste.EffettoSuUTotale, " & _
                            "RettificheTeste.EffettoSuPN, RettificheTeste.EffettoSuU, Aziende.CodAzienda, RettificheTeste.Note " & _
                            "FROM RettificheRighe INNER JOIN " & _
                            " RettificheTeste ON RettificheRighe.Numero = RettificheTeste.Numero AND RettificheRighe.BilancioID = RettificheTeste.BilancioID INNER JOIN " & _
                            "BilanciTraduzioni ON RettificheRighe.BilancioID = BilanciTraduzioni.BilancioID AND RettificheRighe.Conto = BilanciTraduzioni.Conto AND RettificheRighe.Sottoconto = BilanciTraduzioni.SottoConto " & _
                            "LEFT OUTER JOIN Aziende ON RettificheRighe.CodAziendaDa = Aziende.Codice " & _
                            "WHERE RettificheTeste.BilancioID = ? AND RettificheTeste.Abilita = 'T' AND " & _
                            "BilanciTraduzioni.CodTraduzione = ? AND RettificheTeste.Tipo <> 100 AND RettificheTeste.Tipo <> 101 " & _
                            "ORDER BY RettificheTeste.Numero, RettificheRighe.Codice"
            Else
                CmdSel.CommandText = "SELECT RettificheTeste.Numero, RettificheRighe.Codice, RettificheRighe.CodAziendaDa, RettificheRighe.CodAziendaA, RettificheTeste.Descrizione, " & _
                            "BilanciTraduzioni.Conto, BilanciTraduzioni.SottoConto, BilanciTraduzioni.Descrizione AS DescConto, " & _
                            "RettificheRighe.Dare, RettificheRighe.Avere, RettificheTeste.EffettoSuPNTotale, RettificheTeste.EffettoSuUTotale, " & _
                            "RettificheTeste.EffettoSuPN, RettificheTeste.EffettoSuU, Aziende.CodAzienda, RettificheTeste.Note " & _
                            "FROM RettificheRighe INNER JOIN " & _
                            " RettificheTeste ON RettificheRighe.Numero = RettificheTeste.Numero AND RettificheRighe.BilancioID = RettificheTeste.BilancioID INNER JOIN " & _
                            "BilanciTraduzioni ON RettificheRighe.BilancioID = BilanciTraduzioni.BilancioID AND RettificheRighe.Conto = BilanciTraduzioni.Conto AND RettificheRighe.Sottoconto = BilanciTraduzioni.SottoConto " & _
                            "LEFT OUTER JOIN Aziende ON RettificheRighe.CodAziendaDa = Aziende.Codice " & _
                            "WHERE RettificheTeste.BilancioID = ? AND " & _
                            "BilanciTraduzioni.CodTraduzione = ? AND RettificheTeste.Tipo <> 100 AND RettificheTeste.Tipo <> 101 " & _
                            "ORDER BY RettificheTeste.Numero, RettificheRighe.Codice"
            End If
        End If

        ' Stores whichever of the four texts was chosen; the same two parameters serve all of
        ' them.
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
