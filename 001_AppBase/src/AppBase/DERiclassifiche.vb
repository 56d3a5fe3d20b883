' Loads the rules of one reclassification set from StruttureRiclassifiche or BilanciRiclassifiche,
' chosen by Struttura, and keys each rule on its set, destination pair and source pair.
Imports AppDb

Namespace AppBase
	Public Class DERiclassifiche
		Inherits AppDb.AppDbTable

		Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal Struttura As Boolean, ByVal CodiceRiclassifica As Integer)
			MyBase.New(DataAdapterConn, Name)

			If Struttura Then
				Me.FromString = "StruttureRiclassifiche"
				Me.KeyFieldsList = "Codice,ContoDest,SottocontoDest,ContoSrc,SottocontoSrc"
			Else
				Me.FromString = "BilanciRiclassifiche"
				Me.KeyFieldsList = "Codice,ContoDest,SottocontoDest,ContoSrc,SottocontoSrc"
			End If

			' The set code is written straight into the filter text.
			Me.WhereString = "Codice=" & CodiceRiclassifica
		End Sub

		Public Function GetDataTable() As DataTable
			Return GetIntDataTable()
		End Function
	End Class
End Namespace
