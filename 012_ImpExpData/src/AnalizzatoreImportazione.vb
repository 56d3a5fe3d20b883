Imports System.Data.SqlClient
Imports AppObject
Imports AppObject.Analizzatore

''' <summary>
''' Expands an IMPDATI formula cell into one row of cells per record of the data table, moving the
''' rows below it down and re-adjusting formula references.
''' </summary>
Public Class AnalizzatoreImportazione
	Inherits AppObject.Analizzatore

	Private CellDataTable As DataTable
	Private prvRigheDefault As DataTable
	Private prvRigaDefault() As DataRow
	Private CurrCell As DataRow
	Private TempDT As DataTable

	Sub New(ByRef MyEnv As AppEnv, ByRef CelleTabella As DataTable, ByRef RigaDefault As DataTable, ByRef TabellaDati As DataTable)
		MyBase.New(MyEnv)
    CellDataTable = CelleTabella
    prvRigheDefault = RigaDefault
    TempDT = TabellaDati
  End Sub
	''' <summary>
	''' Only a formula whose first token is the IMPDATI custom function is expanded; any other cell
	''' returns -1 and is left untouched.
	''' </summary>
	Public Function Analizza(ByRef Cella As DataRow) As Object
    Dim myCell As String
    Dim temptok As Analizzatore.Token

    myCell = CStr(Cella.Item("Formula"))
    temptok = Me.get_token(myCell)
    If (temptok.token_type = TokenType.MATHFUNCTION) AndAlso (UCase(temptok.token_item) = "IMPDATI") Then
      myCell = CStr(Cella.Item("Formula"))
      ' The formula is cleared before CurrCell copies the cell, so CurrCell keeps no formula;
      ' myCell still holds the original text for parsing.
      Cella.Item("Formula") = ""
      CurrCell = CellDataTable.NewRow
      CurrCell.ItemArray = Cella.ItemArray
			Return 	MyBase.Analizza(myCell)
		Else
			Return -1
		End If
	End Function
	Protected Overrides Function CustomFunction(ByRef curr_token As Token, ByRef Expression As String) As Object
    Dim ExprString As String
    Dim ElencoCampi() As String
    Dim Results() As String
    Dim param_conta As Integer
    Dim i, j, k As Integer
    Dim Continua As Boolean = False
    Dim NumRighe As Integer
    Dim OldRiga, dr As DataRow
    Dim k1 As Integer
    Dim Righe As DataView
    Dim RigheDaCancellare() As DataRow
    Dim NumeroDecimali As Integer
    Dim CellaLetta As DataRow
    Dim OldColonna As DataColumn
    Dim DatiToScrivere As Hashtable
    Dim Serve, Remap As Integer
    Dim RigheDaEstendere() As DataRow
    Dim RigheDefaultDaEstendere() As DataRow
    Dim CelleDaCopiare() As DataRow
    Dim Offset, Riga As Integer

    Select Case UCase(curr_token.token_item)
      Case "IMPDATI"
        ' Results holds at most three parameters.
        ReDim Results(2)
        'In primo luogo leggo tutti i parametri 
        Expression = Expression.Remove(0, 1)
        param_conta = 0
        ExprString = Trim(Me.get_param(Expression))
        While ExprString <> ""
          Results(param_conta) = CStr(Me.livello1(Me.get_token(ExprString), ExprString))
          param_conta += 1
          'se trovo un punto e virgola allora li salto e continuo
          If (Expression.Length > 0) AndAlso (Expression(0) = ";"c) Then
            Expression = Expression.Remove(0, 1)
            ExprString = Trim(Me.get_param(Expression))
          Else
            ExprString = Trim(Me.get_param(Expression))
          End If
        End While
        Expression = Expression.Remove(0, 1)
        ''ora devo verificare il valore dei vari parametri letti.. 
        Select Case param_conta
          ' With no parameters every record is imported; with two, the second is a ";"-separated
          ' list of sort fields.
          Case 0
            'non è stato specificato alcun parametro: quindi valore massimo di righe...
            'diciamo 999999..
            NumRighe = 999999
            Erase ElencoCampi
          Case 1
            'E' stato specificato il limite delle righe..
            If (Not Results(0) Is Nothing) AndAlso (Results(0) <> "") AndAlso (IsNumeric(Results(0))) Then
              NumRighe = CInt(Results(0))
            Else
              prvErrore = ErrorType.TYPE_MISMATCH
              Exit Function
            End If
            Erase ElencoCampi
          Case 2
            'Sono stati specificati il limite di righe e l'elenco dei campi..
            If (Not Results(0) Is Nothing) AndAlso (Results(0) <> "") AndAlso (IsNumeric(Results(0))) Then
              NumRighe = CInt(Results(0))
            Else
              prvErrore = ErrorType.TYPE_MISMATCH
              Exit Function
            End If
            If (Not Results(1) Is Nothing) AndAlso (Results(1) <> "") Then
              ElencoCampi = Split(Results(1), ";")
            Else
              prvErrore = ErrorType.TYPE_MISMATCH
              Exit Function
            End If
        End Select

        ' NumeroDecimali scales imported decimals: 12345 with 2 decimals becomes 123.45.
        NumeroDecimali = CInt(IIf(DefaultParameters.Contains("NumeroDecimali"), DefaultParameters.Item("NumeroDecimali"), 0))
        Righe = New DataView(TempDT)
        If Not ElencoCampi Is Nothing Then
          Righe.Sort = CostruisciOrdineColonne(ElencoCampi)
        End If
        'devo cercare di capire quante righe si possono importare.
        'cioè quante righe ci sono dopo quella della formula impdati..

        'per farlo utilizzo la mia tabella con le celle..
        'filtro per vedere qual è la riga del comando impdati

        Riga = CInt(CurrCell("PosRiga"))
        ' The cells on the formula row are removed and kept as templates, each copied once per
        ' imported record.
        RigheDaCancellare = CellDataTable.Select("PosRiga=" & CurrCell.Item("PosRiga"), "PosCol")
        'modifico la posrig per espandere in tutto il foglio...
        RigheDaEstendere = CellDataTable.Select("PosRiga>" & CurrCell.Item("PosRiga"))
        For Each dr In RigheDaEstendere
          dr.Item("PosRiga") = -dr.Item("PosRiga")
        Next
        'faccio la stessa cosa anche per le linee della riga di default...
        RigheDefaultDaEstendere = prvRigheDefault.Select("Posizione>" & CurrCell.Item("PosRiga"))
        For Each dr In RigheDefaultDaEstendere
          dr.Item("Posizione") = -dr.Item("Posizione")
        Next
        ReDim CelleDaCopiare(RigheDaCancellare.GetLength(0) - 1)
        For k1 = 0 To RigheDaCancellare.GetUpperBound(0)
          dr = RigheDaCancellare(k1)
          OldRiga = CellDataTable.NewRow
          OldRiga.ItemArray = dr.ItemArray
          ' The copy keeps the negated row number; below, the target row is always recomputed from
          ' -CurrCell("PosRiga") + k.
          OldRiga.Item("PosRiga") = -dr.Item("PosRiga")
          dr.Delete()
          CelleDaCopiare(k1) = OldRiga
        Next
        ' After this negation, -CurrCell("PosRiga") is the original row number.
        CurrCell.Item("PosRiga") = -CurrCell.Item("PosRiga")
        prvRigaDefault = prvRigheDefault.Select("Codice=" & CurrCell.Item("Codice").ToString & " AND Posizione=" & (-CurrCell.Item("PosRiga")).ToString)

        For k1 = 0 To Math.Min(Righe.Count, NumRighe) - 1
          'devo aggiungere una riga di default per lo stile?? 
          If prvRigaDefault.Length > 0 And k > 0 Then
            OldRiga = prvRigheDefault.NewRow
            OldRiga.ItemArray = prvRigaDefault(0).ItemArray()
            OldRiga.Item("Posizione") = -CurrCell.Item("PosRiga") + k
            prvRigheDefault.Rows.Add(OldRiga)
          End If
          DatiToScrivere = New Hashtable
          For Each dr In CelleDaCopiare
            CellaLetta = CellDataTable.NewRow
            CellaLetta.ItemArray = dr.ItemArray
            If Not IsDBNull(CellaLetta.Item("Formula")) AndAlso CellaLetta.Item("Formula") <> "" Then
              CellaLetta.Item("Formula") = Me.ReplicaFormula(dr.Item("Formula"), k)
            End If
            If Not IsDBNull(CellaLetta.Item("FormulaControllo")) AndAlso CellaLetta.Item("FormulaControllo") <> "" Then
              CellaLetta.Item("FormulaControllo") = Me.ReplicaFormula(dr.Item("FormulaControllo"), k)
            End If
            CellaLetta.Item("PosRiga") = -CurrCell.Item("PosRiga") + k
            ' Keyed by column: two template cells in the same column would make Add throw.
            DatiToScrivere.Add(CellaLetta.Item("PosCol"), CellaLetta)
          Next
          'Scrivo solo i campi che mi servono facendo attenzione a mantenere il corretto ordite delle celle..
          'Devo trovare quali celle non hanno una corrispondente OldRiga da copiare..
          Serve = 0
          ' Fields are read as Col_1, Col_2, ...; the last column of TempDT is never imported.
          For i = 0 To TempDT.Columns.Count - 2
            OldColonna = TempDT.Columns("Col_" & (i + 1).ToString)
            OldRiga = Nothing
            OldRiga = CType(DatiToScrivere.Item(CShort(CurrCell.Item("PosCol") + i + Serve)), DataRow)
            Do While (Not OldRiga Is Nothing) AndAlso Not IsDBNull(OldRiga.Item("Formula")) AndAlso OldRiga.Item("Formula") <> ""
              Serve += 1
              OldRiga = CType(DatiToScrivere.Item(CShort(CurrCell.Item("PosCol") + i + Serve)), DataRow)
            Loop
            If Not IsDBNull(Righe(k1).Item(OldColonna.ColumnName)) Then
              OldRiga = OttieniNuovaRiga(CShort(CurrCell.Item("PosCol") + i + Serve), CInt(-CurrCell.Item("PosRiga") + k), DatiToScrivere)
              ' String values get TipoContenuto 1 and Decimal values 3. For other types the cell
              ' is created but no value is written.
              If OldColonna.DataType.Name = "String" Then
                OldRiga.Item("TipoContenuto") = 1
                OldRiga.Item("Contenuto") = Righe(k1).Item(OldColonna.ColumnName)
                OldRiga.Item("CodTraduzione") = IIf(IsDBNull(CurrCell.Item("CodTraduzione")), DefaultParameters.Item("TraduzioneDefault"), CurrCell.Item("CodTraduzione"))
              ElseIf OldColonna.DataType.Name = "Decimal" Then
                OldRiga.Item("TipoContenuto") = 3
                OldRiga.Item("Valore1") = Righe(k1).Item(OldColonna.ColumnName) / 10 ^ NumeroDecimali
                OldRiga.Item("Valore2") = Righe(k1).Item(OldColonna.ColumnName) / 10 ^ NumeroDecimali
              End If
            End If
          Next
          For Each dr In DatiToScrivere.Values
            CellDataTable.Rows.Add(dr)
          Next
          k += 1
        Next

        'qua devo integrare e sistemare tutte le formule e le informazioni relative 
        'alla tabella indice...
        'reinserisco anche le righe che erano state spostate temporaneamente (e la riga di default separatamente...)
        k -= 1
        For Each dr In RigheDaEstendere
          dr.Item("PosRiga") = -dr.Item("PosRiga") + k
        Next
        For Each dr In RigheDefaultDaEstendere
          dr.Item("Posizione") = -dr.Item("Posizione") + k
        Next
        CustomFunction = k
        For Each dr In CellDataTable.Rows
          ' Deleted rows are skipped because reading their Item throws.
          If (Not dr.RowState = DataRowState.Deleted And Not dr.RowState = DataRowState.Detached) AndAlso Not IsDBNull(dr.Item("Formula")) AndAlso dr.Item("Formula") <> "" Then
            dr.Item("Formula") = Me.ReplicaFormula(dr.Item("Formula"), k, Riga + 1, CInt(dr.Item("PosRiga")), True)
          End If
          If (Not dr.RowState = DataRowState.Deleted And Not dr.RowState = DataRowState.Detached) AndAlso Not IsDBNull(dr.Item("FormulaControllo")) AndAlso dr.Item("FormulaControllo") <> "" Then
            dr.Item("FormulaControllo") = Me.ReplicaFormula(dr.Item("FormulaControllo"), k, Riga + 1, CInt(dr.Item("PosRiga")), True)
          End If
        Next
    End Select
  End Function
	''' <summary>
	''' Builds the DataView sort: a field ending in "C" sorts ascending, any other descending, all
	''' joined by commas.
	''' </summary>
	Private Function CostruisciOrdineColonne(ByRef ElencoCampi() As String) As String
    Dim primavolta As Boolean = True
    Dim Ordine As String

    For i As Integer = 0 To ElencoCampi.GetUpperBound(0)
      If ElencoCampi(i).EndsWith("C") Then
        Ordine += "col_" & ElencoCampi(i) & ","
      Else
        Ordine += "col_" & ElencoCampi(i) & " DESC,"
      End If
    Next i
    Ordine = Ordine.TrimEnd(","c)
    Return Ordine
  End Function
	''' <summary>
	''' CellRowPos -1 makes every reference move by OffsetRiga, as needed for a copy placed
	''' OffsetRiga rows lower.
	''' </summary>
	Private Function ReplicaFormula(ByRef Formula As String, ByVal OffsetRiga As Integer) As String
    Return ReplicaFormula(Formula, OffsetRiga, 0, -1, False)
  End Function
	''' <summary>
	''' Rebuilds the formula token by token, moving only the cell references that meet the row rules
	''' below.
	''' </summary>
	Private Function ReplicaFormula(ByRef Formula As String, ByVal OffsetRiga As Integer, ByVal DaRiga As Integer, ByVal CellRowPos As Integer, ByVal ChangeFixed As Boolean) As String
    Dim ReplFormula As String
    Dim aStrLen As Integer
    Dim TempToken As Token
    Dim temp As String
    Dim col As Integer
    Dim RifRowFixed, RifColFixed As Boolean

    temp = Formula
    If Formula <> "" Then
      TempToken = get_token(temp)
      Do While TempToken.token_type <> Analizzatore.TokenType.EMPTY
        If TempToken.token_type = TokenType.SINGLECELL Then
          'qua devo vedere se la riga è da spostare.. quindi se il numero di riga è maggiore di quella
          'della cella che ho Offsettato (cioè è stata spostata).. ma anche minore del posto dove sarebbe dovuto finire
          'perché una formula può riferirsi a un range esterno contenente la sua cella.. questo tuttavia non dovrebbe
          'mai avvenire.. Forse devo aggiungere solo un controllo per segnalarmelo...
          DetCellRif(TempToken.token_item, col, aStrLen, RifRowFixed, RifColFixed)
          'Riemetto la stringa modificata...
          If CellRowPos < 0 Then
            'devo fare la conversione di una formula che è posta su una cella DEVO scrivere l'offset della riga..
            ReplFormula &= CellRifAdd(TempToken.token_item, OffsetRiga, 0, ChangeFixed)
          ElseIf col >= DaRiga Then
            'ovvero se sto riferendomi alla riga che devo spostare... è un po' strano che scraive piuttosto che calcolare al volo??
            If CellRowPos > DaRiga + OffsetRiga Then
              ReplFormula &= CellRifAdd(TempToken.token_item, OffsetRiga, 0, ChangeFixed)
            ElseIf RifRowFixed Then
              ReplFormula &= CellRifAdd(TempToken.token_item, OffsetRiga, 0, ChangeFixed)
            Else
              ReplFormula &= TempToken.token_item
            End If
          Else
            ReplFormula &= TempToken.token_item
          End If
        ElseIf TempToken.token_type = TokenType.CHARACTERS Then
          ' The tokenizer returns strings without quotes, so they are quoted again.
          ReplFormula &= "'" & TempToken.token_item & "'"
        ElseIf TempToken.token_type = TokenType.SEPARATOR And TempToken.token_item = "" Then
          ReplFormula &= ";"
          ' This separator is not consumed by get_token, so one character is dropped here to move
          ' on.
          temp = Right(temp, Len(temp) - 1)
        Else
          ReplFormula &= TempToken.token_item
        End If
        TempToken = get_token(temp)
      Loop
    End If
    Return ReplFormula
  End Function
	''' <summary>
	''' Returns the cell at this column of the new row, creating and registering a blank one when
	''' the templates have none. It is added to the table later with the rest of the row.
	''' </summary>
	Private Function OttieniNuovaRiga(ByVal PosizioneCol As Short, ByVal PosizioneRiga As Integer, ByRef Riga As Hashtable) As DataRow
    Dim Cella As DataRow
    If Not Riga.Contains(PosizioneCol) Then
      Cella = CellDataTable.NewRow()
      Cella.Item("Codice") = CurrCell.Item("Codice")
      Cella.Item("PosRiga") = PosizioneRiga
      Cella.Item("PosCol") = PosizioneCol
      Cella.Item("AppCambioRidDec") = "F"
      Cella.Item("NumeroDecimali") = CInt(-1)
      Cella.Item("Bordo") = 0
      Riga.Add(Cella.Item("PosCol"), Cella)
    Else
      Cella = CType(Riga.Item(PosizioneCol), DataRow)
    End If
    Return Cella
  End Function
End Class
