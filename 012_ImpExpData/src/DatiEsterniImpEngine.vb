Option Strict Off
Option Explicit On 
Imports AppObject
Imports AppDb

Public Class DatiEsterniImpEngine
    'Variabili globali
    Private prvCodTracciato() As Integer
    Private prvFileName As String
    Private prvFilePath As String
    Private ExtSrc As ExtSrcTxt
    Private prvTracciati As AppDBBaseClass.Tracciati
    Private StruttTrac As New Hashtable
    Private prvStructureHead As AppDBBaseClass.TracciatoTeste
    Private prvStructureRow As AppDBBaseClass.TracciatoRighe
    Private prvStructureParam As AppDBBaseClass.TracciatoParametri
    Private prvAnalizImp As AnalizzatoreImportazione
    Private prvDBLoc As AppDBBaseClass.Aziende
    Private prvGlobalConnection As AppDb.AppDbConnection
    Private prvLocalConnection As AppDb.AppDbConnection
    Private prvAppEnv As AppObject.AppEnv
    Private prvNumeroDecimali As Integer = 0
    Private saltaRigaSeErrore As Boolean
    'Variabili di supporto per la gestione delle macro-differenze per
    'la punteggiatura fra sistemi operativi/versioni di M$ Office
    Private prvDecimalSeparator As String
    Private prvGroupSeparator As String
    Private prvCurrentDecimalSep As String = System.Windows.Forms.Application.CurrentCulture.NumberFormat. _
                                                CurrencyDecimalSeparator
    Private prvCurrentGroupSep As String = System.Windows.Forms.Application.CurrentCulture.NumberFormat. _
                                                CurrencyGroupSeparator
    Private prvCorreggiPunteggiaturaNum As Boolean = False
    'variabile che conterrà il delimitatore di stringa eventualmente specificato all'interno del tracciato
    Private prvDelimitatoreStringa As String
    'Variabile contenente la lista dei codici dei Clienti/Fornitori
    'di cui non importare i dati
    Private prvDatiDaSaltare As New Specialized.StringCollection
    Private TotError As Integer

    'DataSet contenente le righe degli errori eventualmente rilevati
    'durante il processo di importazione
    Private DatiImpErr As AppDBBaseClass.DatiEsterniErroriImp

    'Se viene impostata a True il programma segnala tutti i campi non specificati nel file
    Public SegnalaCampiMancanti As Boolean = False
    Public MostraErrori As Boolean = False

    ''' <summary>
    ''' Handlers receive the destination code, the company code and the local connection, and can
    ''' set SaltaImportazione to skip that company.
    ''' </summary>
    Public Event TrovatiDati(ByRef InfoTabella As InfoTrovatiDatiEsterniEventArgs)
    Public Event BeforeUpdate(ByRef Cancel As Boolean, ByVal PercentDone As Long, ByRef CurrentRow As DataRow)

    Public Property NumeroDecimali() As Integer
        Get
            Return prvNumeroDecimali
        End Get
        Set(ByVal Value As Integer)
            ' Accepted range is 0 to 5 decimals.
            If Value < 0 Or Value > 5 Then
                Throw New ArgumentException("Specificati troppi decimali")
            End If
            prvNumeroDecimali = Value
        End Set
    End Property

    Public Sub New(ByRef CodiceTracciato() As Integer, ByRef FileName As String, _
                   ByRef FilePath As String, ByRef CurrAppEnv As AppObject.AppEnv)
        prvCodTracciato = CodiceTracciato
        prvFileName = FileName
        prvFilePath = FilePath
        prvGlobalConnection = CurrAppEnv.EnvConnGlobal.Conn
        prvLocalConnection = CurrAppEnv.EnvConnLocal.Conn
        ' The company table is loaded once and used to map external codes to company codes.
        prvDBLoc = New AppDBBaseClass.Aziende(prvGlobalConnection, "DBLoc")
        prvDBLoc.GetTable()
        prvTracciati = New AppDBBaseClass.Tracciati(prvGlobalConnection)
        prvAppEnv = CurrAppEnv
    End Sub

    Public Sub LoadStructure()
        Dim i As Integer
        Dim CodTracciato As Integer
        Dim ObjDettTrac As DettaglioTracciatoDatiEsterni

        'Carica la struttura del tracciato corrente solo se questa
        'non è già stata caricata precedentemente
        For i = 0 To prvCodTracciato.GetUpperBound(0)
            CodTracciato = prvCodTracciato(i)
            If Not StruttTrac.Contains(CodTracciato) Then
                prvTracciati.GetStructure(CodTracciato)
                prvStructureHead = prvTracciati.StructureHead
                prvStructureRow = prvTracciati.StructureRow
                prvStructureParam = prvTracciati.StructureRowParameters
                'Crea l'oggetto che conterrà i dettagli del tracciato
                ObjDettTrac = New DettaglioTracciatoDatiEsterni(prvStructureHead, _
                                                        prvStructureRow)
                'Carica nella Hashtable i dettagli del tracciato caricato
                StruttTrac.Add(CodTracciato, ObjDettTrac)
                ' Only one string delimiter is kept. The one from the last newly loaded layout
                ' applies to all layouts.
                prvDelimitatoreStringa = ObjDettTrac.DelimitatoreStringa
            End If
        Next i
    End Sub

    Public Sub ExecImport()
        'Dichiarazione variabili
        Dim CodCliFor, CodAzi As String, DestCodCliFor, CodiceAzienda As String
        Dim ObjDettTrac As DettaglioTracciatoDatiEsterni
        Dim SegnalaCampoPiuVolteSpecificato, Esci As Integer
        Dim DatiTrovati As Boolean = False
        Dim drRow As DataRow
        Dim dtStruttura As DataTable
        Dim drRows() As DataRow
        Dim RowIndex As Integer
        Dim InfoTrac As InfoTrovatiDatiEsterniEventArgs

        'Prova ad aprire il file indicato
        Try
            ' The file is opened as fixed-width. The actual record type is set for each layout
            ' before every parse.
            ExtSrc = New ExtSrcTxt(prvFileName, prvFilePath, ExtSrcTxt.TypeIE.Fixed, ExtSrcTxt.Direction.Import)
            ExtSrc.StringDelimiter = """"c
        Catch except As System.IO.FileNotFoundException
            MsgBox("Il file specificato non è valido! Controllare il percorso del file", _
                   MsgBoxStyle.Critical)
            Exit Sub
        Catch except As System.IO.IOException
            MsgBox("Errore generico durante la lettura del file specificato! Impossibile continuare", _
            MsgBoxStyle.Critical)
            Exit Sub
        End Try

        'Esegue la ricognizione di tutti i CLFR dichiarati nel file
        With ExtSrc
            Do Until .EOF
                ' After ImportaDati returns, the reader already holds the first line of the next
                ' company, parsed with that layout, so a new line is fetched only when nothing was
                ' imported from the current one.
                If Not DatiTrovati Then
                    .FetchLine()
                End If
                DatiTrovati = False
                For Esci = 0 To prvCodTracciato.GetUpperBound(0)
                    'legge e fa il parsing di una riga del file
                    'Legge il dettaglio del record corrente
                    ObjDettTrac = StruttTrac.Item(prvCodTracciato(Esci))
                    .RecordType = ObjDettTrac.TipoTracciato
                    If ObjDettTrac.TipoTracciato = ExtSrcTxt.TypeIE.Separator Then
                        .FieldSeparator = ObjDettTrac.FieldSeparator
                    Else
                        .FieldFromTo = ObjDettTrac.FieldFromTo
                    End If
                    'Sceglie se saltare la riga dati in caso di errore durante l'importazione
                    saltaRigaSeErrore = ObjDettTrac.SaltaRigaSeErrore

                    'Memorizza la punteggiatura utilizzata nel file corrente
                    'nelle proprietà predisposte
                    prvDecimalSeparator = ObjDettTrac.DecimalSeparator
                    prvGroupSeparator = ObjDettTrac.GroupSeparator
                    'Determina se la punteggiatura numerica utilizzata
                    'all'interno del tracciato corrente è la stessa utilizzata
                    'dal Sistema Operativo
                    If prvDecimalSeparator = prvCurrentDecimalSep AndAlso prvGroupSeparator = prvCurrentGroupSep Then
                        prvCorreggiPunteggiaturaNum = False
                    Else
                        prvCorreggiPunteggiaturaNum = True
                    End If

                    ' The same line is parsed again for each layout, using the type, separator or
                    ' positions set just above.
                    .ParseLineQuoted()
                    'Memorizza le righe della tabella ExtSrc (PosRiga, Colonna, DaPos, AlPos, Tipo)
                    '(ossia le rige del tracciato file che sono marcate come PosRiga valida)
                    dtStruttura = ObjDettTrac.StructureRowDT
                    ' Layout positions are 1-based, so 1 is subtracted. Ordered rows 0 and 1
                    ' describe the key fields; data fields start at index 3.
                    CodCliFor = CStr(Me.LeggiValoreFile(ObjDettTrac.CodLocDBPos - 1, _
                                        ObjDettTrac.StructureRowOrd(0)))
                    DestCodCliFor = CStr(Me.LeggiValoreFile(ObjDettTrac.CodTabellaPos - 1, _
                                        ObjDettTrac.StructureRowOrd(1)))
                    'Ricava il codice dell'azienda corrente dato il codice CLFR relativo
                    drRows = prvDBLoc.SelectRow("CodiceEsterno='" & Replace(CodCliFor, "'", "''") & "'")
                    If drRows.Length > 0 Then
                        ' A code that a handler has skipped once is ignored for every later line
                        ' and every other layout, so TrovatiDati is not raised for it again.
                        If Not prvDatiDaSaltare.Contains(CodCliFor) Then
                            InfoTrac = New InfoTrovatiDatiEsterniEventArgs(DestCodCliFor, _
                                                    CInt(drRows(0).Item("Codice")), CodCliFor)
                            InfoTrac.ConnessioneDBLoc = prvAppEnv.EnvConnLocal.Conn
                            RaiseEvent TrovatiDati(InfoTrac)
                            If InfoTrac.SaltaImportazione Then
                                'Aggiunge l'elemento all'elenco codici da escludere dall'import
                                'In questo modo nelle altre tabelle non verrà in seguito più rivisto
                                prvDatiDaSaltare.Add(CodCliFor)
                                ' Skipping stops trying the remaining layouts. DatiTrovati stays
                                ' False, so the next pass fetches a new line.
                                Exit For
                            Else
                                Me.ImportaDati(ObjDettTrac, InfoTrac)
                                DatiTrovati = True
                            End If
                        End If
                    End If
                Next Esci
            Loop
        End With
    End Sub

    Private Sub ImportaDati(ByRef DettTracciato As DettaglioTracciatoDatiEsterni, _
                            ByRef InfoDati As InfoTrovatiDatiEsterniEventArgs)
        'Variabili dichiarate solo per l'evento BeforeUpdate
        Dim Cancel As Boolean
        Dim AppoggioDati As New AppDBBaseClass.DatiEsterni(InfoDati.ConnessioneDBLoc, "DatiEsterniMultipli")
        Dim Colonna As Integer
        Dim Esci As Object
        Dim prvValoreCampoCorrente As String
        Dim DestCampo As Integer, RowIndex As Integer, Punt As Integer
        Dim RigaTrovata As Boolean
        Dim drRows() As DataRow
        Dim drRowOrd As DataRowView
        Dim VioleIndex As AppDbViolatedIndex

        DatiImpErr = New AppDBBaseClass.DatiEsterniErroriImp(InfoDati.ConnessioneDBLoc, "DatiBilImpErr")
        ' Each call clears the error log of this definition before the block is read.
        DatiImpErr.CancellaLog(InfoDati.CodDefinizione)

        'Inizia a leggere il file copiando i dati letti nell'oggetto Ana con i valori
        'letti dal file
        With ExtSrc
            'esce quando il codice del cliente/fornitore è diverso da quello immagazzinato
            Do While Not .EOF AndAlso Me.LeggiValoreFile(DettTracciato.CodLocDBPos - 1, _
                                    DettTracciato.StructureRowOrd(0)) = InfoDati.CodDBLocEst
                ' An error on any field abandons the rest of that line. Rows already inserted for
                ' the line are kept, and reading continues with the next line.
                Try
                    RigaTrovata = False

                    For RowIndex = 3 To DettTracciato.StructureRowOrd.Count - 1
                        drRowOrd = DettTracciato.StructureRowOrd(RowIndex)
                        If DettTracciato.TipoTracciato = ExtSrcTxt.TypeIE.Separator Then
                            ' Delimited layouts take the field number from CampoExtDa, fixed
                            ' layouts from NomeCampoExt. Both are 1-based.
                            Colonna = CInt(drRowOrd.Item("CampoExtDa") - 1)
                        Else
                            Colonna = CInt(drRowOrd.Item("NomeCampoExt") - 1)
                        End If
                        AppoggioDati.GetNewRow()
                        AppoggioDati.Item("CodDefinizione") = InfoDati.CodDefinizione
                        AppoggioDati.Item("CodTabella") = InfoDati.CodiceTabella
                        AppoggioDati.Item("PosRiga") = Me.LeggiValoreFile(DettTracciato.PosRigaPos - 1, _
                                                DettTracciato.StructureRowOrd(1))
                        AppoggioDati.Item("Colonna") = DettTracciato.StructureRowOrd(RowIndex).Item("NomeCampoInt")
                        'se è un numero lo divide secondo i decimali
                        If DettTracciato.StructureRowOrd(RowIndex).Item("TipoCampoInt") = FieldType.INT Then
                            ' Numeric fields are scaled by NumeroDecimali. For example, "12345"
                            ' with 2 decimals gives 123.45, and with the default 0 it is
                            ' unchanged.
                            AppoggioDati.Item("Valore") = Me.LeggiValoreFile(Colonna, _
                                        DettTracciato.StructureRowOrd(RowIndex)) / 10 ^ prvNumeroDecimali
                        Else
                            AppoggioDati.Item("Testo") = LeggiValoreFile(Colonna, DettTracciato.StructureRowOrd(RowIndex))
                        End If
                        ' Handlers see the row before it is inserted, together with the progress
                        ' of the file read, and set Cancel to leave it out.
                        Cancel = False
                        RaiseEvent BeforeUpdate(Cancel, ExtSrc.PercentDone, AppoggioDati.GetCurrentRow)
                        If Not Cancel Then AppoggioDati.Insert()
                    Next RowIndex
                Catch VI As AppDbViolatedIndex
                    HandleError(3, "[DataImpEngine] - Valore duplicato indice sulla tabella", ExtSrc.FilePos, InfoDati.CodDefinizione)
                Catch Ex As Exception
                    HandleError(10, Ex.ToString, ExtSrc.FilePos, InfoDati.CodDefinizione)
                End Try

                .FetchLine()
                .ParseLineQuoted()
            Loop

        End With
        ' Data rows and error log rows are written to the database only after the whole block has
        ' been read.
        AppoggioDati.Update()
        Me.DatiImpErr.Update()
    End Sub

    Private Function LeggiValoreFile(ByVal FieldPos As Integer, ByRef DettCampoTracciato As DataRowView) As Object
        Dim Valore As Object
        Dim ValoreCampo As String
        Dim ErrArgomento As ArgumentException
        Dim ErrGenerico As Exception

        With ExtSrc
            'Sposta in testa il segno meno posto in fondo ai valori numerici
            If .Field(FieldPos).EndsWith("-") AndAlso DettCampoTracciato.Item("TipoCampoInt") = FieldType.INT Then
                .Field(FieldPos) = "-" & .Field(FieldPos).TrimStart(" "c).Substring(0, _
                                    .Field(FieldPos).TrimStart(" "c).Length - 1)
            End If

            'Aggiunge lo zero ai valori numerici che iniziano con il punto
            If .Field(FieldPos).Trim().StartsWith(".") AndAlso DettCampoTracciato.Item("TipoCampoInt") = FieldType.INT Then
                ' For example, ".5" becomes "0.5" so that IsNumeric accepts it.
                .Field(FieldPos) = "0" & .Field(FieldPos)
            End If

            'Gestisce i campi non valorizzati nel file
            If .Field(FieldPos).Trim() = "" Then
                If Not DettCampoTracciato.Item("ValoreDefault") Is DBNull.Value Then
                    .Field(FieldPos) = CStr(DettCampoTracciato.Item("ValoreDefault"))
                Else
                    If Not SegnalaCampiMancanti Then
                        If DettCampoTracciato.Item("TipoCampoInt") = FieldType.VARCHAR Or _
                           DettCampoTracciato.Item("TipoCampoInt") = FieldType.FIXCHAR Then
                            Valore = ""
                        Else
                            Valore = 0
                        End If
                        Return Valore
                    End If
                    Throw New DefaultValueNotDefinedException()
                End If
            End If

            ValoreCampo = .Field(FieldPos)
            'Corregge la punteggiatura dei valori numerici se diversa da quella del sistema
            If DettCampoTracciato.Item("TipoCampoInt") = FieldType.INT AndAlso prvCorreggiPunteggiaturaNum Then
                ValoreCampo = ConvertiPunteggiaturaNumero(ValoreCampo)
            End If

            If Not CheckFieldType(CType(DettCampoTracciato.Item("TipoCampoInt"), FieldType), ValoreCampo) Then
                Throw New IncorrectFieldTypeException()
            End If

            If DettCampoTracciato.Item("TipoCampoInt") = FieldType.VARCHAR Or _
               DettCampoTracciato.Item("TipoCampoInt") = FieldType.FIXCHAR Then
                'Rimuove l'eventuale delimitatore di stringa
                If prvDelimitatoreStringa <> "" Then
                    ' Only the first character of the delimiter is trimmed, and surrounding spaces
                    ' are kept.
                    Valore = ValoreCampo.Trim(CChar(prvDelimitatoreStringa))
                Else
                    Valore = ValoreCampo.Trim()
                End If
            Else
                Try
                    Valore = ValoreCampo
                Catch ErrArgomento
                    Valore = CDec(ValoreCampo)
                Catch ErrGenerico
                    Throw New IncorrectFieldTypeException()
                End Try
            End If
        End With

        Return Valore
    End Function

    Private Function CheckFieldType(ByVal FieldType As FieldType, ByVal Field As String) As Boolean
        Dim Risultato As Boolean

        Select Case FieldType
            Case FieldType.VARCHAR, FieldType.FIXCHAR
                Risultato = True
            ' Any field type not listed here yields False and is rejected as an incorrect type.
            Case FieldType.INT
                Risultato = IsNumeric(Field)
        End Select

        Return Risultato
    End Function

    Private Sub HandleError(ByVal Number As Integer, ByRef Message As String, _
                            ByVal RowNumber As Integer, ByVal CodDef As Integer)
        ' Counts every logged error for the lifetime of this instance.
        TotError += 1

        Dim MsgStyle As New MsgBoxStyle
        Dim LogType As System.Diagnostics.EventLogEntryType

        'Imposta l'evento corretto
        If Number < 100 Then
            MsgStyle = MsgBoxStyle.Critical
            LogType = EventLogEntryType.Error
        Else
            MsgStyle = MsgBoxStyle.Exclamation
            LogType = EventLogEntryType.Warning
        End If

        If Me.MostraErrori Then
            MsgBox("Riga n.ro " & RowNumber & " : " & Message, MsgStyle)
        End If

        Me.DatiImpErr.ScriviLog(CodDef, RowNumber, MsgStyle, Number, Message)

    End Sub

    Private Function ConvertiPunteggiaturaNumero(ByVal Numero As String) As String
        Dim Punt As Integer
        Dim Decimali As String

        'Esce subito se la stringa passata è vuota
        If Numero.Length = 0 Then
            Return ""
        End If

        'Determina l'ultima posizione dei decimali indicata
        Punt = Numero.LastIndexOf(prvDecimalSeparator)
        If Punt > -1 Then
            Decimali = Numero.Substring(Punt + 1)
            Numero = Numero.Substring(0, Punt)
            Return Numero.Replace(prvGroupSeparator, prvCurrentGroupSep) & _
                   prvCurrentDecimalSep & Decimali
        Else
            ' With no decimal separator, only group separators are replaced: "1.234" becomes
            ' "1,234".
            Return Numero.Replace(prvGroupSeparator, prvCurrentGroupSep)
        End If
    End Function
End Class
