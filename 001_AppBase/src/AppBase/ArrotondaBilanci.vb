' Rounds the amounts of a balance held in late-bound row sets of accounts, sub-accounts and
' formulas, and books the imbalance that rounding creates onto four dedicated rounding
' sub-accounts. ArrotondaBilancio drives the work in order: round sub-accounts, rebuild each
' account as the signed sum of its sub-accounts, and record every rounding difference in a Scarto
' column. It then runs the formulas through TotaliBilancio over Scarto, posts the resulting
' imbalances, and runs the formulas again over Importo. RigheConti, RigheSottoConti,
' BilanciFormule, TotaliBilancio, ParametriRigheBilancio and AppEnv must be set before the call,
' and Option Strict Off is what allows the late-bound calls on the Object fields.
Option Strict Off
Option Explicit On

Namespace AppBase
Public Class ArrotondaBilanci
    ''' <summary>
    ''' Account rows, one per account, with Conto, Importo, Scarto and Decimali columns. Every
    ''' member used on this field, and on the other row-set fields, is resolved at run time:
    ''' SeekRow, GetCurrentRow, MoveToFirst, NoMoreRows, GetNextRow and indexed column access.
    ''' </summary>
    Public RigheConti As Object
    ''' <summary>
    ''' Sub-account rows, which also need Conto, Somma, TipoConto and AppImporto columns, plus
    ''' Compute and CalcolaImporto for rebuilding account totals.
    ''' </summary>
    Public RigheSottoConti As Object
    ''' <summary>
    ''' Formula rows, read in row order; each gives a Conto and Sottoconto key and a Formula string
    ''' whose result is written to the matching account row.
    ''' </summary>
    Public BilanciFormule As Object
    ''' <summary>
    ''' Formula evaluator; ArrotondaBilancio hands it the three row sets and switches its FieldName
    ''' from Scarto to Importo between the two formula passes.
    ''' </summary>
    Public TotaliBilancio As AnalizzatoreBilancio
    Public ParametriRigheBilancio As ParametriRigheBilancio
    ''' <summary>
    ''' Parameter row of the income-statement result; unlike the four rounding rows, this index is
    ''' not shifted by OffsetIndiceParametro.
    ''' </summary>
    Public ParametriRigheBilancio_UtilePerditaCE As ParametriRigheBilancio.IndiceParametro = ParametriRigheBilancio.IndiceParametro.Risultato_Esercizio
    ''' <summary>
    ''' Added to the index of each of the four rounding sub-account rows before reading
    ''' GetParametri, shifting which parameter rows supply their keys.
    ''' </summary>
    Public OffsetIndiceParametro As Integer = 0
    ''' <summary>
    ''' Supplies EnvCriterioArrotondamento, the criterion passed to every Arrotonda call in
    ''' ArrotondaBilancio.
    ''' </summary>
    Public AppEnv As AppObject.AppEnv

    ''' <summary>
    ''' Nessuno skips rounding of sub-accounts and accounts but still rebuilds accounts and runs
    ''' both formula passes, and the last pass still rounds formula totals. Su_Sottoconto rounds
    ''' sub-accounts; Su_Conto also rounds each account. CifreDecimaliC and CifreDecimaliSC are the
    ''' fallback decimal counts for accounts and sub-accounts when a row's Decimali is null or
    ''' negative.
    ''' </summary>
    Public Sub ArrotondaBilancio(ByVal TipoArrotondamento As AppObject.TipoArrotondamento, ByVal CifreDecimaliC As Integer, ByVal CifreDecimaliSC As Integer)
        Dim TotaleAttivo As Decimal
        Dim TotaleDebitoria As Decimal
        Dim TotaleCreditoria As Decimal
        Dim TotaleRepPassivaPA As Decimal
        Dim TotaleRepPassivaPP As Decimal
        Dim Calcolo As String
        ' Column 0 of each parameter row is used as a Conto and column 1 as a Sottoconto; the pair
        ' is the seek key for every lookup below.
        Dim strParametriRigheBilancio(,) As String = ParametriRigheBilancio.GetParametri
        ' Shared seek key reused by every lookup: element 0 is the Conto, element 1 the
        ' Sottoconto.
        Dim arDatitmp(1) As Object
        ' The four special sub-accounts (Arrotondamenti_Dare_SP, Arrotondamenti_Avere_SP, Arrotondamenti_Avere_CE,
        ' Arrotondamenti_Dare_CE) are saved and set to 0 before rounding. This keeps them out of the sums and
        ' differences below. They are written back at the end only when both decimal counts are
        ' equal.
        If TipoArrotondamento = AppObject.TipoArrotondamento.Su_Sottoconto Or TipoArrotondamento = AppObject.TipoArrotondamento.Su_Conto Then
            arDatitmp(0) = strParametriRigheBilancio((ParametriRigheBilancio.IndiceParametro.Arrotondamenti_Dare_SP + OffsetIndiceParametro), 0)
            arDatitmp(1) = strParametriRigheBilancio((ParametriRigheBilancio.IndiceParametro.Arrotondamenti_Dare_SP + OffsetIndiceParametro), 1)
            ' When no row matches, GetCurrentRow is Nothing and the saved total keeps its default
            ' of 0, so nothing is restored for that sub-account later.
            RigheSottoConti.SeekRow(arDatitmp)
            If Not RigheSottoConti.GetCurrentRow Is Nothing Then
                TotaleDebitoria = RigheSottoConti("Importo")
                RigheSottoConti("Importo") = 0
            End If

            arDatitmp(0) = strParametriRigheBilancio((ParametriRigheBilancio.IndiceParametro.Arrotondamenti_Avere_SP + OffsetIndiceParametro), 0)
            arDatitmp(1) = strParametriRigheBilancio((ParametriRigheBilancio.IndiceParametro.Arrotondamenti_Avere_SP + OffsetIndiceParametro), 1)
            RigheSottoConti.SeekRow(arDatitmp)
            If Not RigheSottoConti.GetCurrentRow Is Nothing Then
                TotaleCreditoria = RigheSottoConti("Importo")
                RigheSottoConti("Importo") = 0
            End If

            arDatitmp(0) = strParametriRigheBilancio((ParametriRigheBilancio.IndiceParametro.Arrotondamenti_Avere_CE + OffsetIndiceParametro), 0)
            arDatitmp(1) = strParametriRigheBilancio((ParametriRigheBilancio.IndiceParametro.Arrotondamenti_Avere_CE + OffsetIndiceParametro), 1)
            RigheSottoConti.SeekRow(arDatitmp)
            If Not RigheSottoConti.GetCurrentRow Is Nothing Then
                TotaleRepPassivaPA = RigheSottoConti("Importo")
                RigheSottoConti("Importo") = 0
            End If

            arDatitmp(0) = strParametriRigheBilancio((ParametriRigheBilancio.IndiceParametro.Arrotondamenti_Dare_CE + OffsetIndiceParametro), 0)
            arDatitmp(1) = strParametriRigheBilancio((ParametriRigheBilancio.IndiceParametro.Arrotondamenti_Dare_CE + OffsetIndiceParametro), 1)
            RigheSottoConti.SeekRow(arDatitmp)
            If Not RigheSottoConti.GetCurrentRow Is Nothing Then
                TotaleRepPassivaPP = RigheSottoConti("Importo")
                RigheSottoConti("Importo") = 0
            End If
        End If

        'Sottoconti
        RigheSottoConti.MoveToFirst()
        Do While Not RigheSottoConti.NoMoreRows
            Select Case TipoArrotondamento
                Case AppObject.TipoArrotondamento.Nessuno
                Case AppObject.TipoArrotondamento.Su_Sottoconto, AppObject.TipoArrotondamento.Su_Conto
                    ' Scarto briefly holds the unrounded amount so the difference can be taken
                    ' once Importo is rounded.
                    RigheSottoConti("Scarto") = RigheSottoConti("Importo")
                    ' The row's own Decimali wins; a null or negative value falls back to
                    ' CifreDecimaliSC.
                    RigheSottoConti("Importo") = Arrotonda(AppEnv.EnvCriterioArrotondamento, RigheSottoConti("Importo"), IIf(IsDBNull(RigheSottoConti("Decimali")) OrElse RigheSottoConti("Decimali") < 0, CifreDecimaliSC, RigheSottoConti("Decimali")))
                    ' Example: Importo 10.456 at 2 decimals with MaggioreUguale05 becomes 10.46,
                    ' so the raw difference is -0.004; Somma "+" keeps -0.004, "-" stores 0.004,
                    ' and any other Somma stores 0.
                    RigheSottoConti("Scarto") = (RigheSottoConti("Scarto") - RigheSottoConti("Importo")) * ConsideraSomma(RigheSottoConti("Somma"))
            End Select
            ' AppImporto is the signed contribution to the account total and is filled in every
            ' mode, so the account sums below also work for Nessuno; a Somma other than "+" or "-"
            ' contributes nothing.
            RigheSottoConti("AppImporto") = RigheSottoConti("Importo") * ConsideraSomma(RigheSottoConti("Somma"))
            ' A row that was zero before and is still zero has its edits accepted, so rewriting
            ' Scarto and AppImporto does not leave it flagged as changed.
            If RigheSottoConti("Importo") = 0 And RigheSottoConti.Item("Importo", DataRowVersion.Original) = 0 Then
                RigheSottoConti.GetCurrentRow.AcceptChanges()
            End If
            RigheSottoConti.GetNextRow
        Loop

        'Conti
        RigheConti.MoveToFirst()
        Do While Not RigheConti.NoMoreRows
            ' The account is rebuilt from its sub-accounts' signed, already-rounded amounts.
            ' Example: 10.46 under "+" and 3.10 under "-" give 7.36. The filter quotes the
            ' account's Conto value.
            RigheConti("Importo") = RigheSottoConti.Compute("SUM(AppImporto)", "Conto = '" & RigheConti("Conto") & "'")
            ' Compute returns DBNull when no sub-account matches the filter, so an account without
            ' sub-accounts ends at 0.
            If RigheConti("Importo") Is DBNull.Value Then 'nuovo 15/12/2010
                RigheConti.Item("Importo") = 0
            End If
            Select Case TipoArrotondamento
                Case AppObject.TipoArrotondamento.Nessuno
                Case AppObject.TipoArrotondamento.Su_Sottoconto, AppObject.TipoArrotondamento.Su_Conto
                    ' The account difference is the sum of its sub-accounts' signed differences;
                    ' Su_Conto also rounds the account and adds what that rounding takes away.
                    RigheConti.Item("Scarto") = RigheSottoConti.Compute("SUM(Scarto)", "Conto = '" & RigheConti("Conto") & "'")
                    If RigheConti.Item("Scarto") Is DBNull.Value Then
                        RigheConti.Item("Scarto") = 0
                    End If
                    ' Example for Su_Conto: a sub-account Scarto sum of -0.004 and an Importo of
                    ' 7.36 rounded at 1 decimal with MaggioreUguale05. Scarto becomes 7.356,
                    ' Importo becomes 7.4, and Scarto ends at -0.044, the combined loss from both
                    ' roundings.
                    If TipoArrotondamento = AppObject.TipoArrotondamento.Su_Conto Then
                        '16/10/2014
                        RigheConti.Item("Scarto") = RigheConti.Item("Scarto") + RigheConti.Item("Importo")
                        RigheConti.Item("Importo") = Arrotonda(AppEnv.EnvCriterioArrotondamento, RigheConti.Item("Importo"), IIf(IsDBNull(RigheConti("Decimali")) OrElse RigheConti("Decimali") < 0, CifreDecimaliC, RigheConti("Decimali")))
                        RigheConti.Item("Scarto") = RigheConti.Item("Scarto") - RigheConti.Item("Importo")
                    End If
            End Select
            RigheConti.GetNextRow
        Loop

        ' First pass: FieldName is set to Scarto, and each formula result is stored in the Scarto
        ' column of the formula's account row rather than in Importo.
        With TotaliBilancio
            .RigheConti = RigheConti
            .RigheSottoConti = RigheSottoConti
            .BilanciFormule = BilanciFormule
            .FieldName = "Scarto"
            .TipoImporto = AppObject.Analizzatore.TipiImporto.PRIMA_DIVISA
        End With

        Dim TotaleConto As Decimal
        BilanciFormule.MoveToFirst()
        Do While Not BilanciFormule.NoMoreRows
            arDatitmp(0) = BilanciFormule("Conto")
            arDatitmp(1) = BilanciFormule("Sottoconto")
            Calcolo = BilanciFormule("Formula")

            ' A failed evaluation gives 0 through SetTotale, and that 0 still overwrites Scarto;
            ' if the target account row is missing, the result is dropped.
            Call TotaliBilancio.Analizza(Calcolo)
            TotaleConto = SetTotale()
            RigheConti.SeekRow(arDatitmp)
            If Not RigheConti.GetCurrentRow Is Nothing Then
                RigheConti("Scarto") = TotaleConto
            End If
            BilanciFormule.GetNextRow
        Loop

        Select Case TipoArrotondamento
            Case AppObject.TipoArrotondamento.Nessuno
            Case AppObject.TipoArrotondamento.Su_Sottoconto, AppObject.TipoArrotondamento.Su_Conto
                Dim PassivoPatrimoniale As Decimal
                Dim AttivoPatrimoniale As Decimal
                Dim UtilePerdita As Decimal

                'utile/perdita
                'è già arrotondato, lo arrotondo ancora per evitare errori nei conti degli attivi/passivi/rischi/costi/ricavi
                arDatitmp(0) = strParametriRigheBilancio(1, 0)
                ' Parameter rows 1 and 2 are read without OffsetIndiceParametro; a missing row
                ' counts as 0. Their Scarto values come from the first formula pass.
                arDatitmp(1) = strParametriRigheBilancio(1, 1)
                RigheConti.SeekRow(arDatitmp)
                If RigheConti.GetCurrentRow Is Nothing Then
                    AttivoPatrimoniale = 0
                Else
                    AttivoPatrimoniale = RigheConti("Scarto")
                End If
                arDatitmp(0) = strParametriRigheBilancio(2, 0)
                arDatitmp(1) = strParametriRigheBilancio(2, 1)
                RigheConti.SeekRow(arDatitmp)
                If RigheConti.GetCurrentRow Is Nothing Then
                    PassivoPatrimoniale = 0
                Else
                    PassivoPatrimoniale = RigheConti("Scarto")
                End If
                ' Example: Scarto 0.013 on the first row and 0.004 on the second give 0.009, which
                ' rounds at 2 decimals to 0.01 under either criterion, because 0.9 is above one
                ' half.
                UtilePerdita = Arrotonda(AppEnv.EnvCriterioArrotondamento, CDec(AttivoPatrimoniale - PassivoPatrimoniale), CifreDecimaliC)

                '16/10/2014
                'risultato esercizio conto economico
                arDatitmp(0) = strParametriRigheBilancio(ParametriRigheBilancio_UtilePerditaCE, 0)
                ' TotaleAttivo is reused here for the rounded Scarto of the row chosen by
                ' ParametriRigheBilancio_UtilePerditaCE; a missing row gives 0.
                arDatitmp(1) = strParametriRigheBilancio(ParametriRigheBilancio_UtilePerditaCE, 1)
                RigheConti.SeekRow(arDatitmp)
                If RigheConti.GetCurrentRow Is Nothing Then
                    TotaleAttivo = 0
                Else
                    TotaleAttivo = Arrotonda(AppEnv.EnvCriterioArrotondamento, RigheConti("Scarto"), CifreDecimaliC)
                End If

                ' Restoring the saved amounts only when the counts match lets the posts below add
                ' to them; otherwise those sub-accounts stay at the 0 set at the start, and the
                ' posts replace rather than add.
                If CifreDecimaliC = CifreDecimaliSC Then
                    If TotaleDebitoria <> 0 Then
                        arDatitmp(0) = strParametriRigheBilancio((ParametriRigheBilancio.IndiceParametro.Arrotondamenti_Dare_SP + OffsetIndiceParametro), 0)
                        arDatitmp(1) = strParametriRigheBilancio((ParametriRigheBilancio.IndiceParametro.Arrotondamenti_Dare_SP + OffsetIndiceParametro), 1)
                        RigheSottoConti.SeekRow(arDatitmp)
                        If Not RigheSottoConti.GetCurrentRow Is Nothing Then
                            RigheSottoConti("Importo") = TotaleDebitoria
                            ' Keeping the Conto in element 0 and setting the Sottoconto key to
                            ' "000" seeks the account row that owns the restored sub-account.
                            arDatitmp(1) = "000"
                            RigheConti.SeekRow(arDatitmp)
                            ' CalcolaImporto rebuilds the account amount from the sub-account
                            ' rows, now including the restored value; DBNull becomes 0.
                            RigheConti("Importo") = RigheSottoConti.CalcolaImporto(RigheConti("Conto"))
                            If RigheConti("Importo") Is DBNull.Value Then
                                RigheConti("Importo") = 0
                            Else
                                ' Only Su_Conto rounds the recomputed account again.
                                ' Su_Sottoconto leaves it at the plain sum.
                                If TipoArrotondamento = AppObject.TipoArrotondamento.Su_Conto Then
                                    RigheConti("Importo") = Arrotonda(AppEnv.EnvCriterioArrotondamento, RigheConti("Importo"), IIf(IsDBNull(RigheConti("Decimali")) OrElse RigheConti("Decimali") < 0, CifreDecimaliC, RigheConti("Decimali")))
                                End If
                            End If
                        End If
                    End If

                    If TotaleCreditoria <> 0 Then
                        arDatitmp(0) = strParametriRigheBilancio((ParametriRigheBilancio.IndiceParametro.Arrotondamenti_Avere_SP + OffsetIndiceParametro), 0)
                        arDatitmp(1) = strParametriRigheBilancio((ParametriRigheBilancio.IndiceParametro.Arrotondamenti_Avere_SP + OffsetIndiceParametro), 1)
                        RigheSottoConti.SeekRow(arDatitmp)
                        If Not RigheSottoConti.GetCurrentRow Is Nothing Then
                            RigheSottoConti("Importo") = TotaleCreditoria
                            arDatitmp(1) = "000"
                            RigheConti.SeekRow(arDatitmp)
                            RigheConti("Importo") = RigheSottoConti.CalcolaImporto(RigheConti("Conto"))
                            If RigheConti("Importo") Is DBNull.Value Then
                                RigheConti("Importo") = 0
                            Else
                                If TipoArrotondamento = AppObject.TipoArrotondamento.Su_Conto Then
                                    RigheConti("Importo") = Arrotonda(AppEnv.EnvCriterioArrotondamento, RigheConti("Importo"), IIf(IsDBNull(RigheConti("Decimali")) OrElse RigheConti("Decimali") < 0, CifreDecimaliC, RigheConti("Decimali")))
                                End If
                            End If
                        End If
                    End If

                    If TotaleRepPassivaPA <> 0 Then
                        arDatitmp(0) = strParametriRigheBilancio((ParametriRigheBilancio.IndiceParametro.Arrotondamenti_Avere_CE + OffsetIndiceParametro), 0)
                        arDatitmp(1) = strParametriRigheBilancio((ParametriRigheBilancio.IndiceParametro.Arrotondamenti_Avere_CE + OffsetIndiceParametro), 1)
                        RigheSottoConti.SeekRow(arDatitmp)
                        If Not RigheSottoConti.GetCurrentRow Is Nothing Then
                            RigheSottoConti("Importo") = TotaleRepPassivaPA
                            arDatitmp(1) = "000"
                            RigheConti.SeekRow(arDatitmp)
                            RigheConti("Importo") = RigheSottoConti.CalcolaImporto(RigheConti("Conto"))
                            If RigheConti("Importo") Is DBNull.Value Then
                                RigheConti("Importo") = 0
                            Else
                                If TipoArrotondamento = AppObject.TipoArrotondamento.Su_Conto Then
                                    RigheConti("Importo") = Arrotonda(AppEnv.EnvCriterioArrotondamento, RigheConti("Importo"), IIf(IsDBNull(RigheConti("Decimali")) OrElse RigheConti("Decimali") < 0, CifreDecimaliC, RigheConti("Decimali")))
                                End If
                            End If
                        End If
                    End If

                    If TotaleRepPassivaPP <> 0 Then
                        arDatitmp(0) = strParametriRigheBilancio((ParametriRigheBilancio.IndiceParametro.Arrotondamenti_Dare_CE + OffsetIndiceParametro), 0)
                        arDatitmp(1) = strParametriRigheBilancio((ParametriRigheBilancio.IndiceParametro.Arrotondamenti_Dare_CE + OffsetIndiceParametro), 1)
                        RigheSottoConti.SeekRow(arDatitmp)
                        If Not RigheSottoConti.GetCurrentRow Is Nothing Then
                            RigheSottoConti("Importo") = TotaleRepPassivaPP
                            arDatitmp(1) = "000"
                            RigheConti.SeekRow(arDatitmp)
                            RigheConti("Importo") = RigheSottoConti.CalcolaImporto(RigheConti("Conto"))
                            If RigheConti("Importo") Is DBNull.Value Then
                                RigheConti("Importo") = 0
                            Else
                                If TipoArrotondamento = AppObject.TipoArrotondamento.Su_Conto Then
                                    RigheConti("Importo") = Arrotonda(AppEnv.EnvCriterioArrotondamento, RigheConti("Importo"), IIf(IsDBNull(RigheConti("Decimali")) OrElse RigheConti("Decimali") < 0, CifreDecimaliC, RigheConti("Decimali")))
                                End If
                            End If
                        End If
                    End If
                End If

                ' A zero result takes the Else branch, so it is posted to the Arrotondamenti_Avere_SP
                ' sub-account. An "A" row adds the amount; a "P" or "N" row subtracts it. Any
                ' other TipoConto leaves the row unchanged.
                If UtilePerdita > 0 Then
                    arDatitmp(0) = strParametriRigheBilancio((ParametriRigheBilancio.IndiceParametro.Arrotondamenti_Dare_SP + OffsetIndiceParametro), 0)
                    arDatitmp(1) = strParametriRigheBilancio((ParametriRigheBilancio.IndiceParametro.Arrotondamenti_Dare_SP + OffsetIndiceParametro), 1)
                    RigheSottoConti.SeekRow(arDatitmp)
                    If Not RigheSottoConti.GetCurrentRow Is Nothing Then

                        ' Example: UtilePerdita 0.01 on a "P" row with equal decimal counts and a
                        ' restored 0.02 gives 0.02 - 0.01 = 0.01; with different counts, Importo
                        ' becomes -0.01.
                        Select Case RigheSottoConti("TipoConto")
                            Case "A"
                                RigheSottoConti("Importo") = IIf(CifreDecimaliC = CifreDecimaliSC, RigheSottoConti("Importo") + UtilePerdita, UtilePerdita)
                            Case "P", "N"
                                RigheSottoConti("Importo") = IIf(CifreDecimaliC = CifreDecimaliSC, RigheSottoConti("Importo") + UtilePerdita * -1, UtilePerdita * -1)
                        End Select
                    End If
                Else
                    arDatitmp(0) = strParametriRigheBilancio((ParametriRigheBilancio.IndiceParametro.Arrotondamenti_Avere_SP + OffsetIndiceParametro), 0)
                    arDatitmp(1) = strParametriRigheBilancio((ParametriRigheBilancio.IndiceParametro.Arrotondamenti_Avere_SP + OffsetIndiceParametro), 1)
                    RigheSottoConti.SeekRow(arDatitmp)
                    If Not RigheSottoConti.GetCurrentRow Is Nothing Then

                        Select Case RigheSottoConti("TipoConto")
                            Case "A"
                                RigheSottoConti("Importo") = IIf(CifreDecimaliC = CifreDecimaliSC, RigheSottoConti("Importo") + UtilePerdita, UtilePerdita)
                            Case "P", "N"
                                RigheSottoConti("Importo") = IIf(CifreDecimaliC = CifreDecimaliSC, RigheSottoConti("Importo") + UtilePerdita * -1, UtilePerdita * -1)
                        End Select
                    End If
                End If

                ' RigheSottoConti is still on the row found by whichever branch ran, and element 0
                ' still holds its Conto, so this rebuilds that sub-account's account. If the seek
                ' found no row, the rebuild is skipped.
                If Not RigheSottoConti.GetCurrentRow Is Nothing Then
                    arDatitmp(1) = "000"
                    RigheConti.SeekRow(arDatitmp)
                    RigheConti("Importo") = RigheSottoConti.CalcolaImporto(RigheConti("Conto"))
                    If RigheConti("Importo") Is DBNull.Value Then
                        RigheConti("Importo") = 0
                    Else
                        If TipoArrotondamento = AppObject.TipoArrotondamento.Su_Conto Then
                            RigheConti("Importo") = Arrotonda(AppEnv.EnvCriterioArrotondamento, RigheConti("Importo"), IIf(IsDBNull(RigheConti("Decimali")) OrElse RigheConti("Decimali") < 0, CifreDecimaliC, RigheConti("Decimali")))
                        End If
                    End If
                End If
                ' This is the income-statement result from the row set by
                ' ParametriRigheBilancio_UtilePerditaCE. A positive value goes to Arrotondamenti_Avere_CE; zero
                ' or negative goes to Arrotondamenti_Dare_CE. An "R" row adds it and a "C" row subtracts it.
                If TotaleAttivo > 0 Then
                    arDatitmp(0) = strParametriRigheBilancio((ParametriRigheBilancio.IndiceParametro.Arrotondamenti_Avere_CE + OffsetIndiceParametro), 0)
                    arDatitmp(1) = strParametriRigheBilancio((ParametriRigheBilancio.IndiceParametro.Arrotondamenti_Avere_CE + OffsetIndiceParametro), 1)
                    RigheSottoConti.SeekRow(arDatitmp)
                    If Not RigheSottoConti.GetCurrentRow Is Nothing Then

                        ' Example: TotaleAttivo 0.02 on a "C" row with different decimal counts
                        ' sets Importo to -0.02; with equal counts, -0.02 is added to the amount
                        ' restored above. A TipoConto other than "R" or "C" is left unchanged.
                        Select Case RigheSottoConti("TipoConto")
                            Case "R"
                                RigheSottoConti("Importo") = IIf(CifreDecimaliC = CifreDecimaliSC, RigheSottoConti("Importo") + TotaleAttivo, TotaleAttivo)
                            Case "C"
                                RigheSottoConti("Importo") = IIf(CifreDecimaliC = CifreDecimaliSC, RigheSottoConti("Importo") + TotaleAttivo * -1, TotaleAttivo * -1)
                        End Select
                    End If
                Else
                    '16/10/2014
                    arDatitmp(0) = strParametriRigheBilancio((ParametriRigheBilancio.IndiceParametro.Arrotondamenti_Dare_CE + OffsetIndiceParametro), 0)
                    arDatitmp(1) = strParametriRigheBilancio((ParametriRigheBilancio.IndiceParametro.Arrotondamenti_Dare_CE + OffsetIndiceParametro), 1)
                    RigheSottoConti.SeekRow(arDatitmp)
                    If Not RigheSottoConti.GetCurrentRow Is Nothing Then

                        Select Case RigheSottoConti("TipoConto")
                            Case "R"
                                RigheSottoConti("Importo") = IIf(CifreDecimaliC = CifreDecimaliSC, RigheSottoConti("Importo") + TotaleAttivo, TotaleAttivo)
                            Case "C"
                                RigheSottoConti("Importo") = IIf(CifreDecimaliC = CifreDecimaliSC, RigheSottoConti("Importo") + TotaleAttivo * -1, TotaleAttivo * -1)
                        End Select
                    End If
                End If

                ' Same rebuild as for the balance-sheet post, applied to the account of the
                ' income-statement rounding sub-account just written.
                If Not RigheSottoConti.GetCurrentRow Is Nothing Then
                    arDatitmp(1) = "000"
                    RigheConti.SeekRow(arDatitmp)
                    RigheConti("Importo") = RigheSottoConti.CalcolaImporto(RigheConti("Conto"))
                    If RigheConti("Importo") Is DBNull.Value Then
                        RigheConti("Importo") = 0
                    Else
                        If TipoArrotondamento = AppObject.TipoArrotondamento.Su_Conto Then
                            RigheConti("Importo") = Arrotonda(AppEnv.EnvCriterioArrotondamento, RigheConti("Importo"), IIf(IsDBNull(RigheConti("Decimali")) OrElse RigheConti("Decimali") < 0, CifreDecimaliC, RigheConti("Decimali")))
                        End If
                    End If
                End If
        End Select

        ' Second pass, run in every mode: the formulas are evaluated again with FieldName set to
        ' Importo, now that the rounding sub-accounts hold the posted differences.
        With TotaliBilancio
            .FieldName = "Importo"
            .TipoImporto = AppObject.Analizzatore.TipiImporto.PRIMA_DIVISA
        End With
        BilanciFormule.MoveToFirst()
        Do While Not BilanciFormule.NoMoreRows
            arDatitmp(0) = BilanciFormule("Conto")
            arDatitmp(1) = BilanciFormule("Sottoconto")
            Calcolo = BilanciFormule("Formula")

            Call TotaliBilancio.Analizza(Calcolo)
            TotaleConto = SetTotale()
            RigheConti.SeekRow(arDatitmp)
            If Not RigheConti.GetCurrentRow Is Nothing Then
                ' Each formula total is written to Importo, rounded at the row's Decimali or, when
                ' that is null or negative, at CifreDecimaliC.
                RigheConti("Importo") = Arrotonda(AppEnv.EnvCriterioArrotondamento, TotaleConto, IIf(IsDBNull(RigheConti("Decimali")) OrElse RigheConti("Decimali") < 0, CifreDecimaliC, RigheConti("Decimali")))
            End If
            BilanciFormule.GetNextRow
        Loop
    End Sub
    ''' <summary>
    ''' Turns the evaluator's outcome into a Decimal: Risultato when Errore is NO_ERROR and it
    ''' converts, otherwise 0. A formula with an unresolved reference or a type mismatch therefore
    ''' reads as a zero total instead of raising.
    ''' </summary>
    Private Function SetTotale() As Decimal
        Select Case TotaliBilancio.Errore
            Case AppObject.Analizzatore.ErrorType.NO_ERROR
                Try
                    ' CDec throws when Risultato is not numeric; the Catch turns that into 0.
                    Return CDec(TotaliBilancio.Risultato)
                Catch
                    Return 0
                End Try
            Case AppObject.Analizzatore.ErrorType.TYPE_MISMATCH
                Return 0
            Case AppObject.Analizzatore.ErrorType.OBJECT_NOT_FOUND
                Return 0
            Case Else
                Return 0
        End Select

    End Function
    ''' <summary>
    ''' Rounds to a whole number, away from zero. Maggiore05 rounds up only above one half: 2.5
    ''' gives 2, 2.6 gives 3, -2.6 gives -3. MaggioreUguale05 rounds up from one half: 2.5 gives 3,
    ''' -2.5 gives -3. Any other criterion matches no Case and returns 0.
    ''' </summary>
    Public Shared Function Arrotonda(ByRef CriterioArrotondamento As AppObject.CriterioArrotondamento, ByVal Dato As Decimal) As Decimal
        ' The expression in both branches reduces to the whole part of Dato, truncated toward
        ' zero. Comparing the absolute fraction makes negatives mirror positives, and Math.Sign
        ' gives 0 for zero, so zero returns 0. The ByRef criterion is only read.
        Select Case CriterioArrotondamento
            Case AppObject.CriterioArrotondamento.Maggiore05
                If Math.Abs(Dato - Fix(Dato)) > 0.5 Then
                    ' Arrotonda sempre per eccesso
                    Arrotonda = Dato - (Dato - Fix(Dato)) + (1 * Math.Sign(Dato))
                Else
                    Arrotonda = Dato - (Dato - Fix(Dato))
                End If
            Case AppObject.CriterioArrotondamento.MaggioreUguale05
                If Math.Abs(Dato - Fix(Dato)) >= 0.5 Then
                    ' Arrotonda sempre per eccesso
                    Arrotonda = Dato - (Dato - Fix(Dato)) + (1 * Math.Sign(Dato))
                Else
                    Arrotonda = Dato - (Dato - Fix(Dato))
                End If
        End Select
    End Function

    ''' <summary>Arrotonda con un decimale specificato</summary>
    ''' <param name="CriterioArrotondamento">Il mezzipo di arrotondamento</param>
    ''' <param name="Dato">Dato da arrotondare</param>
    ''' <param name="NumeroDecimali">Numero di decimali</param>
    ''' <returns>Il dato arrotondato</returns>
    Public Shared Function Arrotonda(ByRef CriterioArrotondamento As AppObject.CriterioArrotondamento, ByVal Dato As Decimal, ByVal NumeroDecimali As Integer) As Decimal
        ' Scales, rounds to a whole number, then scales back. For example, 12.345 at 2 decimals
        ' with MaggioreUguale05 gives 1234.5, then 1235, then 12.35. A negative count rounds to
        ' tens: 1234 at -1 gives 1230.
        Arrotonda = Arrotonda(CriterioArrotondamento, Dato * (10 ^ NumeroDecimali)) / (10 ^ NumeroDecimali)
    End Function
    ''' <summary>
    ''' Turns the Somma sign column into a multiplier. Any value other than "-" or "+" gives 0,
    ''' which drops the row from account totals and zeroes its Scarto.
    ''' </summary>
    Private Function ConsideraSomma(ByVal Somma As String) As Decimal
        Select Case Somma
            Case "-"
                Return -1
            Case "+"
                Return 1
            Case Else
                Return 0
        End Select
    End Function
End Class
End Namespace
