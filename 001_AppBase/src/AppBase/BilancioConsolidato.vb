' Builds the amounts of a consolidated balance in place. GeneraPD adds signed sub-account amounts
' into account rows and evaluates the formula rows through the TotaliBilancio analyser. It then
' rounds every line, applies manual variations, books rounding differences into designated
' rounding lines, and writes the year's result into the profit or loss line. RigheConti,
' RigheSottoConti, BilanciFormule, TotaliBilancio, ParametriRigheBilancio and AppEnv must all be
' set before GeneraPD runs, because it uses them without checks. The three row sets are untyped
' and reached by late binding, which Option Strict Off allows. ConsideraSomma turns a sign code
' into a multiplier, and SetRisultato turns an analyser result into a Decimal.
Option Strict Off
Option Explicit On 

Imports AppDb.Primitive.Expression.FunctionBuilder
Imports AppDBBaseClass

Namespace AppBase

Public Class BilancioConsolidato

    ''' <summary>
    ''' Balance key. GeneraPD passes it to the analyser as CodiceBilancio and, together with
    ''' CodiceTraduzione, uses it to load the manual variations for this balance.
    ''' </summary>
    Public BilancioID As Integer
    Public CodiceTraduzione As Integer
    Public TipoArrotondamento As AppObject.TipoArrotondamento = AppObject.TipoArrotondamento.Su_Conto
    ''' <summary>
    ''' Default decimal places for account rows (C) and sub-account rows (SC). Each is used whenever
    ''' a row's own Decimali is DBNull or negative, and CifreDecimaliC also rounds the total
    ''' captured before per-line rounding.
    ''' </summary>
    Public CifreDecimaliC As Integer = 0
    Public CifreDecimaliSC As Integer = 0
    Public AzzeraImporti As Boolean = True
    Public AppEnv As AppObject.AppEnv
    ''' <summary>
    ''' Account and sub-account rows, both searched with a two-value key of Conto and Sottoconto;
    ''' the account-level row of a Conto is sought with Sottoconto "000". In sub-account rows,
    ''' AppImporto holds Importo times the Somma multiplier, and account totals are always built by
    ''' summing that column.
    ''' </summary>
    Public RigheConti
    Public RigheSottoConti
    ''' <summary>
    ''' Formula rows: each holds a Formula text plus the Conto and Sottoconto of the account row
    ''' that receives its result.
    ''' </summary>
    Public BilanciFormule
    ''' <summary>
    ''' Formula analyser; after each Analizza call, GeneraPD reads its Risultato and Errore.
    ''' </summary>
    Public TotaliBilancio As AnalizzatoreBilancio
    ''' <summary>
    ''' Maps IndiceParametro entries to the Conto/Sottoconto keys of special lines such as the
    ''' profit, loss and rounding lines.
    ''' </summary>
    Public ParametriRigheBilancio As ParametriRigheBilancio


    ''' <summary>
    ''' Turns a Somma sign code into a multiplier: "-" gives -1, "+" gives 1, and any other value
    ''' gives 0, so such a sub-account adds nothing to its account total. Example: Importo 150 with
    ''' Somma "-" gives AppImporto -150.
    ''' </summary>
    Private Function ConsideraSomma(ByVal Somma As String) As Decimal
        Select Case Somma
            Case "-"
                ConsideraSomma = -1
            Case "+"
                ConsideraSomma = 1
            Case Else
                ConsideraSomma = 0
        End Select
    End Function



    ''*********************************************
    '' Gestisce il risultato della formula
    ''*********************************************
    Private Function SetRisultato(ByVal Risultato As Object, ByVal Errore As AppObject.Analizzatore.ErrorType) As Decimal

        ' Every path returns a Decimal. A clean result is converted with CDec, while a result CDec
        ' cannot convert, or any analyser error (object not found, type mismatch or other),
        ' becomes 0, so a failing formula sets its target row to 0.
        If Errore = AppObject.Analizzatore.ErrorType.NO_ERROR Then
            Try
                Return CDec(Risultato)
            Catch
                Return 0
            End Try
        Else
            Select Case Errore
                Case AppObject.Analizzatore.ErrorType.OBJECT_NOT_FOUND
                    Return 0
                Case AppObject.Analizzatore.ErrorType.TYPE_MISMATCH
                    Return 0
                Case Else
                    Return 0
            End Select
        End If

    End Function

    '' ****************************************************************
    ''  Genera il bilancio Centralizzatore/Aziende partecipate
    '' ****************************************************************
    Public Sub GeneraPD()

        ' Reusable two-part search key (Conto, Sottoconto) passed to SeekRow. Most lookups
        ' overwrite both parts, but the account-level lookups keep the Conto and replace only the
        ' second part with "000".
        Dim CampoTotali(1) As Object
        Dim ChiaveParametriAccomuna(,) As String
        Dim RisultatoFormula As Decimal
        Dim TotaleConto As Decimal
        Dim TotaleBilancio As Decimal
        ' Holds entry 4's amount rounded once from unrounded lines, so the drift caused by
        ' rounding each line separately can be measured afterwards.
        Dim TotalePNAZZ As Decimal
        Dim Formula As String
        Dim Conto As DEVariazioneConti

        ''--------------------------------------------------------------------------
        ' Imposta Analizzatore Bilancio con tutti gli importi nulli
        ''--------------------------------------------------------------------------
        TotaliBilancio.CodiceBilancio = BilancioID
        ' The analyser receives these row sets before any amount is computed; Analizza is first
        ' called only after the account totals are filled in.
        TotaliBilancio.RigheConti = RigheConti
        TotaliBilancio.RigheSottoConti = RigheSottoConti
        TotaliBilancio.BilanciFormule = BilanciFormule

        TotalePNAZZ = 0
        TotaleConto = 0
        TotaleBilancio = 0
        ' A two-dimensional table indexed by parameter: column 0 is the Conto and column 1 the
        ' Sottoconto of that special line. Entry 4's sign later chooses between profit and loss,
        ' and entries 1 and 2 are the two totals compared at the end.
        ChiaveParametriAccomuna = ParametriRigheBilancio.GetParametri()

        ''-----------------------------------------------------------------
        '' Cancella eventuali parametri che non devono essere sommati
        '' nella legenda Bilancio
        ''----------------------------------------------------------------
        RigheSottoConti.MoveToFirst()
        ' First pass: AppImporto becomes the signed Importo, but a row whose Importo is 0 keeps
        ' whatever AppImporto it already had. Rows with Parametro from 26 to 29 are zeroed in both
        ' columns, so they drop out of every sum below.
        Do While Not RigheSottoConti.NoMoreRows
            If RigheSottoConti("Importo") <> 0 Then
                RigheSottoConti("AppImporto") = RigheSottoConti("Importo") * ConsideraSomma(RigheSottoConti("Somma"))
            End If
            If RigheSottoConti("Parametro") > 25 And RigheSottoConti("Parametro") < 30 Then
                RigheSottoConti("AppImporto") = 0
                RigheSottoConti("Importo") = 0
            End If
            RigheSottoConti.GetNextRow()
        Loop

        ''------------------------------------------------------------------------
        '' Somma sui conti gli importi dei sottoconti
        ''------------------------------------------------------------------------
        RigheConti.MoveToFirst()
        Do While Not RigheConti.NoMoreRows
            ' Each account Importo becomes the sum of AppImporto over sub-accounts with the same
            ' Conto. Compute returns DBNull when none match, which the next line turns into 0.
            ' Example: sub-accounts 100 with "+" and 40 with "-" give 60.
            RigheConti("Importo") = RigheSottoConti.Compute("SUM(AppImporto)", "Conto = '" & RigheConti("Conto") & "'")
            If RigheConti("Importo") Is DBNull.Value Then RigheConti("Importo") = 0
            RigheConti.GetNextRow()
        Loop

        '' *******************************************************
        ''         Imposta l'importo delle formule
        '' *******************************************************
        TotaliBilancio.TipoImporto = AppObject.Analizzatore.TipiImporto.PRIMA_DIVISA
        TotaliBilancio.FieldName = "Importo"

        ' Formula pass, repeated five more times below with the same body. Rows are processed in
        ' table order, and each result is written to the account row keyed by the formula's
        ' Conto/Sottoconto before the next formula is analysed. A formula whose target row is not
        ' found is evaluated and its result discarded.
        BilanciFormule.MoveToFirst()
        Do While Not BilanciFormule.NoMoreRows
            CampoTotali(0) = BilanciFormule("Conto")
            CampoTotali(1) = BilanciFormule("Sottoconto")
            Formula = BilanciFormule("Formula")
            TotaliBilancio.Analizza(Formula)
            RisultatoFormula = SetRisultato(TotaliBilancio.Risultato, TotaliBilancio.Errore)
            ' Imposta formula per l'importo specificato
            RigheConti.SeekRow(CampoTotali)
            If Not RigheConti.GetCurrentRow Is Nothing Then
                RigheConti("Importo") = RisultatoFormula
            End If
            BilanciFormule.GetNextRow()
        Loop

        ''-----------------------------------------------------------------
        '' Memorizza il totale arrotondato prima degli arrotondamenti
        ''-----------------------------------------------------------------
        CampoTotali(0) = ChiaveParametriAccomuna(4, 0)
        CampoTotali(1) = ChiaveParametriAccomuna(4, 1)
        RigheConti.SeekRow(CampoTotali)
        If Not RigheConti.GetCurrentRow Is Nothing Then
            ' Rounded to CifreDecimaliC while every line is still unrounded; comparing this with
            ' the sum of rounded lines later gives the rounding difference. If the row is missing,
            ' TotalePNAZZ stays 0.
            TotalePNAZZ = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, RigheConti("Importo"), CifreDecimaliC)
        End If

        ''-----------------------------------------------------------------
        '' Arrotonda gli importi dei sottoconti
        ''-----------------------------------------------------------------
        RigheSottoConti.MoveToFirst()
        Do While Not RigheSottoConti.NoMoreRows
            If RigheSottoConti("Importo") <> 0 Then
                ' Each non-zero sub-account is rounded to its own Decimali, or to CifreDecimaliSC
                ' when Decimali is DBNull or negative; OrElse skips the comparison on DBNull.
                ' AppImporto is then rebuilt from the rounded value.
                RigheSottoConti("Importo") = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, RigheSottoConti("Importo"), IIf((RigheSottoConti("Decimali") Is DBNull.Value) OrElse (RigheSottoConti("Decimali") < 0), CifreDecimaliSC, RigheSottoConti("Decimali")))
                RigheSottoConti("AppImporto") = RigheSottoConti("Importo") * ConsideraSomma(RigheSottoConti("Somma"))
            End If
            RigheSottoConti.GetNextRow()
        Loop

        RigheConti.MoveToFirst()
        Do While Not RigheConti.NoMoreRows
            ' Account totals are rebuilt from the rounded sub-accounts, which replaces the formula
            ' results written by the first pass.
            RigheConti("Importo") = RigheSottoConti.Compute("SUM(AppImporto)", "Conto = '" & RigheConti("Conto") & "'")
            If RigheConti("Importo") Is DBNull.Value Then RigheConti("Importo") = 0
            RigheConti.GetNextRow()
        Loop

        ''----------------------------------------------------
        '' Imposta totale del bilancio
        ''-----------------------------------------------------
        CampoTotali(0) = ParametriRigheBilancio(ParametriRigheBilancio.IndiceParametro.Utile_PN, 0)
        CampoTotali(1) = ParametriRigheBilancio(ParametriRigheBilancio.IndiceParametro.Utile_PN, 1)
        ' Importo and AppImporto of both the profit and the loss lines are cleared here. The
        ' year's result is written to one of them further down.
        RigheSottoConti.SeekRow(CampoTotali)
        If Not RigheSottoConti.GetCurrentRow Is Nothing Then
            RigheSottoConti("Importo") = 0
            RigheSottoConti("AppImporto") = 0
        End If
        CampoTotali(0) = ParametriRigheBilancio(ParametriRigheBilancio.IndiceParametro.Perdita_PN, 0)
        CampoTotali(1) = ParametriRigheBilancio(ParametriRigheBilancio.IndiceParametro.Perdita_PN, 1)
        RigheSottoConti.SeekRow(CampoTotali)
        If Not RigheSottoConti.GetCurrentRow Is Nothing Then
            RigheSottoConti("Importo") = 0
            RigheSottoConti("AppImporto") = 0
        End If

        ''----------------------------------------------------------------------------
        ' Arrotonda gli importi dei conti
        ''----------------------------------------------------------------------------
        RigheConti.MoveToFirst()
        Do While Not RigheConti.NoMoreRows
            ' Every account row, formula targets included, is rounded to its own Decimali or to
            ' CifreDecimaliC. The formula pass that follows overwrites the formula targets with
            ' results computed from these rounded totals.
            RigheConti("Importo") = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, RigheConti("Importo"), IIf((RigheConti("Decimali") Is DBNull.Value) OrElse (RigheConti("Decimali") < 0), CifreDecimaliC, RigheConti("Decimali")))
            RigheConti.GetNextRow()
        Loop

        TotaliBilancio.TipoImporto = AppObject.Analizzatore.TipiImporto.PRIMA_DIVISA
        TotaliBilancio.FieldName = "Importo"
        BilanciFormule.MoveToFirst()
        Do While Not BilanciFormule.NoMoreRows
            CampoTotali(0) = BilanciFormule("Conto")
            CampoTotali(1) = BilanciFormule("Sottoconto")
            Formula = BilanciFormule("Formula")
            TotaliBilancio.Analizza(Formula)
            RisultatoFormula = SetRisultato(TotaliBilancio.Risultato, TotaliBilancio.Errore)
            ' Imposta formula per l'importo specificato
            RigheConti.SeekRow(CampoTotali)
            If Not RigheConti.GetCurrentRow Is Nothing Then
                RigheConti("Importo") = RisultatoFormula
            End If
            BilanciFormule.GetNextRow()
        Loop

        ' *******************************************************
        ' Aggiorna i valori dei conti quadrature o non con le 
        ' formule se ci sono valori inseriti manualmente
        ' *******************************************************

        Conto = New DEVariazioneConti(AppEnv.EnvConnLocal.Conn, "VariazioniConti", BilancioID, CodiceTraduzione, "")
        Conto.GetTable()
        If Conto.GetDataTable.Rows.Count > 0 Then
            ' Rivede il vettore dei conti e imposta nei conti
            ' i nuovi valori
            Conto.MoveToFirst()
            Do While Not Conto.NoMoreRows
                CampoTotali(0) = Conto.Item("Conto")
                CampoTotali(1) = Conto.Item("Sottoconto")
                RigheConti.SeekRow(CampoTotali)
                If Not RigheConti.GetCurrentRow Is Nothing Then
                    ' The adjusted amount replaces Importo outright, with no rounding applied.
                    RigheConti("Importo") = Conto.Item("RettificaImporto")
                End If
                Conto.GetNextRow()
            Loop
            ' Ricalcola Formule
            TotaliBilancio.FieldName = "Importo"
            ' Nothing in this method resets the flag, so it stays True for every later formula
            ' pass of this call.
            TotaliBilancio.UsaValoriContoManuali = True
            TotaliBilancio.TipoImporto = AppObject.Analizzatore.TipiImporto.PRIMA_DIVISA
            BilanciFormule.MoveToFirst()
            Do While Not BilanciFormule.NoMoreRows
                CampoTotali(0) = BilanciFormule("Conto")
                CampoTotali(1) = BilanciFormule("Sottoconto")
                Formula = BilanciFormule("Formula")
                TotaliBilancio.Analizza(Formula)
                RisultatoFormula = SetRisultato(TotaliBilancio.Risultato, TotaliBilancio.Errore)
                ' Imposta formula per l'importo specificato
                RigheConti.SeekRow(CampoTotali)
                If Not RigheConti.GetCurrentRow Is Nothing Then
                    ' The check reads the RettificaImporto column of RigheConti itself, not the
                    ' variation table. A target with a non-null, non-zero value there keeps its
                    ' Importo, and any other target takes the formula result.
                    If Not (RigheConti("RettificaImporto") IsNot DBNull.Value AndAlso RigheConti("RettificaImporto") <> 0) Then
                        RigheConti("Importo") = RisultatoFormula
                    End If
                End If
                BilanciFormule.GetNextRow()
            Loop
        End If

        ''-----------------------------------------------------------------------------
        '' Attribuisce la differenza di arrotondamento agli arrotondamenti
        '' di conto economico dell'aggregato
        ''------------------------------------------------------------------------------
        CampoTotali(0) = ChiaveParametriAccomuna(4, 0)
        CampoTotali(1) = ChiaveParametriAccomuna(4, 1)
        RigheConti.SeekRow(CampoTotali)
        If Not RigheConti.GetCurrentRow Is Nothing Then
            ' TotaleConto is the drift between the once-rounded figure and entry 4's amount now.
            ' Example: TotalePNAZZ 1000 and a current 1002 give -2, so the Dare CE rounding line
            ' is chosen; a cost line ("C") then gains 2, and a revenue line ("R") loses 2. If
            ' entry 4 is 0 or missing, TotaleConto stays 0 and nothing is booked.
            If RigheConti("Importo") <> 0 Then
                TotaleConto = TotalePNAZZ - RigheConti("Importo")
            End If
        End If
        If TotaleConto <> 0 Then
            CampoTotali(0) = ChiaveParametriAccomuna(IIf(TotaleConto < 0, ParametriRigheBilancio.IndiceParametro.Arrotondamenti_Dare_CE_Aggregato, ParametriRigheBilancio.IndiceParametro.Arrotondamenti_Avere_CE_Aggregato), 0)
            CampoTotali(1) = ChiaveParametriAccomuna(IIf(TotaleConto < 0, ParametriRigheBilancio.IndiceParametro.Arrotondamenti_Dare_CE_Aggregato, ParametriRigheBilancio.IndiceParametro.Arrotondamenti_Avere_CE_Aggregato), 1)
            RigheSottoConti.SeekRow(CampoTotali)
            If Not RigheSottoConti.GetCurrentRow Is Nothing Then
                ' A line of any other TipoConto keeps its Importo, though its AppImporto is still
                ' rebuilt below.
                If RigheSottoConti("TipoConto") = "C" Then ' Visualizzazione costi positiva
                    RigheSottoConti("Importo") += TotaleConto * -1
                ElseIf RigheSottoConti("TipoConto") = "R" Then ' Visualizzazione ricavi positiva
                    RigheSottoConti("Importo") += TotaleConto
                End If
                RigheSottoConti("AppImporto") = RigheSottoConti("Importo") * ConsideraSomma(RigheSottoConti("Somma"))
                ' Only the Sottoconto part changes, so this seeks the rounding line's
                ' account-level row, then re-sums and rounds it from its sub-accounts.
                CampoTotali(1) = "000"
                RigheConti.SeekRow(CampoTotali)
                If Not RigheConti.GetCurrentRow Is Nothing Then
                    RigheConti("Importo") = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, RigheSottoConti.Compute("SUM(AppImporto)", "Conto = '" & RigheConti("Conto") & "'"), IIf((RigheConti("Decimali") Is DBNull.Value) OrElse (RigheConti("Decimali") < 0), CifreDecimaliC, RigheConti("Decimali")))
                    If RigheConti("Importo") Is DBNull.Value Then RigheConti("Importo") = 0
                End If
                ''-----------------------------------------
                '' Modifica Formule
                ''-----------------------------------------
                TotaliBilancio.TipoImporto = AppObject.Analizzatore.TipiImporto.PRIMA_DIVISA
                BilanciFormule.MoveToFirst()
                Do While Not BilanciFormule.NoMoreRows
                    CampoTotali(0) = BilanciFormule("Conto")
                    CampoTotali(1) = BilanciFormule("Sottoconto")
                    Formula = BilanciFormule("Formula")
                    TotaliBilancio.Analizza(Formula)
                    RisultatoFormula = SetRisultato(TotaliBilancio.Risultato, TotaliBilancio.Errore)
                    ' Imposta formula per l'importo specificato
                    RigheConti.SeekRow(CampoTotali)
                    If Not RigheConti.GetCurrentRow Is Nothing Then
                        RigheConti("Importo") = RisultatoFormula
                    End If
                    BilanciFormule.GetNextRow()
                Loop
            End If
        End If

        ''-----------------------------------------------------------------------------------
        '' Imposta l'utile o la perdita d'esercizio nel patrimonio netto
        ''-----------------------------------------------------------------------------------
        CampoTotali(0) = ChiaveParametriAccomuna(4, 0)
        CampoTotali(1) = ChiaveParametriAccomuna(4, 1)
        RigheConti.SeekRow(CampoTotali)
        If Not RigheConti.GetCurrentRow Is Nothing Then
            ' A positive amount at entry 4 selects the profit line, and anything else, 0 included,
            ' selects the loss line. The amount is copied with its sign, so a result of -500 goes
            ' to the loss line as -500, and that line's Somma decides how it counts in AppImporto.
            CampoTotali(0) = ChiaveParametriAccomuna(IIf(RigheConti("Importo") > 0, ParametriRigheBilancio.IndiceParametro.Utile_PN, ParametriRigheBilancio.IndiceParametro.Perdita_PN), 0)
            CampoTotali(1) = ChiaveParametriAccomuna(IIf(RigheConti("Importo") > 0, ParametriRigheBilancio.IndiceParametro.Utile_PN, ParametriRigheBilancio.IndiceParametro.Perdita_PN), 1)
            RigheSottoConti.SeekRow(CampoTotali)
            If Not RigheSottoConti.GetCurrentRow Is Nothing Then
                RigheSottoConti("Importo") = RigheConti("Importo")
                RigheSottoConti("AppImporto") = RigheSottoConti("Importo") * ConsideraSomma(RigheSottoConti("Somma"))
            End If
            ' The Conto part still holds the profit or loss line's Conto even when that
            ' sub-account was not found, so its account-level row is re-summed in either case.
            CampoTotali(1) = "000"
            RigheConti.SeekRow(CampoTotali)
            If Not RigheConti.GetCurrentRow Is Nothing Then
                RigheConti("Importo") = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, RigheSottoConti.Compute("SUM(AppImporto)", "Conto = '" & RigheConti("Conto") & "'"), IIf((RigheConti("Decimali") Is DBNull.Value) OrElse (RigheConti("Decimali") < 0), CifreDecimaliC, RigheConti("Decimali")))
                If RigheConti("Importo") Is DBNull.Value Then RigheConti("Importo") = 0
            End If
        End If

        TotaliBilancio.TipoImporto = AppObject.Analizzatore.TipiImporto.PRIMA_DIVISA
        BilanciFormule.MoveToFirst()
        Do While Not BilanciFormule.NoMoreRows
            CampoTotali(0) = BilanciFormule("Conto")
            CampoTotali(1) = BilanciFormule("Sottoconto")
            Formula = BilanciFormule("Formula")
            TotaliBilancio.Analizza(Formula)
            RisultatoFormula = SetRisultato(TotaliBilancio.Risultato, TotaliBilancio.Errore)
            ' Imposta formula per l'importo specificato
            RigheConti.SeekRow(CampoTotali)
            If Not RigheConti.GetCurrentRow Is Nothing Then
                RigheConti("Importo") = RisultatoFormula
            End If
            BilanciFormule.GetNextRow()
        Loop


        ''-------------------------------------------------------------------------------
        ' Aggiorna il risultato d'esercizio dell'aggregato 
        ''-------------------------------------------------------------------------------
        CampoTotali(0) = ChiaveParametriAccomuna(1, 0)
        CampoTotali(1) = ChiaveParametriAccomuna(1, 1)
        RigheConti.SeekRow(CampoTotali)

        If Not RigheConti.GetCurrentRow Is Nothing Then
            TotaleBilancio = RigheConti("Importo")
        End If

        ''-------------------------------------------------------------------------------
        ' Arrotonda il totale dello Stato Patrimoniale
        ''-------------------------------------------------------------------------------
        CampoTotali(0) = ChiaveParametriAccomuna(2, 0)
        CampoTotali(1) = ChiaveParametriAccomuna(2, 1)
        RigheConti.SeekRow(CampoTotali)

        If Not RigheConti.GetCurrentRow Is Nothing Then
            TotaleBilancio -= RigheConti("Importo")
        End If

        If TotaleBilancio <> 0 Then
            ' Example: entry 1 at 5000.01 and entry 2 at 5000.00 give 0.01, so the Avere SP
            ' rounding line is chosen. If that line is of type "A" its Importo drops by 0.01, and
            ' if it is "P" or "N" it rises by 0.01. A negative difference picks the Dare SP line
            ' instead.
            CampoTotali(0) = ChiaveParametriAccomuna(IIf(TotaleBilancio > 0, ParametriRigheBilancio.IndiceParametro.Arrotondamenti_Avere_SP_Aggregato, ParametriRigheBilancio.IndiceParametro.Arrotondamenti_Dare_SP_Aggregato), 0)
            CampoTotali(1) = ChiaveParametriAccomuna(IIf(TotaleBilancio > 0, ParametriRigheBilancio.IndiceParametro.Arrotondamenti_Avere_SP_Aggregato, ParametriRigheBilancio.IndiceParametro.Arrotondamenti_Dare_SP_Aggregato), 1)
            RigheSottoConti.SeekRow(CampoTotali)
            If Not RigheSottoConti.GetCurrentRow Is Nothing Then
                If RigheSottoConti("TipoConto") = "A" Then ' Visualizzazione attività positiva
                    RigheSottoConti("Importo") += TotaleBilancio * -1
                ElseIf RigheSottoConti("TipoConto") = "P" Or RigheSottoConti("TipoConto") = "N" Then ' Visualizzazione passività negativo
                    RigheSottoConti("Importo") += TotaleBilancio
                End If
                RigheSottoConti("AppImporto") = RigheSottoConti("Importo") * ConsideraSomma(RigheSottoConti("Somma"))
                ' As with the income-statement rounding, only the Sottoconto part changes, so the
                ' rounding line's own account-level row is re-summed and rounded.
                CampoTotali(1) = "000"
                RigheConti.SeekRow(CampoTotali)
                If Not RigheConti.GetCurrentRow Is Nothing Then
                    RigheConti("Importo") = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, RigheSottoConti.Compute("SUM(AppImporto)", "Conto = '" & RigheConti("Conto") & "'"), IIf((RigheConti("Decimali") Is DBNull.Value) OrElse (RigheConti("Decimali") < 0), CifreDecimaliC, RigheConti("Decimali")))
                    If RigheConti("Importo") Is DBNull.Value Then RigheConti("Importo") = 0
                End If
                ''-----------------------------------------
                '' Modifica Formule
                ''-----------------------------------------
                TotaliBilancio.TipoImporto = AppObject.Analizzatore.TipiImporto.PRIMA_DIVISA
                ' Last formula pass, run only when a balance-sheet difference was booked; when
                ' TotaleBilancio is 0, the amounts from the previous pass stand.
                BilanciFormule.MoveToFirst()
                Do While Not BilanciFormule.NoMoreRows
                    CampoTotali(0) = BilanciFormule("Conto")
                    CampoTotali(1) = BilanciFormule("Sottoconto")
                    Formula = BilanciFormule("Formula")
                    TotaliBilancio.Analizza(Formula)
                    RisultatoFormula = SetRisultato(TotaliBilancio.Risultato, TotaliBilancio.Errore)
                    ' Imposta formula per l'importo specificato
                    RigheConti.SeekRow(CampoTotali)
                    If Not RigheConti.GetCurrentRow Is Nothing Then
                        RigheConti("Importo") = RisultatoFormula
                    End If
                    BilanciFormule.GetNextRow()
                Loop
            End If
        End If

    End Sub


End Class

End Namespace
