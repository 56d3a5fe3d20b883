Option Explicit On 
Imports Microsoft.VisualBasic
''' <summary>
''' Copies reference tables from the central database (prvGlbConn) into the local repository
''' (prvLocConn), and reads or raises per-table counters in Contatori_Modifica_Tabella on the
''' central database.
''' </summary>
Public Class TabManager
	'Dichiarazione variabili/costanti private modulo
	Private prvCmdSel As AppDb.AppDbCommand
	Private prvCmdUpd As AppDb.AppDbCommand
	Private prvCmdDel As AppDb.AppDbCommand
	Private prvParam As AppDb.AppDbDataParameter
	Private prvGlbConn As EnvConn
	Private prvLocConn As EnvConn
	Private prvOldValue() As Integer
	Private prvValue As Integer
	''' <summary>
	''' Members are also the TableID values the methods accept and the indexes into prvOldValue, so
	''' keep them contiguous from 0.
	''' </summary>
	Public Enum TabID
		Aziende = 0
		Divise = 1
		Tracciati = 2
		StruttureTeste = 3
		Periodi = 4
		Traduzioni = 5
		Stili = 6
		Rettifiche = 7
	End Enum

	Public Sub New(ByRef GlbConn As EnvConn,ByRef LocConn As EnvConn)
		prvGlbConn = GlbConn
		prvLocConn = LocConn
	End Sub

	''' <summary>
	''' Must run before chkLoadTab or IncCounter, which use the commands built here.
	''' </summary>
	Public Sub InitializeTabManager()
		'Inizializza struttura del modulo di gestione
		prvCmdSel = New AppDb.AppDbCommand(prvGlbConn.Conn.ProviderType)
		prvCmdUpd = New AppDb.AppDbCommand(prvGlbConn.Conn.ProviderType)
		prvCmdUpd.Connection = prvGlbConn.Conn
		prvParam = prvCmdUpd.CreateParameter()
		prvParam.ParameterName = "@Inc"
		' The ? markers carry no names, so parameters are added in the order they appear in the
		' text: @Inc, then @ID.
		prvCmdUpd.Parameters.Add (prvParam)
		prvParam = prvCmdUpd.CreateParameter()
		prvParam.ParameterName = "@ID"
		prvCmdUpd.Parameters.Add (prvParam)
		prvCmdUpd.CommandText = "UPDATE Contatori_Modifica_Tabella SET Valore=Valore+? WHERE TabellaID=?"
		prvCmdSel.Connection = prvGlbConn.Conn
		prvParam = prvCmdSel.CreateParameter()
		prvParam.ParameterName = "@ID"
		prvCmdSel.Parameters.Add (prvParam)
		prvCmdSel.CommandText = "SELECT Valore FROM Contatori_Modifica_Tabella WHERE TabellaID=?"
		' One slot per TabID member, giving indexes 0 to 7 for eight members. The initial -1 makes
		' chkLoadTab report a reload unless the stored counter is also -1.
		ReDim prvOldValue(UBound([Enum].GetValues(GetType(TabID))))
		For i As Integer = 0 To UBound([Enum].GetValues(GetType(TabID)))
			prvOldValue(i) = -1
		Next
	End Sub

	''' <summary>
	''' Returns True when the central counter for TableID differs from its slot in prvOldValue. A
	''' TableID outside 0 to 7 raises an index error.
	''' </summary>
	Public Function chkLoadTab(ByVal TableID As Integer) As Boolean
		'Parametri:
		'TableID: ID della tabella da controllare
		'Valori di ritorno:
		'Vero o falso se la tabella e da ricaricare per aggiornamento
		'Controlla se e necessario ricaricare la tabella in parametro
		Dim bolRet As Boolean = False
		prvCmdSel.Parameters("@ID").Value = TableID
		prvValue = prvCmdSel.ExecuteScalar
		If Not (prvOldValue(TableID) = prvValue) Then
			bolRet = True
		End If
		chkLoadTab = bolRet
	End Function

	Public Function IncCounter(ByVal TableID As Integer, ByVal IncValue As Integer) As Integer
		'Parametri:
		'TableID: ID della tabella da incrementare il contatore
		'IncValue: Valore di incremento del contatore. Non puo essere 0.
		'Valori di ritorno:
		'Valore intero che restituisce il numero delle righe aggiornate. Allinterno della tabella
		'esista solo un contatore per ogni tabella il valore e sempre e solo 1.
		'Incremente il contatore relativo alla tabella in oggetto di un valore pari 
		'al valore del parametro IncValue
		prvCmdUpd.Parameters("@ID").Value = TableID
		prvCmdUpd.Parameters("@Inc").Value = IncValue
		' Adds IncValue to the stored counter, so 5 with IncValue 2 becomes 7. The result is the
		' number of rows updated, and 0 means no counter row exists for TableID.
		IncCounter = prvCmdUpd.ExecuteNonQuery
	End Function

	''' <summary>
	''' Deletes the local rows of the chosen table group, then appends the central rows. Deletes
	''' filtered on TabellaGlobale='T' keep local rows with any other flag. Periodi, Stili and the
	''' Rettifiche tables are emptied completely. A TableID with no case copies nothing.
	''' </summary>
	Public Sub CopyTab(ByVal TableID As Integer)
		'Parametri
		'TableID: ID della tabella da ricopiare
		'Variabili Private del modulo utilizzate
		'prvGlbConn: Connessione al DB centrale
		'prvLocConn: Connessione al repository del bilancio
		'Copia dal database centrale le tabelle entita nel
		'database del repository aggiornando eventuali duplicati
		prvCmdDel = New AppDb.AppDbCommand(prvLocConn.Conn.ProviderType)
		Dim tabGlb As AppDb.AppDbLGTable = Nothing
		Dim tabLoc As AppDb.AppDbLGTable = Nothing
		Try
		prvCmdDel.Connection = prvLocConn.Conn
		tabGlb = New AppDb.AppDbLGTable(prvGlbConn.Conn, "Globale")
		tabLoc = New AppDb.AppDbLGTable(prvLocConn.Conn, "Locale")
		Select Case TableID
			Case TabID.Aziende
				prvCmdDel.CommandText = "DELETE FROM Aziende WHERE TabellaGlobale='T'"
				prvCmdDel.ExecuteNonQuery()
				tabGlb.FromString = "Aziende"
				tabLoc.FromString = "Aziende"
				tabLoc.AppendFrom(tabGlb)
			Case TabID.Divise
				prvCmdDel.CommandText = "DELETE FROM Divise WHERE TabellaGlobale='T'"
				prvCmdDel.ExecuteNonQuery()
				tabGlb.FromString = "Divise"
				tabLoc.FromString = "Divise"
				tabLoc.AppendFrom(tabGlb)
			Case TabID.Periodi
				prvCmdDel.CommandText = "DELETE FROM Periodi"
				prvCmdDel.ExecuteNonQuery()
				tabGlb.FromString = "Periodi"
				tabLoc.FromString = "Periodi"
				tabLoc.AppendFrom(tabGlb)
			Case TabID.StruttureTeste
				prvCmdDel.CommandText = "DELETE FROM StruttureTeste WHERE TabellaGlobale='T'"
				prvCmdDel.ExecuteNonQuery()
				tabGlb.FromString = "StruttureTeste"
				tabLoc.FromString = "StruttureTeste"
				tabLoc.AppendFrom(tabGlb)
			Case TabID.Tracciati
				' Child rows are deleted before Tracciati_Teste and inserted after it. Keep this
				' order if the tables reference each other.
				prvCmdDel.CommandText = "DELETE FROM Tracciati_Righe WHERE TabellaGlobale='T'"
				prvCmdDel.ExecuteNonQuery()
				prvCmdDel.CommandText = "DELETE FROM Tracciati_Righe_Parametri WHERE TabellaGlobale='T'"
				prvCmdDel.ExecuteNonQuery()
				prvCmdDel.CommandText = "DELETE FROM Tracciati_Teste WHERE TabellaGlobale='T'"
				prvCmdDel.ExecuteNonQuery()
				tabGlb.FromString = "Tracciati_Teste"
				tabLoc.FromString = "Tracciati_Teste"
				tabLoc.AppendFrom(tabGlb)
				tabGlb.FromString = "Tracciati_Righe"
				tabLoc.FromString = "Tracciati_Righe"
				tabLoc.AppendFrom (tabGlb)
				tabGlb.FromString = "Tracciati_Righe_Parametri"
				tabLoc.FromString = "Tracciati_Righe_Parametri"
				tabLoc.AppendFrom (tabGlb)
			Case TabID.Traduzioni
				prvCmdDel.CommandText = "DELETE FROM Traduzioni WHERE TabellaGlobale='T'"
				prvCmdDel.ExecuteNonQuery()
				tabGlb.FromString = "Traduzioni"
				tabLoc.FromString = "Traduzioni"
				tabLoc.AppendFrom(tabGlb)
			Case TabID.Stili
				prvCmdDel.CommandText = "DELETE FROM Stili"
				prvCmdDel.ExecuteNonQuery()
				tabGlb.FromString = "Stili"
				tabLoc.FromString = "Stili"
				tabLoc.AppendFrom (tabGlb)
			Case TabID.Rettifiche
				prvCmdDel.CommandText = "DELETE FROM RettificheGruppi"
				prvCmdDel.ExecuteNonQuery()
				tabGlb.FromString = "RettificheGruppi"
				tabLoc.FromString = "RettificheGruppi"
				tabLoc.AppendFrom (tabGlb)
				prvCmdDel.CommandText = "DELETE FROM RettificheTipi"
				prvCmdDel.ExecuteNonQuery()
				tabGlb.FromString = "RettificheTipi"
				tabLoc.FromString = "RettificheTipi"
				tabLoc.AppendFrom (tabGlb)
				prvCmdDel.CommandText = "DELETE FROM RettificheTipiTraduzioni"
				prvCmdDel.ExecuteNonQuery()
				tabGlb.FromString = "RettificheTipiTraduzioni"
				tabLoc.FromString = "RettificheTipiTraduzioni"
				tabLoc.AppendFrom (tabGlb)
		End Select
		Finally
			If Not tabGlb Is Nothing Then tabGlb.Dispose()
			tabGlb = Nothing
			If Not tabLoc Is Nothing Then tabLoc.Dispose()
			tabLoc = Nothing
			prvCmdDel.Dispose()
		End Try
	End Sub
End Class
