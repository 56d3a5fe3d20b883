' For one balance and one translation code, lists each translation account row (Conto, SottoConto)
' beside the summed source-data amounts that Trascodifica maps onto it, for report use. The
' constructors only prepare the adapter's select command with positional parameters and never
' execute it, and GetDataTable returns the base class's table. The second constructor starts from
' the first one's query and may swap in a filtered text. When that text has six markers, it also
' adds two parameters. Every variant returns the same columns, including constant zero Dare and
' Avere columns.
Imports System

Imports AppDb

Namespace AppBase

Public Class CRBilancioTrascodifica
    Inherits AppDbTable

    ''' <summary>
    ''' Unfiltered variant: every BilanciTraduzioni row of the balance and code appears at least
    ''' once. A row with no mapping carries null CodConto, Descrizione and Importo, and a row mapped
    ''' from several source accounts appears once per account.
    ''' </summary>
    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal BilancioID As Int32, ByVal CodTraduzione As Int32)
        MyBase.New(DataAdapterConn, Name)

        Dim CmdSel As New AppDbCommand(DataAdapterConn.ProviderType)

        CmdSel.Connection = DataAdapterConn
        ' The names never appear in the SQL, which uses ? markers, so values are matched to
        ' markers by position. The Add order must follow the text: the balance for
        ' BilanciDatiBilancio, the balance for Trascodifica.CodiceBilancio, the translation code,
        ' then the balance for BilanciTraduzioni.
        CmdSel.Parameters.Add(New AppDbDataParameter(DataAdapterConn.ProviderType))
        CmdSel.Parameters(0).ParameterName = "@param0"
        CmdSel.Parameters(0).Value = BilancioID
        CmdSel.Parameters.Add(New AppDbDataParameter(DataAdapterConn.ProviderType))
        CmdSel.Parameters(1).ParameterName = "@param1"
        CmdSel.Parameters(1).Value = BilancioID
        CmdSel.Parameters.Add(New AppDbDataParameter(DataAdapterConn.ProviderType))
        CmdSel.Parameters(2).ParameterName = "@param2"
        CmdSel.Parameters(2).Value = CodTraduzione
        CmdSel.Parameters.Add(New AppDbDataParameter(DataAdapterConn.ProviderType))
        CmdSel.Parameters(3).ParameterName = "@param3"
        CmdSel.Parameters(3).Value = BilancioID

        ' DB sums DatiBilancio.Importo per (CodConto, Descrizione) over every definition linked to
        ' the balance. For example, two rows of one account with 100 and -30 and the same
        ' description give one row of 70, while the same account under two descriptions gives two
        ' rows. TDB then maps each sum to a target Conto/SottoConto through the balance's
        ' Trascodifica rows.
        CmdSel.CommandText = "SELECT BilanciTraduzioni.Conto, BilanciTraduzioni.SottoConto, BilanciTraduzioni.Descrizione AS DescBil, " & _
                    "TDB.CodConto, 0 AS Dare, 0 AS Avere, TDB.Descrizione, TDB.Importo " & _
                    "FROM BilanciTraduzioni LEFT OUTER JOIN " & _
                    "(SELECT DB.CodConto, DB.Descrizione, DB.Importo, Trascodifica.Conto, " & _
                    "Trascodifica.SottoConto " & _
                    "FROM Trascodifica INNER JOIN " & _
                    "(SELECT DatiBilancio.CodConto, DatiBilancio.Descrizione, " & _
                    "SUM(DatiBilancio.Importo) AS Importo " & _
                    "FROM DatiBilancio INNER JOIN " & _
                    "BilanciDatiBilancio ON DatiBilancio.CodDefinizione = BilanciDatiBilancio.DatiBilancioID " & _
                    "WHERE (BilanciDatiBilancio.BilancioID = ?) " & _
                    "GROUP BY DatiBilancio.CodConto, DatiBilancio.Descrizione) DB " & _
                    "ON Trascodifica.ContoDatiBil = DB.CodConto " & _
                    "WHERE (Trascodifica.CodiceBilancio = ?)) TDB " & _
                    "ON BilanciTraduzioni.Conto = TDB.Conto AND BilanciTraduzioni.SottoConto = TDB.SottoConto " & _
                    "WHERE (BilanciTraduzioni.CodTraduzione = ?) " & _
                    "AND (BilanciTraduzioni.BilancioID = ?) " & _
                    "ORDER BY BilanciTraduzioni.Conto, BilanciTraduzioni.SottoConto"

        ' Stores the prepared command on the base class's adapter; nothing here executes it.
        Me.GetIntDataAdapter.SelectCommand = CmdSel
    End Sub

    ''' <summary>
    ''' Takes the same balance and code as the first constructor. With both flags false, the result
    ''' is exactly the first constructor's; otherwise each flag combination picks its own text.
    ''' </summary>
    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal BilancioID As Int32, ByVal CodTraduzione As Int32, _
                    ByVal EscludiSottocontiNonCollegati As Boolean, ByVal EscludiSottocontiCollegatiAZero As Boolean)
        MyBase.New(DataAdapterConn, Name)

        Dim CmdSel As New AppDbCommand(DataAdapterConn.ProviderType)

        CmdSel.Connection = DataAdapterConn
        ' These four parameters and the default text match the first constructor, so when both
        ' flags are false nothing else is changed.
        CmdSel.Parameters.Add(New AppDbDataParameter(DataAdapterConn.ProviderType))
        CmdSel.Parameters(0).ParameterName = "@param0"
        CmdSel.Parameters(0).Value = BilancioID
        CmdSel.Parameters.Add(New AppDbDataParameter(DataAdapterConn.ProviderType))
        CmdSel.Parameters(1).ParameterName = "@param1"
        CmdSel.Parameters(1).Value = BilancioID
        CmdSel.Parameters.Add(New AppDbDataParameter(DataAdapterConn.ProviderType))
        CmdSel.Parameters(2).ParameterName = "@param2"
        CmdSel.Parameters(2).Value = CodTraduzione
        CmdSel.Parameters.Add(New AppDbDataParameter(DataAdapterConn.ProviderType))
        CmdSel.Parameters(3).ParameterName = "@param3"
        CmdSel.Parameters(3).Value = BilancioID

        CmdSel.CommandText = "SELECT BilanciTraduzioni.Conto, BilanciTraduzioni.SottoConto, BilanciTraduzioni.Descrizione AS DescBil, " & _
                    "TDB.CodConto, 0 AS Dare, 0 AS Avere, TDB.Descrizione, TDB.Importo " & _
                    "FROM BilanciTraduzioni LEFT OUTER JOIN " & _
                    "(SELECT DB.CodConto, DB.Descrizione, DB.Importo, Trascodifica.Conto, " & _
                    "Trascodifica.SottoConto " & _
                    "FROM Trascodifica INNER JOIN " & _
                    "(SELECT DatiBilancio.CodConto, DatiBilancio.Descrizione, " & _
                    "SUM(DatiBilancio.Importo) AS Importo " & _
                    "FROM DatiBilancio INNER JOIN " & _
                    "BilanciDatiBilancio ON DatiBilancio.CodDefinizione = BilanciDatiBilancio.DatiBilancioID " & _
                    "WHERE (BilanciDatiBilancio.BilancioID = ?) " & _
                    "GROUP BY DatiBilancio.CodConto, DatiBilancio.Descrizione) DB " & _
                    "ON Trascodifica.ContoDatiBil = DB.CodConto " & _
                    "WHERE (Trascodifica.CodiceBilancio = ?)) TDB " & _
                    "ON BilanciTraduzioni.Conto = TDB.Conto AND BilanciTraduzioni.SottoConto = TDB.SottoConto " & _
                    "WHERE (BilanciTraduzioni.CodTraduzione = ?) " & _
                    "AND (BilanciTraduzioni.BilancioID = ?) " & _
                    "ORDER BY BilanciTraduzioni.Conto, BilanciTraduzioni.SottoConto"

        ' VB's And evaluates both Booleans. This branch takes the case where both are true, so in
        ' the Else branch at most one flag is set and its two If blocks never both run.
        If EscludiSottocontiNonCollegati And EscludiSottocontiCollegatiAZero Then
            ' The OR condition repeats the code and balance tests on each side, which needs two
            ' more markers: parameters 4 and 5 supply CodTraduzione and BilancioID in that order.
            CmdSel.Parameters.Add(New AppDbDataParameter(DataAdapterConn.ProviderType))
            CmdSel.Parameters(4).ParameterName = "@param4"
            CmdSel.Parameters(4).Value = CodTraduzione
            CmdSel.Parameters.Add(New AppDbDataParameter(DataAdapterConn.ProviderType))
            CmdSel.Parameters(5).ParameterName = "@param5"
            CmdSel.Parameters(5).Value = BilancioID

            ' Zero sums are dropped inside TDB before the join, so a row linked only to zero
            ' totals gets nulls. The outer WHERE, where AND binds tighter than OR, keeps '000'
            ' rows unconditionally and other rows only when a nonzero sum reached them. For
            ' example, SottoConto '010' linked to one account summing 0 is removed, while a '000'
            ' row in that state stays with null amounts.
            CmdSel.CommandText = "SELECT BilanciTraduzioni.Conto, BilanciTraduzioni.SottoConto, BilanciTraduzioni.Descrizione AS DescBil, " & _
                        "TDB.CodConto, 0 AS Dare, 0 AS Avere, TDB.Descrizione, TDB.Importo " & _
                        "FROM BilanciTraduzioni LEFT OUTER JOIN " & _
                        "(SELECT DB.CodConto, DB.Descrizione, DB.Importo, Trascodifica.Conto, " & _
                            "Trascodifica.SottoConto " & _
                            "FROM Trascodifica INNER JOIN " & _
                            "(SELECT DatiBilancio.CodConto, DatiBilancio.Descrizione, " & _
                                "SUM(DatiBilancio.Importo) AS Importo " & _
                                "FROM DatiBilancio INNER JOIN " & _
                                "BilanciDatiBilancio ON DatiBilancio.CodDefinizione = BilanciDatiBilancio.DatiBilancioID " & _
                                "WHERE (BilanciDatiBilancio.BilancioID = ?) " & _
                                "GROUP BY DatiBilancio.CodConto, DatiBilancio.Descrizione) DB " & _
                                "ON Trascodifica.ContoDatiBil = DB.CodConto " & _
                                "WHERE (Trascodifica.CodiceBilancio = ?) AND (DB.Importo <> 0)) TDB " & _
                        "ON BilanciTraduzioni.Conto = TDB.Conto AND BilanciTraduzioni.SottoConto = TDB.SottoConto " & _
                        "WHERE (BilanciTraduzioni.CodTraduzione = ?) " & _
                        "AND (BilanciTraduzioni.BilancioID = ?) AND (BilanciTraduzioni.SottoConto = '000') OR (BilanciTraduzioni.CodTraduzione = ?) " & _
                        "AND (BilanciTraduzioni.BilancioID = ?) AND (NOT (TDB.CodConto IS NULL)) " & _
                        "ORDER BY BilanciTraduzioni.Conto, BilanciTraduzioni.SottoConto"
        Else
            ' Keeps '000' rows plus any row reached by at least one mapped sum, zero or not, so
            ' only unmapped sub-accounts disappear. It has the same six markers as the combined
            ' case, hence the same two extra parameters.
            If EscludiSottocontiNonCollegati Then
                CmdSel.Parameters.Add(New AppDbDataParameter(DataAdapterConn.ProviderType))
                CmdSel.Parameters(4).ParameterName = "@param4"
                CmdSel.Parameters(4).Value = CodTraduzione
                CmdSel.Parameters.Add(New AppDbDataParameter(DataAdapterConn.ProviderType))
                CmdSel.Parameters(5).ParameterName = "@param5"
                CmdSel.Parameters(5).Value = BilancioID

                CmdSel.CommandText = "SELECT BilanciTraduzioni.Conto, BilanciTraduzioni.SottoConto, BilanciTraduzioni.Descrizione AS DescBil, " & _
                            "TDB.CodConto, 0 AS Dare, 0 AS Avere, TDB.Descrizione, TDB.Importo " & _
                            "FROM BilanciTraduzioni LEFT OUTER JOIN " & _
                            "(SELECT DB.CodConto, DB.Descrizione, DB.Importo, Trascodifica.Conto, " & _
                                "Trascodifica.SottoConto " & _
                                "FROM Trascodifica INNER JOIN " & _
                                "(SELECT DatiBilancio.CodConto, DatiBilancio.Descrizione, " & _
                                    "SUM(DatiBilancio.Importo) AS Importo " & _
                                    "FROM DatiBilancio INNER JOIN " & _
                                    "BilanciDatiBilancio ON DatiBilancio.CodDefinizione = BilanciDatiBilancio.DatiBilancioID " & _
                                    "WHERE (BilanciDatiBilancio.BilancioID = ?) " & _
                                    "GROUP BY DatiBilancio.CodConto, DatiBilancio.Descrizione) DB " & _
                                    "ON Trascodifica.ContoDatiBil = DB.CodConto " & _
                                    "WHERE (Trascodifica.CodiceBilancio = ?)) TDB " & _
                            "ON BilanciTraduzioni.Conto = TDB.Conto AND BilanciTraduzioni.SottoConto = TDB.SottoConto " & _
                            "WHERE ((BilanciTraduzioni.CodTraduzione = ?) " & _
                            "AND (BilanciTraduzioni.BilancioID = ?) " & _
                            "AND (BilanciTraduzioni.SottoConto = '000')) OR ((BilanciTraduzioni.CodTraduzione = ?) " & _
                            "AND (BilanciTraduzioni.BilancioID = ?) AND (NOT (TDB.CodConto IS NULL))) " & _
                            "ORDER BY BilanciTraduzioni.Conto, BilanciTraduzioni.SottoConto"
            End If
            ' Only the text changes: this variant has the original four markers, so the parameter
            ' count must stay at four. Zero sums are removed inside TDB, but the outer LEFT join
            ' still keeps every translation row. A row whose links all total zero therefore
            ' appears once with null CodConto, Descrizione and Importo rather than being dropped.
            If EscludiSottocontiCollegatiAZero Then
                CmdSel.CommandText = "SELECT BilanciTraduzioni.Conto, BilanciTraduzioni.SottoConto, BilanciTraduzioni.Descrizione AS DescBil, " & _
                        "TDB.CodConto, 0 AS Dare, 0 AS Avere, TDB.Descrizione, TDB.Importo " & _
                        "FROM BilanciTraduzioni LEFT OUTER JOIN " & _
                        "(SELECT DB.CodConto, DB.Descrizione, DB.Importo, Trascodifica.Conto, " & _
                            "Trascodifica.SottoConto " & _
                            "FROM Trascodifica INNER JOIN " & _
                            "(SELECT DatiBilancio.CodConto, DatiBilancio.Descrizione, " & _
                                "SUM(DatiBilancio.Importo) AS Importo " & _
                                "FROM DatiBilancio INNER JOIN " & _
                                "BilanciDatiBilancio ON DatiBilancio.CodDefinizione = BilanciDatiBilancio.DatiBilancioID " & _
                                "WHERE (BilanciDatiBilancio.BilancioID = ?) " & _
                                "GROUP BY DatiBilancio.CodConto, DatiBilancio.Descrizione) DB " & _
                                "ON Trascodifica.ContoDatiBil = DB.CodConto " & _
                                "WHERE (Trascodifica.CodiceBilancio = ?) AND (DB.Importo <> 0)) TDB " & _
                        "ON BilanciTraduzioni.Conto = TDB.Conto AND BilanciTraduzioni.SottoConto = TDB.SottoConto " & _
                        "WHERE (BilanciTraduzioni.CodTraduzione = ?) " & _
                        "AND (BilanciTraduzioni.BilancioID = ?) " & _
                        "ORDER BY BilanciTraduzioni.Conto, BilanciTraduzioni.SottoConto"
            End If
        End If

        ' Whichever text was assigned last is stored, and the parameters built above must match
        ' its marker count: four or six.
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
    ''' Returns the base class's table for this instance; the select command behind it is set only
    ''' in the constructors.
    ''' </summary>
    Public Function GetDataTable() As DataTable
        Return MyBase.GetIntDataTable()
    End Function

End Class
End Namespace
