' Loads the source side of a reclassification: the lines of a balance or structure with their
' translated description. Each line is joined to a count of the rules in the chosen set that use
' it as source and, at sub-account level, to the sum of those rules' Regola. The constructor
' builds and binds the query, GetTable fills the internal table, and the RowChanged handler turns
' the count and sum into a FormatCond value for each row. DeleteRows separately removes structure
' rules whose destination line has no matching row.
Imports AppDb

Namespace AppBase
	Public Class DESrcBilRiclassifica
		Inherits AppDbTable

		Public Enum TipoConto
			Conto
			SottoConto
		End Enum

		''' <summary>
		''' IsChanging blocks the handler from re-entering on its own edits, and IsFillingTable
		''' marks the span of GetTable's load.
		''' </summary>
		Dim IsChanging As Boolean = False
		Dim IsFillingTable As Boolean = False
		Private WithEvents CurrTable As DataTable
		''' <summary>
		''' Built once on the constructor's connection and reused by each DeleteRows call.
		''' </summary>
		Private DeleteCmd As AppDbCommand

		''' <summary>
		''' Balance-only shortcut: CodiceBilancio is both the balance to load and the rule set code.
		''' </summary>
		Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal CodiceBilancio As Integer, ByVal CodTraduzione As Integer, ByVal TipoConto As TipoConto)
			Me.New(DataAdapterConn, Name, False, CodiceBilancio, CodTraduzione, TipoConto, CodiceBilancio)
		End Sub

		Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal Struttura As Boolean, ByVal Codice As Integer, ByVal CodTraduzione As Integer, ByVal TipoConto As TipoConto, ByVal CodiceRiclassifica As Integer)
			MyBase.New(DataAdapterConn, Name)

			DeleteCmd = New AppDbCommand(DataAdapterConn.ProviderType)
			DeleteCmd.Connection = DataAdapterConn

			If Struttura = False Then
				If TipoConto = TipoConto.Conto Then
					' Rules are grouped by source account, so NumContiRicl counts how many rules
					' use the account row as source. BilanciamentoRegola is the constant 0 here,
					' so any account row that has rules ends up with FormatCond 1.
					Me.FromString = "(BilanciRighe BR LEFT OUTER JOIN " _
					& " (SELECT * FROM BilanciTraduzioni WHERE CodTraduzione = ?) BT" _
					& " ON (BR.BilancioID=BT.BilancioID AND BR.Conto=BT.Conto AND BR.SottoConto=BT.SottoConto)) LEFT OUTER JOIN" _
					& " (SELECT ContoSrc,COUNT(*) AS NumContiRicl,0 AS BilanciamentoRegola FROM BilanciRiclassifiche" _
					& " WHERE Codice=? GROUP BY ContoSrc) SRC ON BR.Conto=SRC.ContoSrc"

					Me.WhereString = "BR.BilancioID=? AND BR.Sottoconto='000'"
				ElseIf TipoConto = TipoConto.SottoConto Then
					' Grouping by the source pair gives per-sub-account figures. For example, two
					' rules with Regola 1 and -1 give NumContiRicl 2 and BilanciamentoRegola 0.
					Me.FromString = "(BilanciRighe BR LEFT OUTER JOIN " _
					& " (SELECT * FROM BilanciTraduzioni WHERE CodTraduzione = ?) BT" _
					& " ON (BR.BilancioID=BT.BilancioID AND BR.Conto=BT.Conto AND BR.SottoConto=BT.SottoConto)) LEFT OUTER JOIN" _
					& " (SELECT ContoSrc,SottocontoSrc,COUNT(*) AS NumContiRicl,SUM(Regola) AS BilanciamentoRegola FROM BilanciRiclassifiche" _
					& " WHERE Codice=? GROUP BY ContoSrc,SottocontoSrc) SRC ON BR.Conto=SRC.ContoSrc AND BR.Sottoconto=SRC.SottocontoSrc"

					Me.WhereString = "BR.BilancioID=? AND BR.Sottoconto<>'000'"
				Else
					Me.WhereString = "BR.BilancioID=?"
				End If

				Me.KeyFieldsList = "Conto,Sottoconto"
				' Amounts are fixed at 0; NumContiRicl and BilanciamentoRegola come from SRC and
				' are null on lines that no rule uses.
				Me.FieldsNameList = "BR.BilancioID,BR.Conto AS Conto,BR.Sottoconto AS Sottoconto," _
				& "BT.Descrizione AS Descrizione,CodTraduzione,TipoConto,Parametro,0 AS Importo,0 AS ImportoSD,CodStile,NumContiRicl,BilanciamentoRegola,0 AS FormatCond"
				Me.OrderFieldsList = "Conto,Sottoconto"

				' Param(0) feeds the translation filter, Param(1) the rule set in SRC and Param(2)
				' the code in WhereString, matching the order of the ? marks.
				Me.Param(0) = CodTraduzione
				Me.Param(1) = CodiceRiclassifica
				Me.Param(2) = Codice
			Else
				If TipoConto = TipoConto.Conto Then
					Me.FromString = "(StruttureRighe BR LEFT OUTER JOIN " _
					& " (SELECT * FROM StruttureRigheTrad WHERE CodTraduzione = ?) BT" _
					& " ON (BR.Codice=BT.Codice AND BR.Conto=BT.Conto AND BR.SottoConto=BT.SottoConto)) LEFT OUTER JOIN" _
					& " (SELECT ContoSrc,COUNT(*) AS NumContiRicl,0 AS BilanciamentoRegola FROM StruttureRiclassifiche" _
					& " WHERE Codice=? GROUP BY ContoSrc) SRC ON BR.Conto=SRC.ContoSrc"

					Me.WhereString = "BR.Codice=? AND BR.Sottoconto='000'"
				ElseIf TipoConto = TipoConto.SottoConto Then
					Me.FromString = "(StruttureRighe BR LEFT OUTER JOIN " _
					& " (SELECT * FROM StruttureRigheTrad WHERE CodTraduzione = ?) BT" _
					& " ON (BR.Codice=BT.Codice AND BR.Conto=BT.Conto AND BR.SottoConto=BT.SottoConto)) LEFT OUTER JOIN" _
					& " (SELECT ContoSrc,SottocontoSrc,COUNT(*) AS NumContiRicl,SUM(Regola) AS BilanciamentoRegola FROM StruttureRiclassifiche" _
					& " WHERE Codice=? GROUP BY ContoSrc,SottocontoSrc) SRC ON BR.Conto=SRC.ContoSrc AND BR.Sottoconto=SRC.SottocontoSrc"

					Me.WhereString = "BR.Codice=? AND BR.Sottoconto<>'000'"
				Else
					Me.WhereString = "BR.Codice=?"
				End If

				Me.KeyFieldsList = "Conto,Sottoconto"
				Me.FieldsNameList = "BR.Codice AS BilancioID,BR.Conto AS Conto,BR.Sottoconto AS Sottoconto," _
				& "BT.Descrizione AS Descrizione,CodTraduzione,TipoConto,Parametro,0 AS Importo,0 AS ImportoSD,CodStile,NumContiRicl,BilanciamentoRegola,0 AS FormatCond"
				Me.OrderFieldsList = "Conto,Sottoconto"

				Me.Param(0) = CodTraduzione
				Me.Param(1) = CodiceRiclassifica
				Me.Param(2) = Codice
			End If

			' The WithEvents field ties CurrTable_RowChanged to the table GetTable fills.
			CurrTable = MyBase.GetIntDataTable
		End Sub

		Public Overrides Function GetTable() As Object
			IsFillingTable = True

			GetTableSchema()
			' These three columns come from the join or a constant, and the handler assigns all
			' three, so they are made writable before filling.
			MyBase.GetIntDataTable.Columns("FormatCond").ReadOnly = False
			MyBase.GetIntDataTable.Columns("BilanciamentoRegola").ReadOnly = False
			MyBase.GetIntDataTable.Columns("NumContiRicl").ReadOnly = False

			MyBase.GetTable()
			IsFillingTable = False

			Return Nothing
		End Function

		Public Function GetDataTable() As DataTable
			Return GetIntDataTable()
		End Function

		Private Sub CurrTable_RowChanged(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs) Handles CurrTable.RowChanged

			If IsChanging = False And (e.Action = DataRowAction.Add Or e.Action = DataRowAction.Change) Then
				IsChanging = True
				Try
					' Lines that no rule uses come out of the LEFT JOIN with nulls; setting them
					' to 0 lets the comparisons below run.
					If e.Row("BilanciamentoRegola") Is DBNull.Value Then
						e.Row("BilanciamentoRegola") = 0
					End If
					If e.Row("NumContiRicl") Is DBNull.Value Then
						e.Row("NumContiRicl") = 0
					End If

					' FormatCond is 0 when no rule uses the line, 1 when rules exist and their
					' Regola sum is 0, and 2 otherwise; NumContiRicl 3 with BilanciamentoRegola 2
					' gives 2.
					If e.Row("NumContiRicl") = 0 Then
						e.Row("FormatCond") = 0
					ElseIf e.Row("BilanciamentoRegola") = 0 Then
						e.Row("FormatCond") = 1
					Else
						e.Row("FormatCond") = 2
					End If
				Catch ex As Exception
					MsgBox(ex.ToString)
				End Try

				If IsFillingTable Then
					' During loading, the edits above are accepted, so loaded rows stay Unchanged.
					e.Row.AcceptChanges()
				End If

				IsChanging = False
			End If
		End Sub

		''' <summary>
		''' Deletes the rules of set CodiceRiclassifica in StruttureRiclassifiche whose
		''' ContoDest/SottocontoDest pair has no line in StruttureRighe under Codice =
		''' CodiceDestinazione. It runs directly on the database, not through the loaded table, and
		''' returns the count from ExecuteNonQuery.
		''' </summary>
		Public Function DeleteRows(ByVal CodiceRiclassifica As Integer, ByVal CodiceDestinazione As Integer) As Integer
			Dim SQLString As String

			' The first FROM names the table rows are deleted from, and the second FROM builds the
			' join that selects them.
			SQLString = _
			"DELETE FROM StruttureRiclassifiche " & _
			"FROM StruttureRiclassifiche LEFT OUTER JOIN "

			' Of this column list, only Codice, Conto and Sottoconto are used, by the join and the
			' null test.
			SQLString = SQLString & _
			"(SELECT Codice, Conto, Sottoconto, NaturaConto, TipoConto, Parametro, Escludi, Rettifiche, Somma, CodStile, ContoEsterno, Decimali, DecimaliSD, ColonnaStampa, GruppoStampa, VediInConsolid " & _
			"FROM StruttureRighe "
			' The LEFT OUTER JOIN with SR.Codice IS NULL keeps only rules with no matching
			' destination line. For example, a rule into Conto '05', Sottoconto '010' is deleted
			' when that structure has no such line. Both codes are integers written into the text.
			SQLString = SQLString & _
			" WHERE (Codice = " & CodiceDestinazione.ToString & ")) AS SR ON StruttureRiclassifiche.ContoDest = SR.Conto AND StruttureRiclassifiche.SottocontoDest = SR.Sottoconto " & _
			"WHERE (StruttureRiclassifiche.Codice = " & CodiceRiclassifica.ToString & ") " & _
			"AND (SR.Codice IS NULL)"

			DeleteCmd.CommandText = SQLString
			Return DeleteCmd.ExecuteNonQuery()
		End Function
	End Class
End Namespace
