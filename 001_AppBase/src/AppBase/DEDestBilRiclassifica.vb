' Loads the destination side of a reclassification: the lines of a balance (BilanciRighe) or of a
' structure (StruttureRighe), with their description in the chosen translation. It flags each line
' that a rule of the chosen rule set targets while that rule's source account is missing from the
' origin balance or structure. The constructor builds the query pieces and binds their parameters.
' GetTable fills the internal DataTable, and the RowChanged handler turns the ContoMancante flag
' into a FormatCond value as rows arrive. Callers read the filled table through GetDataTable after
' GetTable.
Imports AppDb

Namespace AppBase
	Public Class DEDestBilRiclassifica
		Inherits AppDb.AppDbTable

		''' <summary>
		''' Chooses which rows are loaded: Conto keeps only account rows (Sottoconto '000') and
		''' SottoConto keeps only the sub-account rows. It also decides whether the missing-source
		''' match uses Conto alone or Conto and Sottoconto.
		''' </summary>
		Public Enum TipoConto
			Conto
			SottoConto
		End Enum

		''' <summary>
		''' IsChanging stops the RowChanged handler from reacting to its own edits; IsFillingTable
		''' is True only while GetTable is loading rows, so the handler knows to accept those edits.
		''' </summary>
		Dim IsChanging As Boolean = False
		Dim IsFillingTable As Boolean = False
		Private WithEvents CurrTable As DataTable

		''' <summary>
		''' Balance-only shortcut with Struttura False: CodiceBilancio is passed both as the balance
		''' to load and as the reclassification code.
		''' </summary>
		Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal CodiceBilancio As Integer, ByVal CodTraduzione As Integer, ByVal TipoConto As TipoConto, ByVal CodiceOrigine As Integer)
			Me.New(DataAdapterConn, Name, False, CodiceBilancio, CodTraduzione, TipoConto, CodiceBilancio, CodiceOrigine)
		End Sub

		Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal Struttura As Boolean, ByVal Codice As Integer, ByVal CodTraduzione As Integer, ByVal TipoConto As TipoConto, ByVal CodiceRiclassifica As Integer, CodiceOrigine As Integer)
			MyBase.New(DataAdapterConn, Name)

			If Struttura = False Then
				If TipoConto = TipoConto.Conto Then
					' SRC lists the destination accounts of rule set Codice=? whose source
					' account/sub-account pair has no row in the origin balance, so after the LEFT
					' JOIN SRC.ContoDest (exposed as ContoMancante) is non-null only on those
					' lines. DISTINCT keeps a line from repeating once per rule, and joining on
					' Conto alone means a rule into any sub-account flags the account row.
					Me.FromString = "(BilanciRighe BR LEFT OUTER JOIN " _
					& " (SELECT * FROM BilanciTraduzioni WHERE CodTraduzione = ?) BT" _
					& " ON (BR.BilancioID=BT.BilancioID AND BR.Conto=BT.Conto AND BR.SottoConto=BT.SottoConto)) LEFT OUTER JOIN" _
					& " (SELECT DISTINCT ContoDest FROM BilanciRiclassifiche WHERE NOT EXISTS (SELECT * FROM BilanciRighe WHERE BilancioID=? AND Conto=ContoSrc AND Sottoconto=SottocontoSrc) AND Codice=?) SRC" _
					& " ON BR.Conto=SRC.ContoDest"

					Me.WhereString = "BR.BilancioID=? AND BR.Sottoconto='000'"
				ElseIf TipoConto = TipoConto.SottoConto Then
					' Same check at sub-account level: a line is flagged only when a rule targets
					' its exact Conto and Sottoconto pair.
					Me.FromString = "(BilanciRighe BR LEFT OUTER JOIN " _
					& " (SELECT * FROM BilanciTraduzioni WHERE CodTraduzione = ?) BT" _
					& " ON (BR.BilancioID=BT.BilancioID AND BR.Conto=BT.Conto AND BR.SottoConto=BT.SottoConto)) LEFT OUTER JOIN" _
					& " (SELECT DISTINCT ContoDest,SottocontoDest FROM BilanciRiclassifiche WHERE NOT EXISTS (SELECT * FROM BilanciRighe WHERE BilancioID=? AND Conto=ContoSrc AND Sottoconto=SottocontoSrc) AND Codice=?) SRC" _
					& " ON BR.Conto=SRC.ContoDest AND BR.Sottoconto=SRC.SottocontoDest"

					Me.WhereString = "BR.BilancioID=? AND BR.Sottoconto<>'000'"
				Else
					Me.WhereString = "BR.BilancioID=?"
				End If

				Me.KeyFieldsList = "Conto,Sottoconto"
				Me.FieldsNameList = "BR.BilancioID,BR.Conto AS Conto,BR.Sottoconto AS Sottoconto," _
				& "BT.Descrizione AS Descrizione,CodTraduzione,TipoConto,Parametro,Importo,ImportoSD,CodStile,0 AS FormatCond,SRC.ContoDest AS ContoMancante"
				Me.OrderFieldsList = "Conto,Sottoconto"

				' The Param indexes follow the order of the ? marks: the translation code in BT,
				' the origin code in NOT EXISTS, the rule set in SRC, then the code in
				' WhereString. Any reordering of the SQL must be mirrored here.
				Me.Param(0) = CodTraduzione
				Me.Param(1) = CodiceOrigine
				Me.Param(2) = CodiceRiclassifica
				Me.Param(3) = Codice
			Else
				If TipoConto = TipoConto.Conto Then
					Me.FromString = "(StruttureRighe BR LEFT OUTER JOIN " _
					& " (SELECT * FROM StruttureRigheTrad WHERE CodTraduzione = ?) BT" _
					& " ON (BR.Codice=BT.Codice AND BR.Conto=BT.Conto AND BR.SottoConto=BT.SottoConto)) LEFT OUTER JOIN" _
					& " (SELECT DISTINCT ContoDest FROM StruttureRiclassifiche WHERE NOT EXISTS (SELECT * FROM StruttureRighe WHERE Codice=? AND Conto=ContoSrc AND Sottoconto=SottocontoSrc) AND Codice=?) SRC" _
					& " ON BR.Conto=SRC.ContoDest"

					Me.WhereString = "BR.Codice=? AND BR.Sottoconto='000'"
				ElseIf TipoConto = TipoConto.SottoConto Then
					Me.FromString = "(StruttureRighe BR LEFT OUTER JOIN " _
					& " (SELECT * FROM StruttureRigheTrad WHERE CodTraduzione = ?) BT" _
					& " ON (BR.Codice=BT.Codice AND BR.Conto=BT.Conto AND BR.SottoConto=BT.SottoConto)) LEFT OUTER JOIN" _
					& " (SELECT DISTINCT ContoDest,SottocontoDest FROM StruttureRiclassifiche WHERE NOT EXISTS (SELECT * FROM StruttureRighe WHERE Codice=? AND Conto=ContoSrc AND Sottoconto=SottocontoSrc) AND Codice=?) SRC" _
					& " ON BR.Conto=SRC.ContoDest AND BR.Sottoconto=SRC.SottocontoDest"

					Me.WhereString = "BR.Codice=? AND BR.Sottoconto<>'000'"
				Else
					Me.WhereString = "BR.Codice=?"
				End If

				Me.KeyFieldsList = "Conto,Sottoconto"
				' Structure lines carry no amounts, so Importo and ImportoSD are fixed at 0, and
				' Codice is renamed BilancioID so both modes expose the same columns.
				Me.FieldsNameList = "BR.Codice AS BilancioID,BR.Conto AS Conto,BR.Sottoconto AS Sottoconto," _
				& "BT.Descrizione AS Descrizione,CodTraduzione,TipoConto,Parametro,0 AS Importo,0 AS ImportoSD,CodStile,0 AS FormatCond,SRC.ContoDest AS ContoMancante"
				Me.OrderFieldsList = "Conto,Sottoconto"

				Me.Param(0) = CodTraduzione
				Me.Param(1) = CodiceOrigine
				Me.Param(2) = CodiceRiclassifica
				Me.Param(3) = Codice
			End If

			' Holding the internal table in this WithEvents field is what connects
			' CurrTable_RowChanged to the rows GetTable loads.
			CurrTable = MyBase.GetIntDataTable
		End Sub

		Public Overrides Function GetTable() As Object
			IsFillingTable = True

			GetTableSchema()
			' FormatCond comes from a constant in the select list, so it is made writable after
			' the schema is read, letting the handler assign it.
			MyBase.GetIntDataTable.Columns("FormatCond").ReadOnly = False

			MyBase.GetTable()
			IsFillingTable = False

			' Returns Nothing; the filled table is reached through GetDataTable.
			Return Nothing
		End Function

		Public Function GetDataTable() As DataTable
			Return GetIntDataTable()
		End Function

		Private Sub CurrTable_RowChanged(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs) Handles CurrTable.RowChanged

			' Only additions and edits are handled, and only outside the handler itself, because
			' the assignment below and AcceptChanges raise RowChanged again.
			If IsChanging = False And (e.Action = DataRowAction.Add Or e.Action = DataRowAction.Change) Then
				IsChanging = True
				Try
					If Not IsDBNull(e.Row("ContoMancante")) Then
						' A line with a missing-source rule gets FormatCond 1; every other line
						' keeps the 0 from the query.
						e.Row("FormatCond") = 1
					End If
				Catch ex As Exception
					MsgBox(ex.ToString)
				End Try

				If IsFillingTable Then
					' While loading, the handler's edit is accepted, so freshly loaded rows stay
					' Unchanged and are not seen as pending updates.
					e.Row.AcceptChanges()
				End If

				IsChanging = False
			End If
		End Sub
	End Class
End Namespace
