' Converts a balance's amounts (Importo) into ImportoSD, for balance rows and for intercompany
' rows, and reports the outcome through EsitoGeneraSD. The caller must set the public fields
' before calling: period, balance, structure, both currency codes, their rounding settings, the
' RigheConti/RigheSottoConti row sets, ParametriRigheBilancio and AppEnv. GeneraSD first rounds
' the balance and applies account variations. It then either copies Importo into ImportoSD in the
' database, or converts each sottoconto, sums the sottoconti into conti, re-evaluates formulas and
' posts exchange differences. GeneraIntercompanySD uses the same shortcut test and the same
' conversion rule on Intercompany rows.
Option Explicit On

Imports System.Math
Imports AppObject.Analizzatore
Imports System.Data
Imports AppDb

Namespace AppBase
''' <summary>
''' The only state kept between calls is prvEsitoGeneraSD. Every other input is a public field that
''' the caller fills before calling GeneraSD or GeneraIntercompanySD.
''' </summary>
Public Class Quadratura
	Public PeriodoID As Integer
	Public BilancioID As Integer
	''' <summary>
	''' Passed unchanged to DEVariazioneConti as a filter. The default of -1 is what reaches that
	''' query when the caller never sets it.
	''' </summary>
	Public CodTraduzione As Integer = -1
	Public StrutturaBilancioID As Integer
	''' <summary>
	''' Declared as Object, so SeekRow, Compute, GetDataTable and UpdateFieldsList are bound at run
	''' time. GeneraSD replaces this table's AppImporto and Scarto columns and writes Importo and
	''' ImportoSD back through it.
	''' </summary>
	Public RigheConti As Object
	Public RigheSottoConti As Object
	''' <summary>
	''' Source of the pTmp key table. Each row index holds a Conto in column 0 and a Sottoconto in
	''' column 1, and these are used as seek keys.
	''' </summary>
	Public ParametriRigheBilancio As ParametriRigheBilancio

	Public CodPrimaDivisa As String
	''' <summary>
	''' Passed to ArrotondaBilancio. It must match TipoArrotondamentoSD, together with both pairs of
	''' decimal counts, for the direct-copy shortcut to apply.
	''' </summary>
	Public TipoArrotondamentoPD As AppObject.TipoArrotondamento = AppObject.TipoArrotondamento.Su_Conto
	' Cifre Decimali Conti
	Public CifreDecimaliCPD As Integer = 0
	' Cifre Decimali Sottoconti
	Public CifreDecimaliSCPD As Integer = 0

	''' <summary>
	''' When this equals CodPrimaDivisa, no rate is read from Cambi, so every table rate stays 1.
	''' </summary>
	Public CodSecondaDivisa As String
	Public TipoArrotondamentoSD As AppObject.TipoArrotondamento = AppObject.TipoArrotondamento.Su_Conto
	' Cifre Decimali Conti
	Public CifreDecimaliCSD As Integer = 0
	' Cifre Decimali Sottoconti
	Public CifreDecimaliSCSD As Integer = 0

	Public AppEnv As AppObject.AppEnv

	''' <summary>
	''' Stays -1 until GeneraSD completes. It becomes 0 after the direct-copy shortcut and 1 after
	''' the full conversion. If GeneraSD throws before either exit, it remains -1.
	''' </summary>
	Private prvEsitoGeneraSD As Integer = -1
	Public ReadOnly Property EsitoGeneraSD() As Integer
		Get
			Return prvEsitoGeneraSD
		End Get
	End Property

	''' <summary>
	''' Turns the Somma sign into a multiplier for AppImporto. Any value other than "+" or "-" gives
	''' 0, so that row adds nothing to SUM(AppImporto). For example, ImportoSD 250 with "-" gives
	''' -250.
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

	''' <summary>
	''' Every error type, and any result that CDec cannot convert, gives 0. A formula that fails
	''' therefore writes a rounded 0 into its target conto rather than leaving the old value.
	''' </summary>
	Private Function SetRisultato(ByVal Risultato As Object, ByVal Errore As ErrorType) As Decimal
		If Errore = ErrorType.NO_ERROR Then
			Try
				SetRisultato = CDec(Risultato)
			Catch
				SetRisultato = 0
			End Try
		Else
			Select Case Errore
				Case ErrorType.TYPE_MISMATCH
					SetRisultato = 0

				Case ErrorType.DIVIDE_BY_ZERO
					SetRisultato = 0

				Case Else
					SetRisultato = 0
			End Select
		End If
	End Function

	''' <summary>
	''' Returns True only when every row that sets Decimali or DecimaliSD to something other than -1
	''' has both values non-null and equal. For example, Decimali 2 with DecimaliSD -1 is selected
	''' and differs, so the result is False. A balance with no such rows returns True.
	''' </summary>
	Private Function ChkDecimali(ByVal BilancioID As Integer) As Boolean
		Dim rsBilanciRighe As AppDBBaseClass.BilanciRighe

		rsBilanciRighe = New AppDBBaseClass.BilanciRighe(AppEnv.EnvConnLocal.Conn, "BilanciRighe_ChkDecimali")
		rsBilanciRighe.WhereString = "BilancioID = " & BilancioID.ToString & " AND ((Decimali <> -1 AND NOT Decimali IS NULL) OR (DecimaliSD <> -1 AND NOT DecimaliSD IS NULL))"
		rsBilanciRighe.GetTable()
		rsBilanciRighe.MoveToFirst()
		Do While Not rsBilanciRighe.NoMoreRows
			If IsDBNull(rsBilanciRighe("Decimali")) OrElse IsDBNull(rsBilanciRighe("DecimaliSD")) OrElse rsBilanciRighe("Decimali") <> rsBilanciRighe("DecimaliSD") Then
				' The row set is disposed on the early return as well as at the end.
				rsBilanciRighe.Dispose()
				rsBilanciRighe = Nothing
				Return False
			End If
			rsBilanciRighe.GetNextRow()
		Loop
		rsBilanciRighe.Dispose()
		rsBilanciRighe = Nothing
		Return True
	End Function

	''' <summary>
	''' TipoIntercompany filters both the shortcut UPDATE and the rows loaded for conversion. Only
	''' ImportoSD is written back. EsitoGeneraSD is not touched here.
	''' </summary>
	Public Sub GeneraIntercompanySD(ByVal TipoIntercompany As Integer)
		Dim rsCambi As AppDBBaseClass.Cambi
		' Rates start at 1, so when the codes are equal or Cambi has no row, conversion multiplies
		' or divides by 1. Each row is still rounded to its own decimals.
		Dim mCambio As Decimal = 1
		Dim CambioAP As Decimal = 1
		Dim CambioN As Decimal = 1
		Dim CambioE As Decimal = 1
		Dim CambioO As Decimal = 1
		Dim rsIntercompnay As DEIntercompanyRigheBilancio
		Dim Operatore As Char = "*"
		Dim cmdLocal As AppDb.AppDbCommand

		' The shortcut needs equal codes, equal rounding type, equal conto and sottoconto
		' decimals, and ChkDecimali. If any of these fails with equal codes, the row-by-row
		' conversion runs at rate 1.
		If CodPrimaDivisa = CodSecondaDivisa Then
			If TipoArrotondamentoPD = TipoArrotondamentoSD And CifreDecimaliCPD = CifreDecimaliCSD And CifreDecimaliSCPD = CifreDecimaliSCSD Then

				If ChkDecimali(BilancioID) Then
					cmdLocal = New AppDb.AppDbCommand(AppEnv.EnvConnLocal.Conn.ProviderType)
					cmdLocal.Connection = AppEnv.EnvConnLocal.Conn
					' Copies Importo into ImportoSD directly in the database. The in-memory
					' intercompany rows are never loaded on this path.
					cmdLocal.CommandText = "UPDATE Intercompany SET ImportoSD = Importo WHERE BilancioID = " & BilancioID.ToString & " AND TipoIntercompany = " & TipoIntercompany.ToString
					cmdLocal.ExecuteNonQuery()
					Exit Sub
				End If

			End If
		Else
			rsCambi = New AppDBBaseClass.Cambi(AppEnv.EnvConnGlobal.Conn, "Cambi", PeriodoID, CodPrimaDivisa, CodSecondaDivisa)
			rsCambi.GetTable()

			If rsCambi.NoMoreRows Then
			Else
				' A stored rate of zero is replaced by 1, so "/" never divides by zero and the
				' amount is left unchanged.
				CambioAP = CDec(IIf(rsCambi("CambioAP") = 0, 1, rsCambi("CambioAP")))
				CambioN = CDec(IIf(rsCambi("CambioN") = 0, 1, rsCambi("CambioN")))
				CambioE = CDec(IIf(rsCambi("CambioE") = 0, 1, rsCambi("CambioE")))
				CambioO = CDec(IIf(rsCambi("CambioO") = 0, 1, rsCambi("CambioO")))
				' A null Operatore means "*". Any character other than "/" also multiplies.
				Operatore = CChar(IIf(rsCambi("Operatore") Is DBNull.Value, "*", rsCambi("Operatore")))
			End If

		End If

		rsIntercompnay = New DEIntercompanyRigheBilancio(AppEnv.EnvConnLocal.Conn, "IntercompanySD", BilancioID, TipoIntercompany)
		rsIntercompnay.GetTable()
		rsIntercompnay.MoveToFirst()
		Do While Not rsIntercompnay.NoMoreRows
			' Rows where both amounts are zero are skipped. A zero Importo forces ImportoSD to 0,
			' which clears any stale converted value.
			If rsIntercompnay("Importo") <> 0 Or rsIntercompnay("ImportoSD") <> 0 Then
				If rsIntercompnay("Importo") = 0 Then
					rsIntercompnay("ImportoSD") = 0
				ElseIf rsIntercompnay("Cambio") = 0 Then
					' The table rate is chosen by TipoConto. mCambio is not reset per row, so a
					' TipoConto outside these letters reuses the previous row's rate, or 1 before
					' any match.
					Select Case rsIntercompnay("TipoConto")
						Case "A", "P"
							mCambio = CambioAP
						Case "N"
							mCambio = CambioN
						Case "C", "R"
							mCambio = CambioE
						Case "O"
							mCambio = CambioO
					End Select

					' Example: Importo 1000, rate 1.25, "/" gives 800. That value is rounded to
					' DecimaliSD, or to CifreDecimaliSCSD when DecimaliSD is null or negative.
					If Operatore = "/" Then
						rsIntercompnay("ImportoSD") = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, CDec(rsIntercompnay("Importo") / mCambio), CInt(IIf(rsIntercompnay("DecimaliSD") Is DBNull.Value OrElse rsIntercompnay("DecimaliSD") < 0, CifreDecimaliSCSD, rsIntercompnay("DecimaliSD"))))
					Else
						rsIntercompnay("ImportoSD") = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, CDec(rsIntercompnay("Importo") * mCambio), CInt(IIf(rsIntercompnay("DecimaliSD") Is DBNull.Value OrElse rsIntercompnay("DecimaliSD") < 0, CifreDecimaliSCSD, rsIntercompnay("DecimaliSD"))))
					End If
				Else
					' A nonzero Cambio on the row overrides the table rates whatever its
					' TipoConto, but it still follows Operatore.
					If Operatore = "/" Then
						rsIntercompnay("ImportoSD") = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, CDec(rsIntercompnay("Importo") / rsIntercompnay("Cambio")), CInt(IIf(rsIntercompnay("DecimaliSD") Is DBNull.Value OrElse rsIntercompnay("DecimaliSD") < 0, CifreDecimaliSCSD, rsIntercompnay("DecimaliSD"))))
					Else
						rsIntercompnay("ImportoSD") = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, CDec(rsIntercompnay("Importo") * rsIntercompnay("Cambio")), CInt(IIf(rsIntercompnay("DecimaliSD") Is DBNull.Value OrElse rsIntercompnay("DecimaliSD") < 0, CifreDecimaliSCSD, rsIntercompnay("DecimaliSD"))))
					End If
				End If

			End If
			rsIntercompnay.GetNextRow()
		Loop


		' Writes only the ImportoSD column back for the loaded rows.
		rsIntercompnay.UpdateFieldsList("ImportoSD")
	End Sub

	''' <summary>
	''' The steps are: round on Importo; apply variations and re-evaluate formulas; take the
	''' shortcut or read rates; convert sottoconti with historical overrides; sum into conti;
	''' evaluate formulas; post the CE difference; post the result to Utile_PN or Perdita_PN;
	''' evaluate formulas; post the SP difference; save.
	''' </summary>
	Public Sub GeneraSD()
		Dim rsRigheConti As DataColumn
		Dim rsRigheSottoConti As DataColumn
		Dim rsScartoConti As DataColumn
		Dim rsScartoSottoConti As DataColumn
		Dim rsArrotondaBilanci As ArrotondaBilanci
		Dim rsFormule As AppDBBaseClass.BilanciFormule
		Dim rsCambi As AppDBBaseClass.Cambi
		Dim rsCambioStoricoTeste As AppDBBaseClass.CambioStoricoTeste
		Dim rsCambioStoricoRighe As DECambioStoricoRighe
		Dim Analizzatore As New AnalizzatoreBilancio(AppEnv)
		Dim mCambio As Decimal = 1
		Dim CambioAP As Decimal = 1
		Dim CambioN As Decimal = 1
		Dim CambioE As Decimal = 1
		Dim CambioO As Decimal = 1
		Dim Operatore As Char = "*"
		' A single seek key is reused for every SeekRow on both row sets. Its contents must be
		' reset before each seek.
		Dim AppKey(1) As Object ' 0 = Conto, 1 = Sottoconto
		Dim Risultato As Decimal
		Dim Formula As String
		Dim pTmp(,) As String
		Dim Differenza As Decimal
		Dim ImportoTmp As Decimal
		Dim ImportoSD_RE As Decimal

		Dim Differenza_E_CEDare As Decimal = 0

		' Built from Esercizio followed by the month padded to two digits (month 3 becomes "03"),
		' so the string keeps a fixed length. It is compared as text with DataFine below.
		Dim PeriodoDataFine As String
		Dim Find As DataRow()
		Dim Codice As Integer

		' Collects the historical-rate differences of P and N sottoconti. ImportoSD_RE collects
		' those of A sottoconti.
		Dim AccantonamentiFondoTrattamentodiFineRapportoFondoEspropriazione As Decimal

		Differenza = 0
		prvEsitoGeneraSD = -1


		' Both columns are rebuilt with default 0 on every call, so no AppImporto from an earlier
		' run leaks into the sums. DataColumnCollection.Remove throws when a column is absent, so
		' both tables must already contain AppImporto and Scarto.
		rsRigheSottoConti = New DataColumn("AppImporto", GetType(Decimal))
		rsScartoSottoConti = New DataColumn("Scarto", GetType(Decimal))
		rsRigheSottoConti.DefaultValue = 0
		rsScartoSottoConti.DefaultValue = 0
		RigheSottoConti.GetDataTable.Columns.Remove("AppImporto")
		RigheSottoConti.GetDataTable.Columns.Remove("Scarto")
		RigheSottoConti.GetDataTable.Columns.Add(rsRigheSottoConti)
		RigheSottoConti.GetDataTable.Columns.Add(rsScartoSottoConti)
		rsRigheConti = New DataColumn("AppImporto", GetType(Decimal))
		rsScartoConti = New DataColumn("Scarto", GetType(Decimal))
		rsRigheConti.DefaultValue = 0
		rsScartoConti.DefaultValue = 0
		RigheConti.GetDataTable.Columns.Remove("AppImporto")
		RigheConti.GetDataTable.Columns.Remove("Scarto")
		RigheConti.GetDataTable.Columns.Add(rsRigheConti)
		RigheConti.GetDataTable.Columns.Add(rsScartoConti)

		' Conto formulas are loaded once and re-evaluated in several passes below. Each pass
		' restarts with MoveToFirst.
		rsFormule = New AppDBBaseClass.BilanciFormule(AppEnv.EnvConnLocal.Conn, "BilanciFormule", BilancioID, AppDBBaseClass.BilanciFormule.TipoFormula.Conto)
		rsFormule.GetTable()

		Analizzatore.CodiceBilancio = BilancioID

		' Rounding on the Importo side runs with the PD settings before any ImportoSD is computed.
		' The formula analyser is shared with it as TotaliBilancio.
		rsArrotondaBilanci = New ArrotondaBilanci
		rsArrotondaBilanci.AppEnv = AppEnv
		rsArrotondaBilanci.RigheConti = RigheConti
		rsArrotondaBilanci.RigheSottoConti = RigheSottoConti
		rsArrotondaBilanci.BilanciFormule = rsFormule
		rsArrotondaBilanci.ParametriRigheBilancio = ParametriRigheBilancio
		rsArrotondaBilanci.TotaliBilancio = Analizzatore
		rsArrotondaBilanci.ArrotondaBilancio(TipoArrotondamentoPD, CifreDecimaliCPD, CifreDecimaliSCPD)


		' Variazione Conti - Inizio
		With New DEVariazioneConti(AppEnv.EnvConnLocal.Conn, "VariazioniConti", BilancioID, CodTraduzione, "")
			.GetTable()

			' Formulas are re-evaluated here only if at least one variation exists. Otherwise
			' Importo stays as left by the rounding step.
			If (.GetDataTable.Rows.Count > 0) Then
				.MoveToFirst()
				Do While Not .NoMoreRows
					AppKey(0) = .Item("Conto")
					AppKey(1) = .Item("Sottoconto")

					' SeekRow positions the current row. When the key is not found, GetCurrentRow
					' is Nothing and the variation is skipped.
					RigheConti.SeekRow(AppKey)
					If RigheConti.GetCurrentRow() IsNot Nothing Then
						RigheConti("Importo") = .Item("RettificaImporto")
					End If
					.GetNextRow()
				Loop

				Analizzatore.FieldName = "Importo"
				Analizzatore.UsaValoriContoManuali = True
				Analizzatore.TipoImporto = TipiImporto.PRIMA_DIVISA
				rsFormule.MoveToFirst()

				' Conti
				Do While Not rsFormule.NoMoreRows
					AppKey(0) = rsFormule("Conto")
					AppKey(1) = rsFormule("Sottoconto")
					Formula = rsFormule("Formula")
					Analizzatore.Analizza(Formula)
					Risultato = SetRisultato(Analizzatore.Risultato, Analizzatore.Errore)
					RigheConti.SeekRow(AppKey)
					If RigheConti.GetCurrentRow() IsNot Nothing Then
						' Conti with a nonzero RettificaImporto keep their manual value instead of
						' the formula result.
						If Not (RigheConti("RettificaImporto") IsNot DBNull.Value AndAlso RigheConti("RettificaImporto") <> 0) Then
							RigheConti("Importo") = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, Risultato, CInt(IIf(RigheConti("Decimali") Is DBNull.Value OrElse RigheConti("Decimali") < 0, CifreDecimaliCPD, RigheConti("Decimali"))))
						End If
					End If
					rsFormule.GetNextRow()
				Loop
			End If

		End With
		' Variazione Conti - Fine


		If CodPrimaDivisa = CodSecondaDivisa Then
			' Shortcut: the adjusted Importo is saved first, so the SQL copy that follows reads
			' the updated values. EsitoGeneraSD is set to 0 and no conversion or difference
			' posting happens.
			If TipoArrotondamentoPD = TipoArrotondamentoSD And CifreDecimaliCPD = CifreDecimaliCSD And CifreDecimaliSCPD = CifreDecimaliSCSD Then
				If ChkDecimali(BilancioID) Then
					RigheSottoConti.UpdateFieldsList("Importo")
					RigheConti.UpdateFieldsList("Importo")
					Dim mCmd As New AppDb.AppDbCommand(AppEnv.EnvConnLocal.Conn.ProviderType)
					mCmd.Connection = AppEnv.EnvConnLocal.Conn
					mCmd.CommandText = "UPDATE BilanciRighe SET ImportoSD = Importo WHERE BilancioID = " & BilancioID.ToString
					mCmd.ExecuteNonQuery()
					prvEsitoGeneraSD = 0
					Exit Sub
				End If
			End If
		Else
			rsCambi = New AppDBBaseClass.Cambi(AppEnv.EnvConnGlobal.Conn, "Cambi", PeriodoID, CodPrimaDivisa, CodSecondaDivisa)
			rsCambi.GetTable()

			If rsCambi.NoMoreRows Then
			Else
				CambioAP = CDec(IIf(rsCambi("CambioAP") = 0, 1, rsCambi("CambioAP")))
				CambioN = CDec(IIf(rsCambi("CambioN") = 0, 1, rsCambi("CambioN")))
				CambioE = CDec(IIf(rsCambi("CambioE") = 0, 1, rsCambi("CambioE")))
				CambioO = CDec(IIf(rsCambi("CambioO") = 0, 1, rsCambi("CambioO")))
				Operatore = CChar(IIf(rsCambi("Operatore") Is DBNull.Value, "*", rsCambi("Operatore")))
			End If
		End If
		' Finds the historical-rate code for the current company, structure and currency pair. Its
		' rows are loaded once and searched per sottoconto.
		rsCambioStoricoTeste = New AppDBBaseClass.CambioStoricoTeste(AppEnv.EnvConnGlobal.Conn, "CambioStoricoTeste")
		Codice = rsCambioStoricoTeste.GetCodice(AppEnv.EnvAziende.AziendaCorrente, StrutturaBilancioID, CodPrimaDivisa, CodSecondaDivisa)

		PeriodoDataFine = AppEnv.EnvPeriodi.Esercizio.ToString & AppEnv.EnvPeriodi.Mese.ToString().PadLeft(2, "0"c)

		rsCambioStoricoRighe = New DECambioStoricoRighe(AppEnv.EnvConnGlobal.Conn, "CambioStoricoRighe")
		rsCambioStoricoRighe.WhereString = "CSR.Codice = ?"
		rsCambioStoricoRighe.Param(0) = Codice
		rsCambioStoricoRighe.GetTable()

		RigheSottoConti.MoveToFirst()
		Do While Not RigheSottoConti.NoMoreRows
			' Same skip rule as for intercompany rows. Rows with zero Importo get ImportoSD 0 and
			' keep AppImporto at the column default of 0.
			If RigheSottoConti("Importo") <> 0 Or RigheSottoConti("ImportoSD") <> 0 Then
				If RigheSottoConti("Importo") = 0 Then
					RigheSottoConti("ImportoSD") = 0
				Else
					' The rate is chosen and applied the same way as in GeneraIntercompanySD, with
					' CifreDecimaliSCSD as the fallback for decimals.
					If RigheSottoConti("Cambio") = 0 Then
						Select Case RigheSottoConti("TipoConto")
							Case "A", "P"
								mCambio = CambioAP
							Case "N"
								mCambio = CambioN
							Case "C", "R"
								mCambio = CambioE
							Case "O"
								mCambio = CambioO
						End Select

						If Operatore = "/" Then
							RigheSottoConti("ImportoSD") = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, CDec(RigheSottoConti("Importo") / mCambio), CInt(IIf(RigheSottoConti("DecimaliSD") Is DBNull.Value OrElse RigheSottoConti("DecimaliSD") < 0, CifreDecimaliSCSD, RigheSottoConti("DecimaliSD"))))
						Else
							RigheSottoConti("ImportoSD") = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, CDec(RigheSottoConti("Importo") * mCambio), CInt(IIf(RigheSottoConti("DecimaliSD") Is DBNull.Value OrElse RigheSottoConti("DecimaliSD") < 0, CifreDecimaliSCSD, RigheSottoConti("DecimaliSD"))))
						End If
					Else
						If Operatore = "/" Then
							RigheSottoConti("ImportoSD") = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, CDec(RigheSottoConti("Importo") / RigheSottoConti("Cambio")), CInt(IIf(RigheSottoConti("DecimaliSD") Is DBNull.Value OrElse RigheSottoConti("DecimaliSD") < 0, CifreDecimaliSCSD, RigheSottoConti("DecimaliSD"))))
						Else
							RigheSottoConti("ImportoSD") = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, CDec(RigheSottoConti("Importo") * RigheSottoConti("Cambio")), CInt(IIf(RigheSottoConti("DecimaliSD") Is DBNull.Value OrElse RigheSottoConti("DecimaliSD") < 0, CifreDecimaliSCSD, RigheSottoConti("DecimaliSD"))))
						End If
					End If

					' Sorting by DataFine descending makes Find(0) the latest historical row not
					' after PeriodoDataFine. When such a row exists, its ImportoSD replaces the
					' converted amount.
					Find = rsCambioStoricoRighe.GetDataTable.Select("Conto = '" & RigheSottoConti("Conto").ToString & "' and Sottoconto = '" & RigheSottoConti("Sottoconto").ToString & "' AND DataFine <= '" & PeriodoDataFine & "'", "DataFine desc")
					If Find.Length > 0 Then
						ImportoTmp = CDec(RigheSottoConti("ImportoSD"))
						RigheSottoConti("ImportoSD") = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, CDec(Find(0)("ImportoSD")), CInt(IIf(RigheSottoConti("DecimaliSD") Is DBNull.Value OrElse RigheSottoConti("DecimaliSD") < 0, CifreDecimaliSCSD, RigheSottoConti("DecimaliSD"))))
						' ImportoTmp is the converted amount minus the historical one. For
						' example, 1100 converted and 1080 historical gives 20, added to
						' ImportoSD_RE for type A or to the P/N accumulator otherwise.
						ImportoTmp = ImportoTmp - RigheSottoConti("ImportoSD")

						Select Case RigheSottoConti("TipoConto")
							Case "A"
								ImportoSD_RE = ImportoSD_RE + ImportoTmp
							Case "P", "N"
								AccantonamentiFondoTrattamentodiFineRapportoFondoEspropriazione = AccantonamentiFondoTrattamentodiFineRapportoFondoEspropriazione + ImportoTmp
						End Select

					End If

					' AppImporto holds the signed ImportoSD, which is what the conto sums use.
					RigheSottoConti("AppImporto") = RigheSottoConti("ImportoSD") * ConsideraSomma(RigheSottoConti("Somma"))
				End If
			End If

			' Parametro values 17 to 20 are zeroed on every row, including rows skipped above, so
			' they never contribute to conto sums.
			If RigheSottoConti("Parametro") > 16 And RigheSottoConti("Parametro") < 21 Then
				RigheSottoConti("ImportoSD") = 0
				RigheSottoConti("AppImporto") = 0
			End If
			RigheSottoConti.GetNextRow()
		Loop

		pTmp = ParametriRigheBilancio.GetParametri
		' The row at pTmp(32) is overwritten with the net historical difference. With ImportoSD_RE
		' 20 and the accumulator 5, type A gets 15 and type P or N gets -15.
		AppKey(0) = pTmp(32, 0)
		AppKey(1) = pTmp(32, 1)
		RigheSottoConti.SeekRow(AppKey)
		If RigheSottoConti.GetCurrentRow() IsNot Nothing Then
			Select Case RigheSottoConti("TipoConto")
				Case "A"
					RigheSottoConti("ImportoSD") = ImportoSD_RE - AccantonamentiFondoTrattamentodiFineRapportoFondoEspropriazione
				Case "P", "N"
					RigheSottoConti("ImportoSD") = AccantonamentiFondoTrattamentodiFineRapportoFondoEspropriazione - ImportoSD_RE
			End Select
			RigheSottoConti("AppImporto") = RigheSottoConti("ImportoSD") * ConsideraSomma(RigheSottoConti("Somma"))
		End If

		RigheConti.MoveToFirst()
		Do While Not RigheConti.NoMoreRows
			' Each conto takes the sum of the signed AppImporto of its sottoconti with the same
			' Conto. The DBNull check covers the case where no sottoconto matches.
			RigheConti("ImportoSD") = RigheSottoConti.Compute("SUM(AppImporto)", "Conto = '" & RigheConti("Conto") & "'")
			If RigheConti("ImportoSD") Is DBNull.Value Then
				RigheConti("ImportoSD") = 0
			End If
			' Conto totals are rounded to DecimaliSD, or to CifreDecimaliCSD when DecimaliSD is
			' null or negative.
			RigheConti("ImportoSD") = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, CDec(RigheConti("ImportoSD")), CInt(IIf(RigheConti("DecimaliSD") Is DBNull.Value OrElse RigheConti("DecimaliSD") < 0, CifreDecimaliCSD, RigheConti("DecimaliSD"))))
			RigheConti.GetNextRow()
		Loop


		' Conti
		Analizzatore.FieldName = "ImportoSD"
		Analizzatore.TipoImporto = TipiImporto.SECONDA_DIVISA
		rsFormule.MoveToFirst()
		' This pass runs after the sums so that formula conti see the converted totals. Their
		' results overwrite the summed ImportoSD.
		Do While Not rsFormule.NoMoreRows
			AppKey(0) = rsFormule("Conto")
			AppKey(1) = rsFormule("Sottoconto")
			Formula = rsFormule("Formula")
			Analizzatore.Analizza(Formula)
			Risultato = SetRisultato(Analizzatore.Risultato, Analizzatore.Errore)
			RigheConti.SeekRow(AppKey)
			If RigheConti.GetCurrentRow() IsNot Nothing Then
				RigheConti("ImportoSD") = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, Risultato, CInt(IIf(RigheConti("DecimaliSD") Is DBNull.Value OrElse RigheConti("DecimaliSD") < 0, CifreDecimaliCSD, RigheConti("DecimaliSD"))))
			End If
			rsFormule.GetNextRow()
		Loop

		' The profit-and-loss exchange difference is posted only when the currencies differ, or
		' when they match but the second currency's rounding type is not Su_Conto. The row at
		' pTmp(6) is converted again as one amount, at CambioE or the row's own Cambio and rounded
		' to CifreDecimaliCSD, and the formula-derived ImportoSD is subtracted. For example,
		' Importo 1000 at CambioE 1.1 with "*" gives 1100; if the formulas gave 1099.98, the
		' difference is 0.02.
		If CodPrimaDivisa <> CodSecondaDivisa Or (CodPrimaDivisa = CodSecondaDivisa And TipoArrotondamentoSD <> AppObject.TipoArrotondamento.Su_Conto) Then
			' Determino la Differenza Cambi Dare/Avere nel Conto Economico
			' Dare
			AppKey(0) = pTmp(6, 0)
			' Differenza_E_CEDare stays 0 when this row is missing or both of its amounts are
			' zero, so nothing is posted.
			AppKey(1) = pTmp(6, 1)
			RigheConti.SeekRow(AppKey)
			If RigheConti.GetCurrentRow() IsNot Nothing Then
				If RigheConti("Importo") <> 0 Or RigheConti("ImportoSD") <> 0 Then
					If RigheConti("Cambio") = 0 Then
						If Operatore = "/" Then
							Differenza_E_CEDare = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, CDec(RigheConti("Importo") / CambioE), CifreDecimaliCSD) - RigheConti("ImportoSD")
						Else
							Differenza_E_CEDare = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, CDec(RigheConti("Importo") * CambioE), CifreDecimaliCSD) - RigheConti("ImportoSD")
						End If
					Else
						If Operatore = "/" Then
							Differenza_E_CEDare = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, CDec(RigheConti("Importo") / RigheConti("Cambio")), CifreDecimaliCSD) - RigheConti("ImportoSD")
						Else
							Differenza_E_CEDare = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, CDec(RigheConti("Importo") * RigheConti("Cambio")), CifreDecimaliCSD) - RigheConti("ImportoSD")
						End If
					End If
				End If
			End If

			' A negative difference goes to Differenza_Cambi_Dare_CE and a positive one to
			' Differenza_Cambi_Avere_CE. Type C subtracts it and type R adds it. For example, 0.02
			' on an R row adds 0.02.
			If Differenza_E_CEDare <> 0 Then ' Dare
				AppKey(0) = pTmp(CInt(IIf(Differenza_E_CEDare < 0, AppBase.ParametriRigheBilancio.IndiceParametro.Differenza_Cambi_Dare_CE, AppBase.ParametriRigheBilancio.IndiceParametro.Differenza_Cambi_Avere_CE)), 0)
				AppKey(1) = pTmp(CInt(IIf(Differenza_E_CEDare < 0, AppBase.ParametriRigheBilancio.IndiceParametro.Differenza_Cambi_Dare_CE, AppBase.ParametriRigheBilancio.IndiceParametro.Differenza_Cambi_Avere_CE)), 1)
				RigheSottoConti.SeekRow(AppKey)
				If RigheSottoConti.GetCurrentRow() IsNot Nothing Then
					If RigheSottoConti("TipoConto") = "C" Then
						RigheSottoConti("ImportoSD") = RigheSottoConti("ImportoSD") + (Differenza_E_CEDare * -1)
					ElseIf RigheSottoConti("TipoConto") = "R" Then
						RigheSottoConti("ImportoSD") = RigheSottoConti("ImportoSD") + Differenza_E_CEDare
					End If
					RigheSottoConti("AppImporto") = RigheSottoConti("ImportoSD") * ConsideraSomma(RigheSottoConti("Somma"))

					' AppKey(0) still holds the target sottoconto's Conto, so this seek finds that
					' conto's own row.
					AppKey(1) = "000" ' Calcolo il Conto da Visualizzare
					RigheConti.SeekRow(AppKey)
					If RigheConti.GetCurrentRow() IsNot Nothing Then
						RigheConti("ImportoSD") = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, CDec(RigheSottoConti.Compute("SUM(AppImporto)", "Conto = '" & RigheConti("Conto") & "'")), CInt(IIf(RigheConti("DecimaliSD") Is DBNull.Value OrElse RigheConti("DecimaliSD") < 0, CifreDecimaliCSD, RigheConti("DecimaliSD"))))

						If RigheConti("ImportoSD") Is DBNull.Value Then
							RigheConti("ImportoSD") = 0
						End If

					End If

					' Formulas are re-evaluated so totals that depend on the adjusted conto pick
					' up the difference.
					Analizzatore.TipoImporto = TipiImporto.SECONDA_DIVISA
					rsFormule.MoveToFirst()
					Do While Not rsFormule.NoMoreRows
						AppKey(0) = rsFormule("Conto")
						AppKey(1) = rsFormule("Sottoconto")
						Formula = rsFormule("Formula")
						Analizzatore.Analizza(Formula)
						Risultato = SetRisultato(Analizzatore.Risultato, Analizzatore.Errore)
						RigheConti.SeekRow(AppKey)
						If RigheConti.GetCurrentRow() IsNot Nothing Then
							RigheConti("ImportoSD") = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, Risultato, CInt(IIf(RigheConti("DecimaliSD") Is DBNull.Value OrElse RigheConti("DecimaliSD") < 0, CifreDecimaliCSD, RigheConti("DecimaliSD"))))
						End If
						rsFormule.GetNextRow()
					Loop

				End If
			End If

		End If

		AppKey(0) = pTmp(6, 0)
		AppKey(1) = pTmp(6, 1)
		RigheConti.SeekRow(AppKey)
		If RigheConti.GetCurrentRow() IsNot Nothing Then
			' A positive ImportoSD at pTmp(6) targets Utile_PN. Zero or a negative value targets
			' Perdita_PN. The amount is copied with its sign, and Somma then sets the sign in
			' AppImporto.
			AppKey(0) = pTmp(CInt(IIf(RigheConti("ImportoSD") > 0, AppBase.ParametriRigheBilancio.IndiceParametro.Utile_PN, AppBase.ParametriRigheBilancio.IndiceParametro.Perdita_PN)), 0)
			AppKey(1) = pTmp(CInt(IIf(RigheConti("ImportoSD") > 0, AppBase.ParametriRigheBilancio.IndiceParametro.Utile_PN, AppBase.ParametriRigheBilancio.IndiceParametro.Perdita_PN)), 1)
			RigheSottoConti.SeekRow(AppKey)
			If RigheSottoConti.GetCurrentRow() IsNot Nothing Then
				RigheSottoConti("ImportoSD") = RigheConti("ImportoSD")
				RigheSottoConti("AppImporto") = RigheSottoConti("ImportoSD") * ConsideraSomma(RigheSottoConti("Somma"))
			End If
			AppKey(1) = "000" ' Calcolo il Conto da Visualizzare
			RigheConti.SeekRow(AppKey)

			If RigheConti.GetCurrentRow() IsNot Nothing Then
				' Calcolo il Conto da Visualizzare
				RigheConti("ImportoSD") = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, CDec(RigheSottoConti.Compute("SUM(AppImporto)", "Conto = '" & RigheConti("Conto") & "'")), CInt(IIf(RigheConti("DecimaliSD") Is DBNull.Value OrElse RigheConti("DecimaliSD") < 0, CifreDecimaliCSD, RigheConti("DecimaliSD"))))
				If RigheConti("ImportoSD") Is DBNull.Value Then
					RigheConti("ImportoSD") = 0
				End If
			End If
		End If

		' This full pass refreshes every formula conto after the result posting and before the SP
		' balance check reads pTmp(1) and pTmp(2).
		Analizzatore.TipoImporto = TipiImporto.SECONDA_DIVISA
		rsFormule.MoveToFirst()
		Do While Not rsFormule.NoMoreRows
			AppKey(0) = rsFormule("Conto")
			AppKey(1) = rsFormule("Sottoconto")
			Formula = rsFormule("Formula")
			Analizzatore.Analizza(Formula)
			Risultato = SetRisultato(Analizzatore.Risultato, Analizzatore.Errore)
			RigheConti.SeekRow(AppKey)
			If RigheConti.GetCurrentRow() IsNot Nothing Then
				RigheConti("ImportoSD") = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, Risultato, CInt(IIf(RigheConti("DecimaliSD") Is DBNull.Value OrElse RigheConti("DecimaliSD") < 0, CifreDecimaliCSD, RigheConti("DecimaliSD"))))
			End If
			rsFormule.GetNextRow()
		Loop

		' Inizio - Verifica Sbilancio SP
		If CodPrimaDivisa <> CodSecondaDivisa Or (CodPrimaDivisa = CodSecondaDivisa And TipoArrotondamentoSD <> AppObject.TipoArrotondamento.Su_Conto) Then
			' Differenza is the ImportoSD at pTmp(1) minus that at pTmp(2). If the pTmp(1) row is
			' missing, it starts from the value 0 set at entry.
			AppKey(0) = pTmp(1, 0)
			AppKey(1) = pTmp(1, 1)
			RigheConti.SeekRow(AppKey)
			If RigheConti.GetCurrentRow() IsNot Nothing Then
				Differenza = CDec(RigheConti("ImportoSD"))
			End If
			AppKey(0) = pTmp(2, 0)
			AppKey(1) = pTmp(2, 1)
			RigheConti.SeekRow(AppKey)
			If RigheConti.GetCurrentRow() IsNot Nothing Then
				Differenza = Differenza - RigheConti("ImportoSD")
			End If

			If Differenza <> 0 Then
				' A positive gap goes to Differenza_Cambi_Avere_SP and a negative one to
				' Differenza_Cambi_Dare_SP. Type A subtracts it and types P and N add it. For
				' example, 1000.03 against 1000.00 adds 0.03 to a P row.
				AppKey(0) = pTmp(CInt(IIf(Differenza > 0, AppBase.ParametriRigheBilancio.IndiceParametro.Differenza_Cambi_Avere_SP, AppBase.ParametriRigheBilancio.IndiceParametro.Differenza_Cambi_Dare_SP)), 0)
				AppKey(1) = pTmp(CInt(IIf(Differenza > 0, AppBase.ParametriRigheBilancio.IndiceParametro.Differenza_Cambi_Avere_SP, AppBase.ParametriRigheBilancio.IndiceParametro.Differenza_Cambi_Dare_SP)), 1)
				RigheSottoConti.SeekRow(AppKey)
				If RigheSottoConti.GetCurrentRow() IsNot Nothing Then
					If RigheSottoConti("TipoConto") = "A" Then
						RigheSottoConti("ImportoSD") = RigheSottoConti("ImportoSD") + (Differenza * -1)
					ElseIf RigheSottoConti("TipoConto") = "P" Or RigheSottoConti("TipoConto") = "N" Then
						RigheSottoConti("ImportoSD") = RigheSottoConti("ImportoSD") + Differenza
					End If
					RigheSottoConti("AppImporto") = RigheSottoConti("ImportoSD") * ConsideraSomma(RigheSottoConti("Somma"))

					AppKey(1) = "000" ' Calcolo il Conto da Visualizzare
					RigheConti.SeekRow(AppKey)
					If RigheConti.GetCurrentRow() IsNot Nothing Then
						RigheConti("ImportoSD") = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, CDec(RigheSottoConti.Compute("SUM(AppImporto)", "Conto = '" & RigheConti("Conto") & "'")), CInt(IIf(RigheConti("DecimaliSD") Is DBNull.Value OrElse RigheConti("DecimaliSD") < 0, CifreDecimaliCSD, RigheConti("DecimaliSD"))))

						If RigheConti("ImportoSD") Is DBNull.Value Then
							RigheConti("ImportoSD") = 0
						End If

					End If

					' This re-evaluation is the last one, so the saved conti reflect the SP
					' adjustment.
					Analizzatore.TipoImporto = TipiImporto.SECONDA_DIVISA
					rsFormule.MoveToFirst()
					Do While Not rsFormule.NoMoreRows
						AppKey(0) = rsFormule("Conto")
						AppKey(1) = rsFormule("Sottoconto")
						Formula = rsFormule("Formula")
						Analizzatore.Analizza(Formula)
						Risultato = SetRisultato(Analizzatore.Risultato, Analizzatore.Errore)
						RigheConti.SeekRow(AppKey)
						If RigheConti.GetCurrentRow() IsNot Nothing Then
							RigheConti("ImportoSD") = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, Risultato, CInt(IIf(RigheConti("DecimaliSD") Is DBNull.Value OrElse RigheConti("DecimaliSD") < 0, CifreDecimaliCSD, RigheConti("DecimaliSD"))))
						End If
						rsFormule.GetNextRow()
					Loop

				End If
			End If
		End If
		' Fine - Verifica Sbilancio SP

		RigheSottoConti.UpdateFieldsList("Importo,ImportoSD")
		' These two calls are the only writes this method makes on the conversion path.
		' EsitoGeneraSD becomes 1 only after both return.
		RigheConti.UpdateFieldsList("Importo,ImportoSD")
		prvEsitoGeneraSD = 1
	End Sub

End Class
End Namespace
