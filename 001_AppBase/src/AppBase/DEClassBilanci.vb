' Loads the rows of one balance sheet, with the description in one chosen translation and a marker
' for type 1 formulas, and writes amount and translation edits back. DEBilanciRighe builds the
' joined query and saves changes: amount columns go to BilanciRighe and descriptions to
' BilanciTraduzioni. DEBilanciSottoconti holds the sub-account rows and raises an event when an
' Importo changes. DEBilanciConti holds the account rows, whose Sottoconto is '000'; once
' activated, it recomputes an account's Importo as the signed sum of its sub-accounts.
Imports System.Data.OleDb
Imports AppDb
Imports AppDBBaseClass

Namespace AppBase
Public Class DEBilanciRighe
	Inherits AppDBTable
	''' <summary>
	''' Translation code kept so Update can write BilanciTraduzioni rows for the same language the
	''' query read.
	''' </summary>
	Dim prvCodTraduzione As Integer

  Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, CodiceBilancio As Integer, ByVal CodTraduzione As Integer)
    MyBase.New(DataAdapterConn, Name)
		' Left joins keep every BilanciRighe row; if no translation or formula matches,
		' ThereIsTrad or ThereIsFor is DBNull.
		MyBase.FromString = "((BilanciRighe BR " & _
			 "LEFT OUTER JOIN " & _
			 " (SELECT * FROM BilanciTraduzioni WHERE CodTraduzione = ?) BT " & _
			 "ON " & _
			 "(BR.BilancioID=BT.BilancioID AND " & _
			  "BR.Conto=BT.Conto AND " & _
			  "BR.SottoConto=BT.SottoConto))" & _
		   " LEFT OUTER JOIN " & _
			 "(SELECT * FROM BilanciFormule WHERE Tipo = " & 1 & ") BF " & _
			 "ON " & _
			 "(BR.BilancioID=BF.BilancioID AND " & _
			  "BR.Conto=BF.Conto AND " & _
			  "BR.SottoConto=BF.SottoConto))" & _
			 ""
		KeyFieldsList = "Conto,Sottoconto"
		FieldsNameList = "BR.BilancioID AS BilancioID," & _
										"BR.Conto AS Conto," & _
										"BR.Sottoconto AS Sottoconto," & _
										"BT.Descrizione AS Descrizione," & _
										"CodTraduzione," & _
										"TipoConto," & _
										"Parametro," & _
										"Importo," & _
										"Cambio," & _
										"ImportoSD," & _
										"Decimali," & _
										"DecimaliSD," & _
										"Percentuale," & _
										"Escludi," & _
										"Rettifiche," & _
										"Somma," & _
										"CodStile," & _
										"ContoEsterno," & _
										"ColonnaStampa," & _
										"GruppoStampa," & _
										"Formula," & _
										"BT.BilancioID AS ThereIsTrad," & _
										"BF.BilancioID AS ThereIsFor," & _
										"BR.RettificaImporto AS RettificaImporto," & _
										"BR.RettificaImportoSD AS RettificaImportoSD"
		wBilanciRighe = new BilanciRighe(DataAdapterConn, "BilanciRighe" )
		wBilanciRighe = new BilanciRighe(DataAdapterConn, "BilanciRighe")
		wBilanciTraduzioni = new BilanciTraduzioni(DataAdapterConn, "BilanciTraduzioni")
		WhereString = "BR.BilancioID=?"
		OrderFieldsList = "Conto,Sottoconto"
		' Param(0) fills the placeholder in the translation subquery and Param(1) the one in
		' WhereString, matching the order in which they appear in the SQL text.
		Param(0) = CodTraduzione 
		Param(1) = CodiceBilancio 
	  prvCodTraduzione = CodTraduzione
  End Sub

	Private wBilanciRighe As BilanciRighe
	Private wBilanciTraduzioni As BilanciTraduzioni
	Private wUpdSR As AppDBCommand

  ''' <summary>
  ''' Drops AppImporto and Scarto first if a previous load added them, since adding a column whose
  ''' name already exists fails; both start at 0.
  ''' </summary>
  Private Function AddColumns()
    Dim mColImporto As DataColumn
    Dim mColScarto As DataColumn

    If GetIntDataTable.Columns("AppImporto") IsNot Nothing Then
      GetIntDataTable.Columns.Remove("AppImporto")
      GetIntDataTable.Columns.Remove("Scarto")
    End If

    mColImporto = new DataColumn("AppImporto", GetType(Decimal))
    mColScarto = new DataColumn("Scarto", GetType(Decimal))

    mColImporto.DefaultValue =0
    mColScarto.DefaultValue =0

    GetIntDataTable.Columns.Add(mColImporto)
    GetIntDataTable.Columns.Add(mColScarto)
  End Function

  ''' <summary>
  ''' The extra columns must be added after each load, because they are not part of the query.
  ''' </summary>
  Public Overrides Function GetTable()
    MyBase.GetTable()
    AddColumns()
  End Function

  Public Shadows ReadOnly Property FromString As String
    Get
      Return MyBase.FromString
    End Get
  End Property

  Public Function GetDataTable() As DataTable
    Return GetIntDataTable
	End Function

  ''' <summary>
  ''' Amount columns are written first, then each modified row's translation is synchronised and the
  ''' row is accepted, so it is not picked up again on the next call.
  ''' </summary>
  Public Overrides Function Update()
    Dim R() As DataRow
    Dim i As Integer

    UpdateFieldsList("Importo,ImportoSD,Cambio,Percentuale,RettificaImporto,RettificaImportoSD")

    wBilanciTraduzioni.ParameterType = AppDbTable.ParameterTypeAvaiable.EXTERNAL
    R = SelectRowChanged(DataRowState.Modified)
    ' Params 0 to 4 hold the new key, language and description; params 5 to 8 hold the original
    ' key and the language used to find the existing translation.
    For i = 0 To R.GetUpperBound(0)
      wBilanciTraduzioni.Param(0) = R(i)("BilancioID")
      wBilanciTraduzioni.Param(1) = R(i)("Conto")
      wBilanciTraduzioni.Param(2) = R(i)("SottoConto")
      wBilanciTraduzioni.Param(3) = prvCodTraduzione
      wBilanciTraduzioni.Param(4) = R(i)("Descrizione")
      wBilanciTraduzioni.Param(5) = R(i)("BilancioID", DataRowVersion.Original)
      wBilanciTraduzioni.Param(6) = R(i)("Conto", DataRowVersion.Original)
      wBilanciTraduzioni.Param(7) = R(i)("SottoConto", DataRowVersion.Original)
      wBilanciTraduzioni.Param(8) = prvCodTraduzione
      ' No translation yet: a description that is blank after trimming spaces is skipped,
      ' otherwise it is inserted. With a translation: a blank description deletes it and any other
      ' text updates it. ThereIsTrad is set to match.
      If R(i)("ThereIsTrad") Is System.DBNull.Value Then
        If Not R(i)("Descrizione").ToString.Trim(" ") = "" Then 
          'inserire traduzione
          wBilanciTraduzioni.ExecDirectCommand(AppDbTable.AvaiableOperationType.DB_INSERT)
          R(i)("ThereIsTrad") = prvCodTraduzione
        End If
      Else
        If R(i)("Descrizione").ToString.Trim(" ") = "" Then
          wBilanciTraduzioni.ExecDirectCommand(AppDbTable.AvaiableOperationType.DB_DELETE)
          R(i)("ThereIsTrad") = DBNull.Value
        Else
          wBilanciTraduzioni.ExecDirectCommand(AppDbTable.AvaiableOperationType.DB_UPDATE)
        End If
      End If
      R(i).AcceptChanges()
    Next
  End Function

  ''' <summary>
  ''' Points the BilanciRighe helper at the given columns only, rebuilds its update command and
  ''' pushes this table's changes through it.
  ''' </summary>
  Public Function UpdateFieldsList(ByVal FieldsList As String)
    wBilanciRighe.ParameterType = AppDbTable.ParameterTypeAvaiable.INTERNAL
    wBilanciRighe.FieldsNameList = FieldsList
    wBilanciRighe.RefreshUpdateCmd()
    wBilanciRighe.Update(GetIntDataTable, False, AppDbTable.AvaiableOperationType.DB_UPDATE)
  End Function
End Class

Public Class DEBilanciSottoconti
  Inherits DEBilanciRighe
  Public Event SottocontiModificati (ByVal Conto as String,ByVal Sottoconto as string)

  Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, CodiceBilancio As Integer, CodTraduzione As Integer)
    MyBase.New(DataAdapterConn, Name, CodiceBilancio, CodTraduzione)
		' Sub-accounts are every row except Sottoconto '000', which DEBilanciConti treats as the
		' account total.
		WhereString = "BR.BilancioID=? AND BR.Sottoconto<>'000'"
		CurrTable = GetIntDataTable
  End Sub

	Private WithEvents CurrTable As DataTable

	Private Sub CurrTable_ColumnChanged(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs) Handles CurrTable.ColumnChanged
		If e.Column.ColumnName = "Importo" Then
      RaiseEvent SottocontiModificati(Cstr(e.Row("Conto")), Cstr(e.Row("Sottoconto")))
    End If
  End Sub

  ''' <summary>
  ''' Sums Importo over the sub-accounts of Conto, with "+" rows added, "-" rows subtracted and any
  ''' other Somma ignored; for example +100, -30 and a blank row of 50 give 70.
  ''' </summary>
  Public Function CalcolaImporto(ByVal Conto As String) As Decimal
    Dim i As Integer
    Dim R() As DataRow
    Dim Moltiplicatore As Decimal
    
    CalcolaImporto = 0
    R = CurrTable.Select("Conto = '" & Conto & "'")
    For i = 0 To R.GetUpperBound(0)
      Select Case R(i)("Somma")
        Case "-"
          Moltiplicatore = -1
        Case "+"
          Moltiplicatore = 1
        Case Else
          Moltiplicatore = 0
      End Select
      CalcolaImporto = CalcolaImporto + R(i)("Importo") * Moltiplicatore
    Next
  End Function
End Class

Public Class DEBilanciConti
  Inherits DEBilanciRighe
  Private WithEvents wRigheSottoConti As DEBilanciSottoconti
  Private KeyFieldsValue(1) As Object

  Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, CodiceBilancio As Integer, ByVal CodTraduzione As Integer, ByVal RigheSottoConti as DEBilanciSottoconti)
    MyBase.New(DataAdapterConn, Name, CodiceBilancio, CodTraduzione)
		' Only the total row of each account, Sottoconto '000', is loaded here.
		WhereString = "BR.BilancioID=? AND BR.Sottoconto='000'"
		wRigheSottoConti = RigheSottoConti
  End Sub

  ''' <summary>
  ''' Sottoconto is taken only to match the event signature; the total row is looked up by the key
  ''' (Conto, "000"), in KeyFieldsList order, and its Importo is overwritten.
  ''' </summary>
  Private Sub TotaleSuConto(ByVal Conto As String, ByVal Sottoconto As String)
    KeyFieldsValue(0) = Conto
    KeyFieldsValue(1) = "000"
    SeekRow(KeyFieldsValue)
    Item("Importo") = wRigheSottoConti.CalcolaImporto(Conto)
  End Sub

  ''' <summary>
  ''' Each True call adds another handler, so the total would be recomputed once per handler; pair
  ''' each True call with a False call.
  ''' </summary>
  Public Sub AttivaTotaleSuConto(ByVal Attivazione As Boolean)
    If Attivazione Then
      AddHandler wRigheSottoConti.SottocontiModificati, AddressOf TotaleSuConto
    Else
      RemoveHandler wRigheSottoConti.SottocontiModificati, AddressOf TotaleSuConto
    End If
  End Sub
End Class
End Namespace
