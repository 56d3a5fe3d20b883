' Builds a variable table in the local temporary tables for the balance in CodiceBilancio,
' starting from a structure row. The table header is reused or created, and its detail is copied
' from the global connection. Each cell formula is then passed to AnalizzatoreDatiEsterni, which
' may add rows. CodiceBilancio must be set before GeneraTabella is called, and that method saves
' the header, cell and default-row tables together at its end.
Imports System.Windows.Forms
Imports AppDbBaseClass
Imports AppDb
Imports AppObject
Imports System.Data
Imports Microsoft.VisualBasic
Imports ImpExpData

Namespace AppBase
Public Class GeneraTabelleVarDaDatiEsterni
	Private TesteTab As TabelleTeste
	Private RigaDefault As DETabelleRigheCol
	Private CellDataTable As DETabellaCelle
	Private prvAnalizDE As AnalizzatoreDatiEsterni
	Private prvAppEnv As AppEnv
	Private prvLocConn As AppDbConnection
	Private _contatoreTabelle As Contatore

	''' <summary>
	''' Filters the header lookup and is written into CodEntitaColl, so it must be assigned before
	''' GeneraTabella runs.
	''' </summary>
	Public CodiceBilancio As Integer

	Public Sub New(ByRef MyEnv As AppEnv)
		prvAppEnv = MyEnv
		prvLocConn = prvAppEnv.EnvConnLocal.Conn

        TesteTab = New TabelleTeste(prvLocConn, "TestaTabellaVariabile_temp")
        _contatoreTabelle = New Contatore(prvAppEnv.EnvConnGlobal.Conn, "ContatoreTabelle")
        _contatoreTabelle.GetCounter(11)
    End Sub

	Public Sub GeneraTabella(ByVal StrutturaTabella As DataRow)
		Dim cod As Integer
		Dim i As Integer
		Dim j As Integer, offset As Integer, lastoffset As Integer
		Dim key As String
		Dim FieldList() As String = _
			{"CodInterno", "Descrizione", "Tipo", "Natura", "NumRighe", _
			"NumColonne", "Larghezza", "Stile", "RiduzioneCifre", _
			"TraduzioneDefault", "CodEsterno", "TracciatoID", "Sequenza", _
			"TipoVisibilita", "TipoBilRif", "AltezzaRighe", "RuotaInStampa", "EtichettaMax"}
		Dim NewRiga As DataRow, RigheDelta() As DataRow

		TesteTab.WhereString = "CodInterno=? AND CodEntitaColl=" & CodiceBilancio.ToString & " AND Tipo=1"
		TesteTab.Param(0) = StrutturaTabella("CodInterno").ToString
        TesteTab.GetTable(True)
        TesteTab.MoveToFirst()

		' An existing header keeps its Codice, so its old info is deleted and then rebuilt under
		' the same code.
		If Not TesteTab.NoMoreRows Then
			' La tabella di Base esiste: cancello info
			ObjCopy.CancellaTabellaInfo(prvAppEnv.EnvConnLocal.Conn, TesteTab("Codice"))

            cod = TesteTab("Codice")
			For Each key In FieldList
				If key <> "CodEntitaColl" And key <> "Tipo" Then TesteTab(key) = StrutturaTabella(key)
			Next
			TesteTab("Codice") = cod
			TesteTab("CodEntitaColl") = CodiceBilancio
			TesteTab("Tipo") = 1
		Else
            ' A new code is taken from the global table counter, and the header row is inserted
            ' before any detail is copied under that code.
            cod = _contatoreTabelle.GetCounterValue(1)
            TesteTab.GetNewRow()

            For Each key In FieldList
                If key <> "CodEntitaColl" And key <> "Tipo" Then TesteTab(key) = StrutturaTabella(key)
            Next
            TesteTab("Codice") = cod
            TesteTab("CodEntitaColl") = CodiceBilancio
            TesteTab("Tipo") = 1
            TesteTab.Insert()
		End If	

        ' Copies the detail of the structure (its Codice) from the global connection into the
        ' local table identified by cod.
        ObjCopy.CopiaTabellaInfo(prvAppEnv.EnvConnGlobal.Conn, prvAppEnv.EnvConnLocal.Conn, cod, StrutturaTabella("Codice"))

		CellDataTable = New DETabellaCelle(prvLocConn, "TabellaVariabile_temp", TesteTab("TraduzioneDefault"))
		CellDataTable.WhereString = "TC.Codice=?"
		CellDataTable.Param(0) = cod
		CellDataTable.GetTable()

		RigaDefault = New DETabelleRigheCol(prvLocConn, "TabellaRigaDefault_temp", AppDBBaseClass.TabelleRigheCol.Tipo.Riga)
		RigaDefault.WhereString = "Codice=?"
		RigaDefault.Param(0) = cod
		RigaDefault.GetTable()

        prvAnalizDE = New AnalizzatoreDatiEsterni(prvAppEnv, CellDataTable.GetDataTable, RigaDefault.GetDataTable)
        prvAnalizDE.Parameter("TraduzioneDefault") = TesteTab("TraduzioneDefault")
		prvAnalizDE.Parameter("BilanciTeste.Codice") = CodiceBilancio
        prvAnalizDE.Parameter("TesteTabelle.CodiceEsterno") = TesteTab("CodEsterno")

		' Scans forward for the next cell with a formula. After Analizza returns n >= 0 for the
		' cell at PosRiga p, the scan restarts after row p+n. For example, n=2 at p=3 adds 2 to j
		' and resumes at PosRiga>5. The loop ends when no remaining cell gives n >= 0.
		Do
			Dim riga As DataRow
			RigheDelta = CellDataTable.GetDataTable.Select("PosRiga>" & (i + offset).ToString)
			offset = -1
			For Each riga In RigheDelta
				If riga.RowState <> DataRowState.Deleted AndAlso Not IsDBNull(riga("Formula")) AndAlso riga("Formula") <> "" Then
					i = riga("PosRiga")
					offset = prvAnalizDE.Analizza(riga)
					If offset >= 0 Then
						j += offset
						Exit For
					End If
				End If
			Next
		Loop Until offset < 0

		CellDataTable.Update()
		RigaDefault.Update()
		' NumRighe grows by the rows the analysis added; for an existing header it was already
		' reset from the structure row.
		TesteTab("NumRighe") = TesteTab("NumRighe") + j
		TesteTab.Update()
	End Sub
End Class
End Namespace
