' Imports balance figures from a fixed-width or separated text file into a local balance table.
' The engine is built with the file and a list of record-layout codes, LoadStructure caches one
' layout per code, and ExecImport then reads the file line by line. For each line, every cached
' layout is tried in order: the external code at the layout's position is looked up in DBLoc, and
' the TrovatiDati event lets a handler supply the target connection or skip that code. ImportaDati
' then consumes the consecutive lines that share that code, and raises BeforeUpdate before each
' insert. Problems go to an error table through HandleError, and both tables are written when the
' group ends.
Imports AppObject
Imports ImpExpData.ExternalSource
Public Class DatiBilImpEngine
    Private prvCodTracciato() As Integer
    Private prvFileName As String
    Private prvFilePath As String
    Private prvAppEnv As AppEnv
    ''' <summary>
    ''' Cache of layout details keyed by layout code, filled by LoadStructure and read by
    ''' ExecImport.
    ''' </summary>
    Private StruttTrac As New Hashtable()
    Private prvTracciati As AppDBBaseClass.Tracciati
    Private prvStructureHead As AppDBBaseClass.TracciatoTeste
    Private prvStructureRow As AppDBBaseClass.TracciatoRighe
    Private prvStructureParam As AppDBBaseClass.TracciatoParametri
    Private prvDBLoc As AppDBBaseClass.Aziende
    Private ExtSrc As ExtSrcTxt
    ''' <summary>
    ''' External codes that a TrovatiDati handler asked to skip; they stay skipped for the rest of
    ''' the run.
    ''' </summary>
    Private prvDatiDaSaltare As New System.Collections.Specialized.StringCollection()
    Private prvNumeroDecimali As Integer = 0

    Private DatiImpErr As AppDBBaseClass.DatiExtErroriImp
    Private TotError As Integer

    Private saltaRigaSeErrore As Boolean

    Private prvDecimalSeparator As String
    Private prvGroupSeparator As String
    ''' <summary>
    ''' The culture separators are captured when the instance is created and are the target of
    ''' ConvertiPunteggiaturaNumero.
    ''' </summary>
    Private prvCurrentDecimalSep As String = System.Windows.Forms.Application.CurrentCulture.NumberFormat.CurrencyDecimalSeparator
    Private prvCurrentGroupSep As String = System.Windows.Forms.Application.CurrentCulture.NumberFormat.CurrencyGroupSeparator
    ''' <summary>
    ''' Set again for each layout in ExecImport: True when the layout's decimal or group separator
    ''' differs from the current culture's.
    ''' </summary>
    Private prvCorreggiPunteggiaturaNum As Boolean = False

    Public SegnalaCampiMancanti As Boolean = False
    Public MostraErrori As Boolean = False

    ''' <summary>
    ''' Raised once per matched external code; the handler can set SaltaImportazione to skip it.
    ''' </summary>
    Public Event TrovatiDati(ByRef InfoTabella As InfoTrovatiDatiEventArgs)
    ''' <summary>
    ''' Raised before each insert with the progress and the pending row; setting Cancel leaves the
    ''' row out.
    ''' </summary>
    Public Event BeforeUpdate(ByRef Cancel As Boolean, ByVal PercentDone As Long, ByRef CurrentRow As DataRow)

    Public Sub New(ByRef CodiceTracciato() As Integer, ByRef FileName As String, ByRef FilePath As String, ByRef CurrAppEnv As AppEnv)
        prvCodTracciato = CodiceTracciato
        prvFileName = FileName
        prvFilePath = FilePath
        prvAppEnv = CurrAppEnv
        prvTracciati = New AppDBBaseClass.Tracciati(CurrAppEnv.EnvConnGlobal.Conn)
        prvAppEnv = CurrAppEnv
        ' DBLoc is loaded once here so that ExecImport can resolve every external code with
        ' SelectRow.
        prvDBLoc = New AppDBBaseClass.Aziende(CurrAppEnv.EnvConnGlobal.Conn, "DBLoc")
        prvDBLoc.GetTable()
    End Sub

    Public Property NumeroDecimali() As Integer
        Get
            Return prvNumeroDecimali
        End Get
        Set(ByVal Value As Integer)
            ' Allowed range is 0 to 5, because amounts are later divided by 10 raised to this
            ' value.
            If Value < 0 Or Value > 5 Then
                Throw New ArgumentException("Specificati troppi decimali")
            End If
            prvNumeroDecimali = Value
        End Set
    End Property

    ''' <summary>
    ''' Must run before ExecImport, which reads layouts from StruttTrac by code; a code listed twice
    ''' is loaded only once.
    ''' </summary>
    Public Sub LoadStructure()
        Dim i, CodTracciato As Integer
        Dim DettTracciato As DettaglioTracciatoDati
        For i = 0 To prvCodTracciato.GetUpperBound(0)
            CodTracciato = prvCodTracciato(i)
            If Not StruttTrac.Contains(CodTracciato) Then
                prvTracciati.GetStructure(CodTracciato)
                prvStructureHead = prvTracciati.StructureHead
                prvStructureRow = prvTracciati.StructureRow
                prvStructureParam = prvTracciati.StructureRowParameters
                DettTracciato = New DettaglioTracciatoDati(prvStructureHead, prvStructureRow)
                StruttTrac.Add(CodTracciato, DettTracciato)
            End If
        Next
    End Sub

    Public Sub ExecImport()
        Dim RigaOK As Boolean
        Dim CodiceEsterno As String
        Dim InfoDati As InfoTrovatiDatiEventArgs
        Dim RowsFound() As DataRow
        Dim DettTracciato As DettaglioTracciatoDati
        Dim i As Integer

        ' RigaOK True means ImportaDati already left the next unread line current, so the next
        ' pass must not fetch again.
        RigaOK = False
        Try
            ExtSrc = New ExtSrcTxt(prvFileName, prvFilePath, ExtSrcTxt.TypeIE.Fixed, ExtSrcTxt.Direction.Import)
        Catch e As System.IO.FileNotFoundException
            MsgBox("Il file specificato non è valido! Controllare il percorso del file", MsgBoxStyle.Critical)
            Exit Sub
        Catch e As System.IO.IOException
            MsgBox("Errore generico durante la lettura del file specificato! Impossibile continuare", MsgBoxStyle.Critical)
            Exit Sub
        End Try
        With ExtSrc
            ' Any error opening the file other than those caught above propagates to the caller.
            Do While Not .EOF
                If Not RigaOK Then
                    .FetchLine()
                End If
                RigaOK = False
                ' After ImportaDati returns, the remaining layouts in this pass parse the line it
                ' left current rather than the one that started the pass.
                For i = 0 To prvCodTracciato.GetUpperBound(0)
                    DettTracciato = StruttTrac(prvCodTracciato(i))
                    .RecordType = DettTracciato.TipoTracciato
                    If DettTracciato.TipoTracciato = ExtSrcTxt.TypeIE.Separator Then
                        .FieldSeparator = DettTracciato.FieldSeparator
                    Else
                        .FieldFromTo = DettTracciato.FieldFromTo
                    End If
                    saltaRigaSeErrore = DettTracciato.SaltaRigaSeErrore
                    prvDecimalSeparator = DettTracciato.DecimalSeparator
                    prvGroupSeparator = DettTracciato.GroupSeparator
                    ' Punctuation correction is needed only when both the decimal and the group
                    ' separator differ in any way from the current culture's.
                    If prvDecimalSeparator = prvCurrentDecimalSep AndAlso prvGroupSeparator = prvCurrentGroupSep Then
                        prvCorreggiPunteggiaturaNum = False
                    Else
                        prvCorreggiPunteggiaturaNum = True
                    End If
                    .ParseLine()
                    Dim tabExtData As DataTable = DettTracciato.StructureRowDT
                    ' Layout positions are 1-based, while Field is indexed from 0.
                    CodiceEsterno = .Field(DettTracciato.CodExtPos - 1)
                    RowsFound = prvDBLoc.SelectRow("CodiceEsterno='" & CodiceEsterno & "'")
                    If RowsFound.Length > 0 Then 'Bella e' Fatta
                        ' A code already in the skip list is passed over without raising
                        ' TrovatiDati again.
                        If Not prvDatiDaSaltare.Contains(CodiceEsterno) Then
                            InfoDati = New InfoTrovatiDatiEventArgs(RowsFound(0)("Codice"), CodiceEsterno)
                            InfoDati.ConnessioneDBLoc = prvAppEnv.EnvConnLocal.Conn
                            RaiseEvent TrovatiDati(InfoDati)
                            If InfoDati.SaltaImportazione Then
                                prvDatiDaSaltare.Add(CodiceEsterno)
                                ' Leaves the layout loop, so RigaOK stays False and the next line
                                ' is fetched.
                                Exit For
                            End If
                            Me.ImportaDati(DettTracciato, InfoDati)
                            RigaOK = True
                        End If
                    End If
                Next
            Loop
        End With
    End Sub

    Private Sub ImportaDati(ByRef DettTracciato As DettaglioTracciatoDati, ByRef InfoDati As InfoTrovatiDatiEventArgs)
        Dim PosCampo As Integer
        Dim CodInt As Integer
        ' Rows are written through the connection supplied in the event args, not through the
        ' global connection.
        Dim DatiBiImp As AppDBBaseClass.DatiBilancio = New AppDBBaseClass.DatiBilancio(InfoDati.ConnessioneDBLoc, "DatiBlancioMultipli")
        Dim hasError As Boolean
        Dim RowsFound() As DataRow

        Me.DatiImpErr = New AppDBBaseClass.DatiExtErroriImp(InfoDati.ConnessioneDBLoc, "DatiBilImpErr")
        ' Clears earlier log entries for this definition, so the error table only holds the
        ' results of this run.
        Me.DatiImpErr.CancellaLog(InfoDati.CodDefinizione)

        With ExtSrc
            ' Consumes consecutive lines while their external code still matches, so the lines of
            ' one code must be adjacent in the file.
            Do While Not .EOF AndAlso .Field(DettTracciato.CodExtPos - 1) = InfoDati.CodDBLocEst
                Try
                    ' Spins until the count of tenth-milliseconds since midnight differs from the
                    ' last inserted CodInterno. For example, 10:00:00.0001 gives 36000.0001 ×
                    ' 10000 = 360000001. CodInt only changes after an insert attempt, so rows with
                    ' errors do not advance it.
                    Do

                    Loop While CDbl(CodInt) = Int(Date.Now.Subtract(Date.Today).TotalSeconds * 10000)
                    hasError = False
                    DatiBiImp.GetNewRow()
                    DatiBiImp.Item("CodDefinizione") = InfoDati.CodDefinizione
                    DatiBiImp.Item("CodInterno") = Int(Date.Now.Subtract(Date.Today).TotalSeconds * 10000)
                    ' PosCampo records which field is being read, so the non-numeric error below
                    ' can quote the raw value.
                    PosCampo = DettTracciato.CodContoPos - 1
                    DatiBiImp.Item("CodConto") = Me.LeggiValoreFile(DettTracciato.CodContoPos - 1, DettTracciato.StructureRowOrd(1))
                    PosCampo = DettTracciato.DescrizionePos - 1
                    DatiBiImp.Item("Descrizione") = Me.LeggiValoreFile(DettTracciato.DescrizionePos - 1, DettTracciato.StructureRowOrd(2))
                    PosCampo = DettTracciato.ImportoPos - 1
                    ' The divisor is derived from NumeroDecimali: a raw "12345" with 2 decimals
                    ' becomes 12345 / 100 = 123.45.
                    DatiBiImp.Item("Importo") = Me.LeggiValoreFile(DettTracciato.ImportoPos - 1, DettTracciato.StructureRowOrd(3)) / (10 ^ prvNumeroDecimali)
                    ' A fifth field definition means the layout also carries the external company
                    ' code.
                    If DettTracciato.StructureRowOrd.Count = 5 Then
                        PosCampo = DettTracciato.SocietaExtPos - 1
                        DatiBiImp.Item("SocietaExt") = LeggiValoreFile(DettTracciato.SocietaExtPos - 1, DettTracciato.StructureRowOrd(4))
                    End If
                    ' Error 1: an account code already present in this table with a different
                    ' description blocks the insert.
                    RowsFound = DatiBiImp.SelectRow("CodConto='" & DatiBiImp.Item("CodConto") & "'")
                    If RowsFound.Length > 0 AndAlso _
                        RowsFound(0)("Descrizione") <> DatiBiImp.Item("Descrizione") Then
                        Me.HandleError(1, "[ImportaDatiExt] - Riga con codice già inserito ma descrizione differente nello stesso file", CInt(ExtSrc.FilePos), InfoDati.CodDefinizione)
                        hasError = True
                    End If
                    ' Error 2: the same check against the balance data that the TrovatiDati
                    ' handler supplied as existing.
                    RowsFound = InfoDati.DatiBilancioEsistenti.Select("CodConto='" & DatiBiImp.Item("CodConto") & "'")
                    If RowsFound.Length > 0 AndAlso _
                        RowsFound(0)("Descrizione") <> DatiBiImp.Item("Descrizione") Then
                        Me.HandleError(2, "[ImportaDatiExt] - Riga con codice già inserito ma descrizione differente nel file:" & ExtSrc.FileName, CInt(ExtSrc.FilePos), InfoDati.CodDefinizione)
                        hasError = True
                    End If
                    If Not hasError Then
                        Try
                            Dim StopOp As Boolean
                            StopOp = False
                            RaiseEvent BeforeUpdate(StopOp, ExtSrc.PercentDone, DatiBiImp.GetCurrentRow)
                            ' A handler sets the flag to leave this row out.
                            If Not StopOp Then DatiBiImp.Insert()
                        Catch exc As AppDb.AppDbViolatedIndex
                            Me.HandleError(3, "[DataImpEngine] - Valore duplicato indice sulla tabella", CInt(ExtSrc.FilePos), InfoDati.CodDefinizione)
                        Catch exc As Exception
                            Me.HandleError(10, exc.ToString, CInt(ExtSrc.FilePos), InfoDati.CodDefinizione)
                        End Try
                        ' The CodInterno just used becomes the value the next row's wait loop must
                        ' move past.
                        CodInt = DatiBiImp.Item("CodInterno")
                    End If
                Catch ex As IncorrectFieldTypeException
                    Me.HandleError(11, "Dato non numerico in campo numerico!" & ControlChars.CrLf & "Codice: " & DatiBiImp.Item("CodConto") & ControlChars.Cr & ControlChars.Lf & "Valore: " & ExtSrc.Field(PosCampo), CInt(ExtSrc.FilePos), InfoDati.CodDefinizione)
                End Try
                ' Advancing and reparsing here is what lets ExecImport keep the line that ended
                ' the loop without fetching again.
                .FetchLine()
                .ParseLine()
            Loop

        End With
        ' Only here are the accumulated rows and the error log written to the database.
        DatiBiImp.Update()
        DatiImpErr.Update()
    End Sub

    Private Function LeggiValoreFile(ByVal FieldPos As Integer, ByRef DettCampoTracciato As DataRowView) As Object
        Dim ValoreLetto As String
        With Me.ExtSrc

            ' For numeric fields, a trailing minus is moved to the front, so "123-" becomes
            ' "-123".
            If .Field(FieldPos).EndsWith("-") AndAlso DettCampoTracciato("TipoCampoInt") = FieldType.INT Then
                .Field(FieldPos) = "-" & .Field(FieldPos).Substring(0, .Field(FieldPos).Length - 1)
            End If

            ' For a blank field, the layout's default is written into the field and then validated
            ' like file data. If there is no default, text types give "" and other types give 0,
            ' unless SegnalaCampiMancanti asks for an exception instead.
            If .Field(FieldPos).Trim = "" Then
                If (DettCampoTracciato("ValoreDefault") IsNot DBNull.Value) Then
                    .Field(FieldPos) = DettCampoTracciato("ValoreDefault")
                ElseIf Not Me.SegnalaCampiMancanti Then
                    If DettCampoTracciato("TipoCampoInt") = FieldType.VARCHAR Or DettCampoTracciato("TipoCampoInt") = FieldType.FIXCHAR Then
                        Return ""
                    Else
                        Return 0
                    End If
                Else
                    Throw New DefaultValueNotDefinedException
                End If
            End If

            ValoreLetto = .Field(FieldPos)
            ' Separators are converted only for numeric fields, before the IsNumeric check, so
            ' that a value in the file's format is judged in the current culture's format.
            If DettCampoTracciato("TipoCampoInt") = FieldType.INT AndAlso prvCorreggiPunteggiaturaNum Then ValoreLetto = ConvertiPunteggiaturaNumero(ValoreLetto)
            If Not CheckFieldType(DettCampoTracciato("TipoCampoInt"), ValoreLetto) Then
                Throw New IncorrectFieldTypeException()
            End If

            If DettCampoTracciato("TipoCampoInt") = FieldType.VARCHAR Or DettCampoTracciato("TipoCampoInt") = FieldType.FIXCHAR Then
                Return ValoreLetto.Trim
            Else
                Try
                    Return ValoreLetto
                Catch ex As System.ArgumentException
                    Return CDec(ValoreLetto)
                Catch ex As Exception
                    Throw New IncorrectFieldTypeException
                End Try
            End If
        End With
    End Function

    Private Function CheckFieldType(ByVal FieldType As FieldType, ByVal Field As String) As Boolean
        ' Any type other than those listed falls through and returns False, which makes
        ' LeggiValoreFile raise IncorrectFieldTypeException.
        Select Case FieldType
            Case FieldType.INT
                Return IsNumeric(Field)
            Case FieldType.VARCHAR, FieldType.FIXCHAR
                Return True
        End Select
    End Function

    Private Sub HandleError(ByVal Number As Integer, ByRef Message As String, ByVal RowNumber As Integer, ByVal CodDef As Integer)
        ' Every call is counted in TotError, whatever its number.
        TotError += 1
        Dim type As EventLogEntryType
        Dim msgBoxTyp As MsgBoxStyle
        ' Numbers below 100 are critical; higher numbers are logged with the exclamation style.
        If Number < 100 Then
            msgBoxTyp = MsgBoxStyle.Critical
            type = EventLogEntryType.Error
        Else
            msgBoxTyp = MsgBoxStyle.Exclamation
            type = EventLogEntryType.Warning
        End If
        If MostraErrori Then
            MsgBox("Riga n.ro " & RowNumber & " : " & Message, msgBoxTyp)
        End If
        ' The log is written even when MostraErrori is False; it reaches the database only with
        ' DatiImpErr.Update at the end of ImportaDati.
        DatiImpErr.ScriviLog(CodDef, RowNumber, msgBoxTyp, Number, Message)
    End Sub

    Private Function ConvertiPunteggiaturaNumero(ByVal Numero As String) As String
        Dim pos As Integer
        Dim Dec As String

        If Numero.Length = 0 Then Return ""
        ' The last occurrence of the file's decimal separator splits off the decimals. Example:
        ' with "," for decimals and "." for groups in the file, and the culture using "." and ",",
        ' "1.234,56" splits at position 5 into "1.234" and "56", giving "1,234.56".
        pos = Numero.LastIndexOf(Me.prvDecimalSeparator)
        If pos > -1 Then
            Dec = Numero.Substring(pos + 1)
            Numero = Numero.Substring(0, pos)
            Return Numero.Replace(prvGroupSeparator, prvCurrentGroupSep) & prvCurrentDecimalSep & Dec
        Else
            ' With no decimal separator, only the group separators are swapped.
            Return Numero.Replace(prvGroupSeparator, prvCurrentGroupSep)
        End If
    End Function

End Class
