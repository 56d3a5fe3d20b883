' Imports a text file into database tables following a stored structure chosen by StructureCode:
' head rows name the target tables, mapping rows tie external fields to columns, and parameter
' rows give fixed column values. Execute runs InitProcedure, which loads the structure and opens
' the source once per code, then Exec_Import reads the file line by line. For each line it fills a
' new row per table sequence, applies the parameters, raises BeforeUpdate and inserts. Every
' failure goes through GenerateError, which counts it and raises ImportError, whose handler can
' ask for a failed insert to be retried. The export direction does nothing.
Option Strict Off
Option Explicit On

Imports AppDBBaseClass
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports AppDb


Public Class FlatMapExecutor
    '-------------------------------------------------------------------------------------------------------------

    Private prvDirection As FunctionsAvaible
    ''' <summary>
    ''' Text source built by LoadStructure and read through GetLine, Field, FieldCount and EOF;
    ''' InitProcedure reopens it once it has reached its end.
    ''' </summary>
    Private ExtSrcObj As IExtSrcManager
    Private prvTracciati As Tracciati
    ''' <summary>
    ''' Holds one AppDbTable per head row, in head order; Exec_Import reaches each by Sequenza - 1,
    ''' so head sequences must run 1, 2, 3… in that order.
    ''' </summary>
    Private prvTableList As New ArrayList()
    Private prvConnection As AppDbConnection
    Private prvConnectionLoc As AppDbConnection
    Private prvStructureHead As TracciatoTeste
    Private prvStructureRow As TracciatoRighe
    Private prvStructureParam As TracciatoParametri

    ''' <summary>
    ''' For delimited files this is the highest CampoExtDa; for fixed-width files it is the number
    ''' of mapping rows. It sizes ValoreCampi and is compared with FieldCount.
    ''' </summary>
    Private NumFieldExpected As Integer = 0
    Private prvRecordCount As Integer
    Private prvErrorCount As Integer
    Private prvStructureIsLoaded As Boolean = False
    Private prvCheckSignInRightPos As Boolean = False
    Private prvCompleteRecordOnly As Boolean = False
    Private prvTrimStringField As Boolean = False
    Private prvRetryUpdate As Boolean = False
    Private prvTipoFlusso As ExtSrcTxt.TypeIE = ExtSrcTxt.TypeIE.Fixed
    Private saltaRigaSeErrore As Boolean
    Private prvDecimalSeparator As String
    Private prvGroupSeparator As String
    ''' <summary>
    ''' Captured once, when the object is created; numbers in the file are rewritten into this
    ''' culture's format.
    ''' </summary>
    Private prvCurrentDecimalSep As String = Application.CurrentCulture.NumberFormat.CurrencyDecimalSeparator
    Private prvCurrentGroupSep As String = Application.CurrentCulture.NumberFormat.CurrencyGroupSeparator
    Private prvCorreggiPunteggiaturaNum As Boolean = False
    ''' <summary>
    ''' When True, inserted rows stay pending and each table is updated once after the whole file;
    ''' otherwise every insert is followed by its own Update.
    ''' </summary>
    Public UseTransaction As Boolean = False
    ''' <summary>
    ''' A handler may set Cancel to skip the insert of the row it receives.
    ''' </summary>
    Public Event BeforeUpdate(ByRef Cancel As Boolean, ByVal PercentDone As Long, ByRef CurrentRow As DataRow)
    ''' <summary>
    ''' RetryUpdate is the prvRetryUpdate field passed ByRef; setting it True during an insert
    ''' failure (codes 3 and 10) makes the Insert run again.
    ''' </summary>
    Public Event ImportError(ByVal e As MapExecException, ByRef CurrentRow As DataRow, ByRef RetryUpdate As Boolean)
    Public prvStructureCode As Integer
    Public FileName As String
    Public FilePath As String
    Public ShowError As Boolean = False

    Public ReadOnly Property FunctionType() As FunctionsAvaible
        Get
            Return prvDirection
        End Get
    End Property

    ''' <summary>
    ''' Clearing the loaded flag makes the next Execute rebuild the tables and the source for the
    ''' new code.
    ''' </summary>
    Public Property StructureCode() As Integer
        Get
            Return prvStructureCode
        End Get
        Set(ByVal Value As Integer)
            prvStructureCode = Value
            prvStructureIsLoaded = False
        End Set
    End Property

    ''' <summary>
    ''' The structure is read through Connection; a table goes to Connection when its head has
    ''' TabellaLocale "F", and to LocalConnection otherwise.
    ''' </summary>
    Public Sub New(ByVal TipoOperazione As FunctionsAvaible, ByRef Connection As AppDbConnection, ByRef LocalConnection As AppDbConnection)
        prvConnection = Connection
        prvConnectionLoc = LocalConnection
        prvDirection = TipoOperazione
        prvTracciati = New AppDBBaseClass.Tracciati(prvConnection)
        prvTableList.Capacity = 8
    End Sub

    ''' <summary>
    ''' Returns no value; results come through RecordCount, the ImportError events and the filled
    ''' tables.
    ''' </summary>
    Public Function Execute()

        InitProcedure()
        If prvDirection = FunctionsAvaible.IMPORT Then
            Exec_Import()
        Else
            Exec_Export()
        End If

    End Function

    ''' <summary>
    ''' The counters restart on each Execute, but the layout is loaded only once per code. A file
    ''' that an earlier Execute read to its end is opened again, as FileName and FilePath name it
    ''' now, with the same separators or field positions.
    ''' </summary>
    Private Sub InitProcedure()

        prvRecordCount = 0
        prvErrorCount = 0

        If Not prvStructureIsLoaded Then
            LoadStructure()
        ElseIf ExtSrcObj.EOF Then
            Dim Letto As ExtSrcTxt = CType(ExtSrcObj, ExtSrcTxt)
            Letto.Dispose()
            ExtSrcObj = New ExtSrcTxt(FileName, FilePath, prvTipoFlusso, prvDirection)
            CType(ExtSrcObj, ExtSrcTxt).FieldSeparator = Letto.FieldSeparator
            CType(ExtSrcObj, ExtSrcTxt).StringDelimiter = Letto.StringDelimiter
            CType(ExtSrcObj, ExtSrcTxt).FieldFromTo = Letto.FieldFromTo
        End If

        ' LoadStructure and earlier runs leave both cursors at their end, and Exec_Import walks
        ' them from the first row.
        prvStructureRow.MoveToFirst()
        prvStructureParam.MoveToFirst()

    End Sub

    ''' <summary>
    ''' Reads the structure, sets up number conversion and the source reader, and builds one target
    ''' table per head row with its key fields.
    ''' </summary>
    Sub LoadStructure()

        Dim i As Integer = 0, j As Integer
        Dim TipoSorgExt As ExternalSourceType
        Dim TipoFlusso As Integer
        Dim CampoDa_A(,) As Integer

        ' Tables built for an earlier structure code are disposed before the list is rebuilt.
        For i = 0 To prvTableList.Count - 1
            CType(prvTableList(i), AppDbTable).Dispose()
        Next i

        prvTableList.Clear()

        prvTracciati.GetStructure(prvStructureCode)

        prvStructureHead = prvTracciati.StructureHead
        prvStructureRow = prvTracciati.StructureRow
        prvStructureParam = prvTracciati.StructureRowParameters


        ' Only a null or "F" leaves the flag False.
        If Not IsDBNull(prvStructureHead.Item("NonImportareRigaSeErrore")) AndAlso prvStructureHead.Item("NonImportareRigaSeErrore") <> "F" Then
            saltaRigaSeErrore = True
        Else
            saltaRigaSeErrore = False
        End If

        ' A null separator falls back to the current culture, so it alone never triggers
        ' conversion.
        If IsDBNull(prvStructureHead.Item("SeparatoreDecimali")) Then
            prvDecimalSeparator = Application.CurrentCulture.NumberFormat.CurrencyDecimalSeparator
        Else
            prvDecimalSeparator = prvStructureHead.Item("SeparatoreDecimali")
        End If

        If IsDBNull(prvStructureHead.Item("SeparatoreMigliaia")) Then
            prvGroupSeparator = Application.CurrentCulture.NumberFormat.CurrencyGroupSeparator
        Else
            prvGroupSeparator = prvStructureHead.Item("SeparatoreMigliaia")
        End If

        ' Example: the file uses "." for decimals and "," for groups, and the culture uses "," and
        ' "."; the flag becomes True and numeric fields go through ConvertiPunteggiaturaNumero.
        If prvDecimalSeparator <> prvCurrentDecimalSep OrElse prvGroupSeparator <> prvCurrentGroupSep Then
            prvCorreggiPunteggiaturaNum = True
        Else
            prvCorreggiPunteggiaturaNum = False
        End If


        Select Case TipoSorgExt
            Case ExternalSourceType.TEXT
                TipoFlusso = prvStructureHead.Item("TipoFlusso")
                prvTipoFlusso = TipoFlusso
                ExtSrcObj = New ExtSrcTxt(FileName, FilePath, TipoFlusso, prvDirection)
                ' Type 0 is delimited: the expected count is the highest 1-based position, so
                ' mapped positions 1, 2 and 5 expect 5 fields even with gaps.
                If TipoFlusso = 0 Then
                    NumFieldExpected = CInt(prvStructureRow.GetDataTable.Compute("Max(CampoExtDa)", ""))
                    CType(ExtSrcObj, ExtSrcTxt).FieldSeparator = prvStructureHead.Item("SeparatoreCampo")
                    CType(ExtSrcObj, ExtSrcTxt).StringDelimiter = IIf(IsDBNull(prvStructureHead.Item("DelimitStringa")), Nothing, prvStructureHead.Item("DelimitStringa"))
                Else
                    ' Fixed-width: the mapping row at position i gives the from/to of field i, in
                    ' the same row order Exec_Import uses for its field index.
                    NumFieldExpected = CInt(prvStructureRow.RecordCount)
                    ReDim CampoDa_A(NumFieldExpected - 1, 1)

                    For i = 0 To NumFieldExpected - 1
                        CampoDa_A(i, 0) = prvStructureRow.Item("CampoExtDa")
                        CampoDa_A(i, 1) = prvStructureRow.Item("CampoExtA")
                        prvStructureRow.GetNextRow()
                    Next i

                    CType(ExtSrcObj, ExtSrcTxt).FieldFromTo = CampoDa_A

                End If

        End Select


        i = 0

        prvStructureRow.MoveToFirst()

        ' Head rows and mapping rows are walked together, so mapping rows must be grouped by
        ' Sequenza in head order. The inner loop only consumes rows whose sequence matches the
        ' current head.
        Do While Not prvStructureHead.NoMoreRows

            If prvStructureHead.Item("TabellaLocale") = "F" Then
                ' The table name loses any trailing "#" and gets "_IE" appended; FromString keeps
                ' the name without the suffix.
                prvTableList.Add(New AppDbTable(prvConnection, CStr(prvStructureHead.Item("NomeTabella")).TrimEnd("#"c) & "_IE"))
            Else
                prvTableList.Add(New AppDbTable(prvConnectionLoc, CStr(prvStructureHead.Item("NomeTabella")).TrimEnd("#"c) & "_IE"))
            End If

            prvTableList.Item(i).FromString = CStr(prvStructureHead.Item("NomeTabella")).TrimEnd("#"c)

            j = 0

            ' j counts every mapping row of the sequence, so a key sits at its position in that
            ' sequence: a key on the third row goes to KeyFields(2).
            Do While ((prvStructureRow.Item("Sequenza") = prvStructureHead.Item("Sequenza")) And Not prvStructureRow.NoMoreRows)
                If prvStructureRow.Item("Chiave") = "T" Then
                    prvTableList.Item(i).KeyFields(j) = CStr(prvStructureRow.Item("NomeCampoInt")).TrimEnd("#"c)
                End If
                j += 1
                prvStructureRow.GetNextRow()
            Loop

            prvStructureHead.GetNextRow()
            i += 1

        Loop

        prvStructureIsLoaded = True

    End Sub

    ''' <summary>
    ''' Reads each line, builds one row per sequence from the mapping rows, and inserts it when the
    ''' line differs from the previous one.
    ''' </summary>
    Private Sub Exec_Import()

        Dim CurrRow As Integer
        Dim SeqCorrente As Integer
        Dim CampoExt As Integer
        Dim Valore As String
        Dim NextRow As Boolean
        Dim PrevRow As Integer
        Dim ValoreCampi As New ArrayList()
        Dim UpdateOK As Boolean = False

        prvRetryUpdate = False
        PrevRow = -1

        ' NumFieldExpected + 1 slots, indexed by 0-based external field, keep the raw text written
        ' from the earlier line.
        For Riga As Integer = 0 To NumFieldExpected
            ValoreCampi.Add("") 'Lista stringa di appoggio, con valori numerici pronti da effettuare update
        Next Riga

        With ExtSrcObj

            ' The first line is read before the loop and the next at its end, so EOF is checked
            ' before each line is processed.
            .GetLine()

            Do While Not .EOF

                prvRecordCount += 1

                ' With CompleteRecordOnly, a wrong count rejects the whole line (error 1, nothing
                ' inserted). Otherwise fixed-width needs the exact count and delimited at least
                ' that many, but error 101 is only reported and the line is still processed.
                If (NumFieldExpected <> .FieldCount And prvCompleteRecordOnly) Then
                    GenerateError(1, "[FlatMapExecutor] - Numero campi errato", Nothing)
                Else
                    If prvTipoFlusso = ExtSrcTxt.TypeIE.Fixed Then
                        If (NumFieldExpected <> .FieldCount) Then
                            GenerateError(101, "[FlatMapExecutor] - Numero campi errato", Nothing)
                        End If
                    ElseIf NumFieldExpected > .FieldCount Then
                        GenerateError(101, "[FlatMapExecutor] - Numero campi errato", Nothing)
                    End If

                    Do While Not prvStructureRow.NoMoreRows

                        ' A new Sequenza starts a new row in table Sequenza - 1; PrevRow is -1 at
                        ' the start and after the last mapping row, so each line's first mapping
                        ' row starts a row.
                        If PrevRow <> (prvStructureRow.Item("Sequenza") - 1) Then
                            CurrRow = prvStructureRow.Item("Sequenza") - 1
                            PrevRow = CurrRow
                            SeqCorrente = CurrRow
                            prvTableList.Item(CurrRow).GetNewRow()
                        End If

                        If prvTipoFlusso = ExtSrcTxt.TypeIE.Fixed Then
                            ' Fixed-width has one field per mapping row, in mapping row order.
                            ' Delimited positions are 1-based, so CampoExtDa 3 reads Field(2).
                            CampoExt = prvStructureRow.GetDataTable.Rows.IndexOf(prvStructureRow.GetCurrentRow)
                        Else
                            CampoExt = CInt(prvStructureRow.Item("CampoExtDa") - 1)
                        End If

                        ' UpdateOK turns True once any field differs from the same position on the
                        ' earlier line and stays True for the rest of the line. If every mapped
                        ' field repeats, nothing from this line is inserted.
                        If ValoreCampi.Item(CampoExt) <> .Field(CampoExt) Then
                            UpdateOK = True
                        End If

                        Valore = .Field(CampoExt)

                        'campo numerico: rimozione spazi ed eventuale segno finale
                        If prvStructureRow.Item("TipoCampoInt") = FieldType.INT Then

                            Valore = Valore.Replace(" ", "")

                            'Valore numerico con segno, posto alla sinistra della stringa
                            If prvCheckSignInRightPos Then
                                If Valore.EndsWith("-") Then
                                    Valore = "-" & Valore.Substring(0, Valore.Length - 1)
                                End If
                            End If

                            If prvCorreggiPunteggiaturaNum Then
                                Valore = ConvertiPunteggiaturaNumero(Valore)
                            End If
                        End If

                        ' A blank value takes ValoreDefault. Without one, error 4 and Exit Do drop
                        ' the remaining mapping rows of the line, so the row being built and later
                        ' sequences are not inserted.
                        If Valore.Trim = "" Then
                            If prvStructureRow.Item("ValoreDefault") IsNot System.DBNull.Value Then
                                Valore = prvStructureRow.Item("ValoreDefault")
                            Else
                                GenerateError(4, "[FlatMapExecutor] - Impossibile stabilire il valore da associare al campo " & prvStructureRow.Item("NomeCampoInt"), Nothing)
                                Exit Do
                            End If
                        End If

                        ' A failed type check drops the rest of the line the same way.
                        If Not CheckFieldType(prvStructureRow.Item("TipoCampoInt"), Valore) Then
                            GenerateError(2, "[FlatMapExecutor] - Tipo campo errato", Nothing)
                            Exit Do
                        End If


                        ' When NomeCampoInt is not a column of the target table, the value is
                        ' skipped without error, but it still counts toward UpdateOK.
                        If CType(prvTableList.Item(CurrRow), AppDbTable).GetCurrentRow.Table.Columns.Contains(prvStructureRow.Item("NomeCampoInt")) Then

                            If prvStructureRow.Item("TipoCampoInt") = FieldType.VARCHAR Or _
                               prvStructureRow.Item("TipoCampoInt") = FieldType.FIXCHAR Then

                                If prvTrimStringField Then
                                    ValoreCampi(CampoExt) = .Field(CampoExt)
                                    prvTableList.Item(CurrRow)(prvStructureRow.Item("NomeCampoInt")) = Valore.Trim
                                Else
                                    ValoreCampi(CampoExt) = .Field(CampoExt)
                                    prvTableList.Item(CurrRow)(prvStructureRow.Item("NomeCampoInt")) = Valore
                                End If
                            Else
                                ' A non-string value is first assigned as text; if the column
                                ' rejects it with ArgumentException, it is converted with CDec.
                                ValoreCampi(CampoExt) = .Field(CampoExt)
                                Try
                                    prvTableList.Item(CurrRow)(prvStructureRow.Item("NomeCampoInt")) = Valore
                                Catch exc As ArgumentException
                                    prvTableList.Item(CurrRow)(prvStructureRow.Item("NomeCampoInt")) = CDec(Valore)
                                    ' Forzatura a numero in caso di valuta in inserimento
                                End Try
                            End If
                        End If
                        NextRow = prvStructureRow.GetNextRow()

                        ' After the last mapping row PrevRow becomes -1, so the check below holds
                        ' and the last sequence's row is finished.
                        If Not NextRow Then
                            PrevRow = -1
                        End If

                        ' A row is finished when the next mapping row belongs to another sequence
                        ' or none is left, and only if the line changed.
                        If (PrevRow <> prvStructureRow.Item("Sequenza") - 1) And UpdateOK Then

                            ' Within a line the parameter cursor only moves forward: it skips
                            ' earlier sequences, then copies each Valore of the current sequence
                            ' into its column, overwriting mapped values.
                            Do While Not prvStructureParam.NoMoreRows AndAlso prvStructureParam.Item("Sequenza") - 1 < SeqCorrente
                                prvStructureParam.GetNextRow()
                            Loop

                            Do While Not prvStructureParam.NoMoreRows AndAlso SeqCorrente = prvStructureParam.Item("Sequenza") - 1

                                prvTableList.Item(CurrRow)(prvStructureParam.Item("NomeCampoInt")) = prvStructureParam.Item("Valore")
                                prvStructureParam.GetNextRow()
                            Loop

                            Dim Cancel As Boolean = False

                            RaiseEvent BeforeUpdate(Cancel, ExtSrcObj.PercentDone, CType(prvTableList.Item(CurrRow), AppDbTable).GetCurrentRow)

                            If Not Cancel Then
                                ' The flag is reset before each attempt, so the loop repeats only
                                ' while the ImportError handler keeps setting it.
                                Do
                                    prvRetryUpdate = False
                                    Try
                                        CType(prvTableList.Item(CurrRow), AppDbTable).Insert()
                                    Catch exc As AppDbViolatedIndex
                                        GenerateError(3, "[FlatMapExecutor] - Valore duplicato indice su tabella " & exc.TableName, CType(prvTableList.Item(CurrRow), AppDbTable).GetCurrentRow)
                                    Catch exc As Exception
                                        GenerateError(10, exc.ToString, CType(prvTableList.Item(CurrRow), AppDbTable).GetCurrentRow)
                                    End Try
                                Loop While prvRetryUpdate

                                If Not UseTransaction Then
                                    CType(prvTableList.Item(CurrRow), AppDbTable).Update()
                                End If

                            End If

                        End If

                    Loop

                End If

                .GetLine()

                ' Change detection and both cursors start over for the next line.
                UpdateOK = False
                prvStructureRow.MoveToFirst()
                prvStructureParam.MoveToFirst()

            Loop

        End With

        ' Pending inserts from the whole file are written here, one Update per table.
        If UseTransaction Then
            For i As Integer = 0 To prvTableList.Count - 1
                prvTableList(i).Update()
            Next
        End If

    End Sub

    Public Sub Exec_Export()

    End Sub

    ''' <summary>
    ''' Any type other than VARCHAR, FIXCHAR or INT returns the default False, so such mapping rows
    ''' fail with error 2.
    ''' </summary>
    Private Function CheckFieldType(ByVal FieldType As FieldType, ByVal Field As String) As Boolean

        Select Case FieldType

            Case FieldType.VARCHAR, FieldType.FIXCHAR

                Return True

            Case FieldType.INT

                Return IsNumeric(Field)

        End Select

    End Function

    ''' <summary>
    ''' Line-level errors pass Nothing as the row; insert failures pass the row that failed.
    ''' </summary>
    Private Sub GenerateError(ByVal ErrorCode As Integer, ByVal Msg As String, ByRef CurrentRow As DataRow)

        prvErrorCount += 1
        RaiseEvent ImportError(New MapExecException(ErrorCode, Msg), CurrentRow, prvRetryUpdate)
        If ShowError = True Then
            MsgBox(Msg)
        End If

    End Sub

    ''' <summary>
    ''' Example with file separators "." and "," and culture separators "," and ".": "1,234.50"
    ''' splits at 5 into "1,234" and "50" and becomes "1.234,50", while "1,234" becomes "1.234".
    ''' </summary>
    Private Function ConvertiPunteggiaturaNumero(ByVal Numero As String) As String

        Dim PosDecSep As Integer
        Dim DecPart As String

        If Numero.Length = 0 Then
            Return ""
        End If

        ' The last occurrence is taken as the decimal point, so earlier ones are treated as part
        ' of the integer part.
        PosDecSep = Numero.LastIndexOf(prvDecimalSeparator)

        If PosDecSep > -1 Then
            DecPart = Numero.Substring(PosDecSep + 1)
            Numero = Numero.Substring(0, PosDecSep)
            Return Numero.Replace(prvGroupSeparator, prvCurrentGroupSep) & prvCurrentDecimalSep & DecPart
        Else
            Return Numero.Replace(prvGroupSeparator, prvCurrentGroupSep)
        End If

    End Function

    ''' <summary>
    ''' Finds the parameter row by structure code, sequence and field name. Before the structure is
    ''' loaded, the getter returns Nothing and the setter does nothing. A set value is copied into
    ''' every row of that sequence inserted later.
    ''' </summary>
    Default Public Property Param(ByVal SeqNum As Integer, ByVal FieldName As String) As Object
        Get

            Dim Chiave(2) As Object

            If prvStructureIsLoaded Then

                Chiave(0) = prvStructureCode
                Chiave(1) = SeqNum
                Chiave(2) = FieldName
                prvStructureParam.SeekRow(Chiave)
                Param = prvStructureParam.Item("Valore")

            Else

            End If

        End Get

        Set(ByVal Value As Object)

            Dim Chiave(2) As Object

            If prvStructureIsLoaded Then

                Chiave(0) = prvStructureCode
                Chiave(1) = SeqNum
                Chiave(2) = FieldName
                prvStructureParam.SeekRow(Chiave)

                prvStructureParam.Item("Valore") = Value

            Else

            End If

        End Set
    End Property

    ''' <summary>
    ''' Pass the name without "_IE" and without any trailing "#"; returns Nothing when no table
    ''' matches.
    ''' </summary>
    Public ReadOnly Property GetImportTable(ByVal TableName As String) As AppDbTable
        Get
            Dim DbTab As AppDbTable

            For Each DbTab In prvTableList

                If DbTab.TableName = TableName & "_IE" Then
                    Return DbTab
                End If
            Next
            Return Nothing

        End Get
    End Property

    Public Property CheckSignInRightPos() As Boolean
        Get
            Return prvCheckSignInRightPos
        End Get
        Set(ByVal Value As Boolean)
            prvCheckSignInRightPos = Value
        End Set
    End Property

    Public Property CompleteRecordOnly() As Boolean
        Get
            Return prvCompleteRecordOnly
        End Get
        Set(ByVal Value As Boolean)
            prvCompleteRecordOnly = Value
        End Set
    End Property

    Public Property TrimStringField() As Boolean
        Get
            Return prvTrimStringField
        End Get
        Set(ByVal Value As Boolean)
            prvTrimStringField = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing before the first Execute.
    ''' </summary>
    Public ReadOnly Property ExtTextStream() As ExtSrcTxt
        Get
            Return CType(ExtSrcObj, ExtSrcTxt)
        End Get
    End Property

    ''' <summary>
    ''' Counts the lines read in the last Execute, including rejected ones.
    ''' </summary>
    Public ReadOnly Property RecordCount()
        Get
            Return prvRecordCount
        End Get
    End Property

End Class
