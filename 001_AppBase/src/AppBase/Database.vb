' Provides balance-sheet row data in two ways. A table wrapper joins base rows with their adjusted
' values and translated descriptions. An enumerator merges several DataViews, keyed by integer
' BilancioID, into one stream ascending by Conto and Sottoconto, skipping keys repeated across
' views. Read positions and the last key live in the instance, so Reset must run before walking it
' again.
Imports AppDb.DataBase
Imports AppObject

Namespace AppBase

Public Class BilanciRigheRettificateTrad
	Inherits AppDb.AppDbTable

	Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
		MyBase.New(DataAdapterConn, Name)

		' Left outer joins keep every BR row even when no adjusted or translated row exists; those
		' columns then come back null.
		MyBase.FromString = "(BilanciRighe BR LEFT OUTER JOIN BilanciRigheRettificate BRR ON BR.BilancioID=BRR.BilancioID AND BR.Conto=BRR.Conto AND BR.SottoConto=BRR.SottoConto) LEFT OUTER JOIN BilanciTraduzioni BRT ON BR.BilancioID=BRT.BilancioID AND BR.Conto=BRT.Conto AND BR.SottoConto=BRT.SottoConto"
		FieldsNameList = "BR.BilancioID" & _
										 ",BR.Conto" & _
										 ",BR.Sottoconto" & _
										 ",BR.TipoConto" & _
										 ",BR.Importo" & _
										 ",BR.ImportoSD" & _
										 ",BR.Percentuale" & _
										 ",BRR.Importo AS ImportoRett" & _
										 ",BRR.ImportoSD AS ImportoSDRett" & _
										 ",BRR.Percentuale AS PercentualeRett" & _
										 ",BRT.Descrizione AS Descrizione" & _
										 ",BR.CodStile" & _
										 ",BR.Decimali" & _
										 ",BR.DecimaliSD" & _
										 ",BR.NaturaConto"
		KeyFieldsList = "BilancioID,Conto,Sottoconto"

	End Sub

	Public ReadOnly Property FromString() As String
		Get
			FromString = MyBase.FromString
		End Get
	End Property

	Public Function GetDataTable() As DataTable
		GetDataTable = MyBase.GetIntDataTable
	End Function

End Class


Public Class FusioneDatiBilancio
	Implements IEnumerator, IEnumerable

	' Unisce i DataViews presenti in una tabella Hash
	Private prvDatiBil As Hashtable
	''' <summary>
	''' Maps each view's key to the index of its next unread row.
	''' </summary>
	Private DatiBilPos As Hashtable
	Private CurrDataRow As DataRow
	Private LastConto As String
	Private LastSottoconto As String

	Public Sub New(ByRef DatiBilancio As Hashtable)
		Dim Key As Object

		' Costruisce una tabella con le posizioni correnti
		DatiBilPos = New Hashtable(DatiBilancio.Count)
		For Each Key In DatiBilancio.Keys
			DatiBilPos.Add(Key, 0)
		Next Key

		prvDatiBil = DatiBilancio
	End Sub

	Public ReadOnly Property Current() As Object Implements IEnumerator.Current
		Get
			Current = CurrDataRow
		End Get
	End Property

	Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
		Dim CurrID As Integer
		Dim CurrConto As String
		Dim CurrSottoconto As String
		Dim TroveatoCorrente As Boolean
		Dim TempDataView As DataView
		Dim Key As Object

		Try
			TroveatoCorrente = False
			For Each Key In prvDatiBil.Keys
				CurrID = Key
				TempDataView = prvDatiBil(CurrID)

				If DatiBilPos(CurrID) < TempDataView.Count Then
					' Steps past a row carrying the key just emitted, so a key present in several
					' views is returned only once.
					If TempDataView(DatiBilPos(CurrID))("Conto") = LastConto AndAlso TempDataView(DatiBilPos(CurrID))("Sottoconto") = LastSottoconto Then
						DatiBilPos(CurrID) += 1
					End If

					' Takes the row if its key is above the last one and below the best candidate
					' so far; on a tie the view met first in hashtable order wins. Example: after
					' (10,1), views sitting at (10,3) and (10,2) yield (10,2).
					If DatiBilPos(CurrID) < TempDataView.Count AndAlso _
								( _
									TempDataView(DatiBilPos(CurrID))("Conto") > LastConto OrElse _
									( _
										TempDataView(DatiBilPos(CurrID))("Conto") = LastConto AndAlso _
										TempDataView(DatiBilPos(CurrID))("Sottoconto") > LastSottoconto _
									) _
								) AndAlso _
								Not ( _
									Not CurrConto Is Nothing AndAlso _
									TempDataView(DatiBilPos(CurrID))("Conto") >= CurrConto AndAlso _
									( _
										TempDataView(DatiBilPos(CurrID))("Conto") <> CurrConto OrElse _
										TempDataView(DatiBilPos(CurrID))("Sottoconto") >= CurrSottoconto _
									) _
								) Then

						CurrDataRow = TempDataView(DatiBilPos(CurrID)).Row
						CurrConto = CurrDataRow("Conto")
						CurrSottoconto = CurrDataRow("Sottoconto")
						TroveatoCorrente = True
					End If
				End If
			Next Key
			If TroveatoCorrente Then
				LastConto = CurrConto
				LastSottoconto = CurrSottoconto

				' Advances the winning view, found through the row's BilancioID, which must equal
				' that view's hashtable key.
				DatiBilPos(CurrDataRow("BilancioID")) += 1
			End If

		Catch ex As Exception

			MsgBox(ex)
		End Try

		MoveNext = TroveatoCorrente

	End Function

	Public Sub Reset() Implements IEnumerator.Reset
		Dim Key As Object

		' Keys are copied because assigning values while enumerating the Hashtable's own Keys
		' would invalidate that enumeration.
		For Each Key In New ArrayList(DatiBilPos.Keys)
			DatiBilPos(CInt(Key)) = 0
		Next Key
		CurrDataRow = Nothing
		LastConto = Nothing
		LastSottoconto = Nothing
	End Sub

	Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
		' Returns the same instance, so repeated or nested For Each loops share one position.
		GetEnumerator = Me
	End Function

End Class

End Namespace
