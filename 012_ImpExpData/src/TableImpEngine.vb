Imports System.IO
Imports System.Data.OleDb
Imports AppObject
Imports AppDb
Imports AppDBBaseClass
Imports GemBox
Imports System.Windows.Forms

Public Class TableImpEngine
#Region "Variables Declaration"
    Private prvTableStrutt() As DataRow 'Array contenente le tabelle da importare e i relativi tracciati
    Private prvElencoFondoStrutt As Hashtable 'Tabella di hash contenente l'elenco dei fondi in formato strutture - value, fondo db - key
    Private StruttTrac As New Hashtable 'Tabella di hash contenente le strutture dei tracciati (einmporazione dettaglio) - value, tracciatID - key
    Private prvFileName As String 'Nome del file di input/output
    Private prvFilePath As String 'Percorso del file di input/output
    Private ExtSrc As ExtSrcTxt 'File di testo da importare
    Private prvTracciati As Tracciati 'Tabella contenente le informazioni del tracciati
    Private prvStructureHead As TracciatoTeste 'Tabella Testa contente i campi del tracciato da utilizzare da codice
    Private prvStructureRow As TracciatoRighe 'Tabella  Righe contente i campi del tracciato da utilizzare da codice
    Private prvStructureParam As TracciatoParametri 'Tabella dei parametri contenente i campi del tracciato da utilizzare da codice
    Private prvDBLoc As Aziende 'Tabella Aziende - DBLoc - per individuare il codice interno partendo dal codice esterno
    Private NumFieldExpected As Integer = 0 'Numero di campi attesi nel file csv

    Private prvGlobalConnection As AppDbConnection
    Private prvLocalConnection As AppDbConnection
    Private prvTabelleImportate As New Specialized.StringCollection 'Variabile che conterrà l'identificativo delle tabelle che sono state importate (CodiceInteriorFondo@@CodiceTabella)
    Private prvTabelleDaSaltare As New Specialized.StringCollection 'Variabile che conterrà l'identificativo delle tabelle da saltare in quanto l'UT ha deciso di saltarle (CodiceInteriorFondo@@CodiceTabella)
    Private CellDataTable As DETabellaCelle
    Private TestaTab As TabelleTeste
    Private RigaDefault As DETabelleRigheCol

    Private prvAnalizImp As AnalizzatoreImportazione
    Private prvAppEnv As AppEnv


    Private prvNumeroDecimali As Integer = 0
    Private ImportErrorDT As New DataTable

    ''' <summary>
    ''' Set from the layout in ExecImport before each table is imported, and read by
    ''' ImportaTabVariabile.
    ''' </summary>
    Private saltaRigaSeErrore As Boolean
    'Valore che indica il separatore decimali da hardware
    Private prvDecimalSeparator As String
    'Valore che indica il separtore delle migliaia da hardware
    Private prvGroupSeparator As String
    'Valore che indica il separatore decimali cosi'come impostato nelle variabili locali dell'hardware
    Private prvCurrentDecimalSep As String = Application.CurrentCulture.NumberFormat.CurrencyDecimalSeparator
    'Valore che indica il separatore delle migliaia cosi'come impostato nelle variabili locali dell'hardware
    Private prvCurrentGroupSep As String = Application.CurrentCulture.NumberFormat.CurrencyGroupSeparator
    'Variabile booleana che informa il motore del file td correggere la punteggiatura da file da importazione nella punteggiatura locale
    Private prvCorreggiPunteggiaturaNum As Boolean = False

    'Public Property
    'Determina se le tabelle possono essere importate in una sequenza diversa rispetto al tracciato e lo riposiziona in file se è
    'True non importa mai la stessa tabella più volte, es. se ho definito nel tracciato di esportazione l'ordine della tabella A nel fondo X e B nel fondo Z, poi la A di nuovo nel fondo Z
    'mentre in importazione nel fondo X metto prima la B e poi la A, una volta letta tutto il fondo Z la mia procedure, in base ad una variabile globale a livello di funzione della procedura
    'oerata l'importazione, e ora uso questa variabile a livello di modulo, in modo da capire se son sullo stesso file anche se sto richiamando una funzione ricorsivamente, e rimposta il possizionamento del file

    'Public Property
    'Determina se le tabelle possono essere importate in una sequenza diversa rispetto al tracciato; se ho definito nel tracciato di esportazione
    'dell'ordine della tabella A nello zip B e dopo la stessa tabella nello zip C, il file td può decidere di importare la tabella A contenuta
    'nello zip B vista la particolarità dell'importazione; posso importare la tabella A di IBM prima della tabella B di IBM in quanto se
    'io importo backwards, con anni, mesi ... non devo reimportare la tabella del prossimo BEGIN che invece elimina la tabella dove son
    'posizionato e la riparte.
    'True - Le tabelle possono essere importate in qualsiasi sequenza
    'False(default) - Le tabelle sono sequenziali anche all'interno del fondo. se ho A B C B nel tracciato mi aspetto A B C B dal file da
    'importare. Il file td mi spiazza la B allo stesso posto della A
    Public TabelleNonInSequenza As Boolean
    'Determina se l'importazione deve eseguire o meno un confronto tra i campi effettivamente letti ed i campi presenti nel tracciato
    'True(default) - il tracciato td itera sempre i campi da tracciato ed in caso non li riesca a trovare nel file da importare segnala un errore reale
    'False - il file tracciato esegue l'override dell'importazione ed è il file che determina se e come segnalare l'errore riscontrato.
    Public SegnalaCampiMancanti As Boolean = True

    'Events Declaration
    Public Event TrovataTabella(ByRef InfoTabella As InfoTrovataTabellaEventArgs)
    Public Event BeforeUpdate(ByRef Cancel As Boolean, ByVal PercentDone As Long, ByRef CurrentRow As DataRow)
    Public Event ErrorListDetected(ByVal ErrorList As DataTable)
#End Region

    Public Sub New(ByRef ElencoTabelle() As DataRow, ByRef ElencoStrutture As Hashtable, ByRef FileName As String, ByRef FilePath As String, ByRef CurrAppEnv As AppEnv)
        prvTableStrutt = ElencoTabelle
        prvElencoFondoStrutt = ElencoStrutture
        prvFileName = FileName
        prvFilePath = FilePath
        prvGlobalConnection = CurrAppEnv.EnvConnGlobal.Conn
        prvLocalConnection = CurrAppEnv.EnvConnLocal.Conn
        prvDBLoc = New Aziende(prvGlobalConnection, "DBLoc")
        prvDBLoc.GetTable()
        prvTracciati = New Tracciati(prvGlobalConnection)
        prvAppEnv = CurrAppEnv
        ImportErrorDT.Columns.Add(New DataColumn("ErrorNum", GetType(Integer)))
        ImportErrorDT.Columns.Add(New DataColumn("ErrorType", GetType(String)))
        ImportErrorDT.Columns.Add(New DataColumn("ErrorDesc", GetType(String)))
        ' ErrorNum is the key. Every error is loaded with Rows.Count as its number, giving 0,
        ' 1, 2 and so on, which never hits an existing key while no rows are removed.
        ImportErrorDT.PrimaryKey = New DataColumn() {ImportErrorDT.Columns("ErrorNum")}
    End Sub
    Public Property NumeroDecimali() As Integer
        Get
            Return prvNumeroDecimali
        End Get
        Set(ByVal value As Integer)
            ' The range 0 to 5 bounds the divisor 10 ^ NumeroDecimali used for fixed tables.
            If (value < 0 Or value > 5) Then
                Throw New ArgumentException("Specificati troppi decimali")
            End If
            prvNumeroDecimali = value
        End Set
    End Property


    'Carica le strutture necessarie per l'import e salva una tabella di hash contenente le strutture, Tracciato.ID - Key, TracciatoDett - Val
    Public Sub LoadStructure()
        Dim prvAppeartoId As Integer = 0 'Variabile di appoggio per conservare momentaneamente il valore dell'ID
        Dim RowTmp As DataRow
        Dim TracciatoID As Integer
        Dim DettaglioTrac As DettaglioTracciato 'Struttura temporanea contenente oltre ad uno strutture di tipo testa anche un array di strutture di tipo riga
        For Each RowTmp In prvTableStrutt
            TracciatoID = CType(RowTmp("TracciatoID"), Integer)
            ' Each layout is loaded once, however many tables share it. ExecImport looks
            ' layouts up here, so this must run first; for an absent TracciatoID the lookup
            ' returns Nothing.
            If StruttTrac.Contains(TracciatoID) = False Then 'I tracciati vengono caricati una sola volta
                prvTracciati.GetStructure(TracciatoID)
                'Eseguo un assegnazione con riferimento delle variabili in modo giungere al percorso minimo tra prvStructureHead e DettaglioTrac.Structure = InfoTabella.TestaStruttura
                prvStructureHead = prvTracciati.StructureHead
                prvStructureRow = prvTracciati.StructureRow
                prvStructureParam = prvTracciati.StructureRowParameters
                DettaglioTrac = New DettaglioTracciato(prvStructureHead, prvStructureRow)
                StruttTrac.Add(TracciatoID, DettaglioTrac)
            End If
        Next
    End Sub

    'Funzione privata che cicla i dati in importazione e dove riscontra una testata di cui ha piena scelta mi basa sul tracciato
    'per importare i valori da file.
    Public Sub ExecImport()
        Dim DBLocCodE As String 'Codice Esterno del DataBase Locale dentro al quale inserire la tab in esame
        Dim CodTabella As String 'Codice Esterno della tabella in esame
        Dim CodDefinizione As String 'Codice Interno della tabella in esame
        Dim DettTracciatoTmp As DettaglioTracciato
        Dim InfoTabella As InfoTrovataTabellaEventArgs 'Struttura contente le informazioni della tabella in esame e da passare all'evento che notifica al client l'evento di trovata tabella da importare
        Dim DBLocDB() As DataRow 'Array di database aziende con cui effettuo il primo confronto.
        Dim FileTabPos As Long 'Salva la posizione del file prima di leggere una tabella, da usare per poter riposizionare di nuovo il file
        Dim AlreadyGot As Boolean = False 'Variabile che se True mi indica che la riga corrente è già stata letta dall'importazione della tabella
        'le righe nascono false non alto solo perchè su set devo controllare se è False, ma soprattutto perchè potrei non entrare mai all'interno dell'evento, in quanto l'utente potrebbe decidere
        'di saltare le righe

        'Quì devo istanziare la classe di importazione e verificare cosa c'è scritto nel campo Tipo
        'di modo che se è un tracciato
        Try
            ExtSrc = New ExtSrcTxt(prvFileName, prvFilePath, ExtSrcTxt.TypeIE.Fixed, ExtSrcTxt.Direction.Import)
        Catch FNFExc As FileNotFoundException
            MsgBox("Il file specificato non è valido! Controllare il percorso del file", MsgBoxStyle.Critical)
            Exit Sub
        Catch ExcExc As IOException
            MsgBox("Errore generico durante la lettura del file specificato! Impossibile continuare", MsgBoxStyle.Critical)
            Exit Sub
        End Try

        Dim CodDBLocMem As String 'Variabile usata per verificare se il database corrente è lo stesso della riga precedente. Usato per evitare di ricercare ripetutamente il medesimo codice azienda

        'Ciclo tutte le righe
        With ExtSrc
            While Not (.EOF())
                ' AlreadyGot is False on the first pass, so the first line is always fetched
                ' here.
                If Not AlreadyGot Then .FetchLine()
                AlreadyGot = False
                ' Every layout is tried against the same line. RecordType and the separator or
                ' column ranges are set before ParseLine because each layout may split the
                ' line differently.
                For Each RowTab As DataRow In prvTableStrutt
                    'A livello di tracciato:
                    ' 1) verifichiamo cosa c'è scritto nel campo CodEsterno -> Cosi leggiamo i valori dall'header
                    ' 2) Ricerco dove effettivamente è va messa la sezione, individuando l'ordine del fondo dalla tabella dei tracciati e id del fondo decodificato nel punto 2
                    ' se la sezione è del fondo interessato, posso andare a leggere le tabelle interne
                    DettTracciatoTmp = StruttTrac(RowTab("TracciatoID"))
                    .RecordType = DettTracciatoTmp.TipoTracciato
                    'Setto il separator o il campo fixed a seconda del tipo
                    If (DettTracciatoTmp.TipoTracciato = ExtSrcTxt.TypeIE.Separator) Then
                        .FieldSeparator = ConvertiSeparatori(DettTracciatoTmp.FieldSeparator)
                    Else
                        .FieldFromTo = DettTracciatoTmp.FieldFromTo
                    End If
                    saltaRigaSeErrore = DettTracciatoTmp.SaltaRigaSeErrore
                    prvDecimalSeparator = DettTracciatoTmp.DecimalSeparator
                    prvGroupSeparator = DettTracciatoTmp.GroupSeparator
                    ' Numbers are rewritten only when the layout's separators differ from the
                    ' current culture's currency separators, because the numeric check uses
                    ' the current culture.
                    If prvDecimalSeparator <> prvCurrentDecimalSep Or prvGroupSeparator <> prvCurrentGroupSep Then
                        prvCorreggiPunteggiaturaNum = True
                    Else
                        prvCorreggiPunteggiaturaNum = False
                    End If

                    .ParseLine()
                    Dim TabTracciato As DataTable = DettTracciatoTmp.StructureRowDT
                    'Verifico se il fondo fa parte della tabella di hash o meno, se non ci fa parte va saltato
                    'verifico l'uguagianza tra il fondo indicato dall'ID in prv_StructureHead e il fondo indicato nella gerarchia dei fondi
                    DBLocCodE = .Field(DettTracciatoTmp.CodDBLocPos - 1).Replace("'", "''")
                    DBLocDB = prvDBLoc.SelectRow("CodiceEsterno='" & DBLocCodE & "'")
                    'Mi assicuro innanzitutto che il database sia letto da una tabella Aziende - DbLoc
                    'e in seguito verifico che sia effettivamente appartenente all'elenco delle aziende importate
                    If DBLocDB.Length > 0 Then
                        ' Without a fund list, every fund found in DBLoc is accepted.
                        ' Otherwise the layout's CodEntitaColl must equal the value stored for
                        ' the fund's internal Codice.
                        If prvElencoFondoStrutt Is Nothing OrElse RowTab("CodEntitaColl") = prvElencoFondoStrutt(DBLocDB(0)("Codice")) Then
                            CodTabella = .Field(DettTracciatoTmp.CodTabellaPos - 1)
                            ' Once a key is in prvTabelleDaSaltare, that table is ignored for
                            ' the rest of the file.
                            If CodTabella = RowTab("CodEsterno") AndAlso Not prvTabelleDaSaltare.Contains(DBLocCodE & "@@" & CodTabella) Then
                                InfoTabella = New InfoTrovataTabellaEventArgs(DBLocDB(0)("Codice"), RowTab("CodInterno"), DBLocCodE, CodTabella, RowTab)
                                InfoTabella.ConnessioneDBLoc = prvLocalConnection
                                ' With TabelleNonInSequenza, a fund/table pair already
                                ' imported ends the search on this line. Otherwise its key is
                                ' added again, since StringCollection allows duplicates.
                                If TabelleNonInSequenza AndAlso prvTabelleImportate.Contains(DBLocCodE & "@@" & CodTabella) Then
                                    'Se sono nella condizione che permette di importare tabelle con sequenza non lineare
                                    'e la tabella è già stata importata, smetto di cercare tabelle sulla riga corrente
                                    Exit For
                                Else
                                    'Se non è ancora stata importata specifico che è stata importata ora
                                    prvTabelleImportate.Add(DBLocCodE & "@@" & CodTabella)
                                    RaiseEvent TrovataTabella(InfoTabella)
                                    ' If the handler sets SaltaImportazione, the key goes into
                                    ' the skip list and no further layout is tried on this
                                    ' line.
                                    If InfoTabella.SaltaImportazione Then
                                        prvTabelleDaSaltare.Add(DBLocCodE & "@@" & CodTabella)
                                        Exit For
                                    Else
                                        ' With TabelleNonInSequenza the position before the
                                        ' table is saved and restored below, so the same lines
                                        ' can be read again for a later match.
                                        If TabelleNonInSequenza Then FileTabPos = ExtSrc.FilePos 'Salvo la posizione iniziale del file prima della tabella
                                        If DettTracciatoTmp.TipoTabella = "TabelleFisse" Then
                                            ImportaTabFissa(DettTracciatoTmp, InfoTabella)
                                        ElseIf DettTracciatoTmp.TipoTabella = "TabelleVariabili" Then
                                            ImportaTabVariabile(DettTracciatoTmp, InfoTabella)
                                        End If
                                        'Posiziono di nuovo il file all'inizio della tabella per consentire le reiterazioni
                                        If TabelleNonInSequenza Then
                                            ExtSrc.FilePos = FileTabPos 'Se son state inserite delle tabelle che possono cambiare sequenza all'interno del file riposiziono il file in caso di reiterazione
                                        Else
                                            ' The import routines stop only after fetching and
                                            ' parsing the first line that no longer belongs to
                                            ' the table. That line must not be fetched again at
                                            ' the top of the loop, or it would be lost.
                                            AlreadyGot = True
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End While
        End With
        ' The error list is raised once, after the whole file, and only if something was
        ' collected.
        If ImportErrorDT.Rows.Count > 0 Then RaiseEvent ErrorListDetected(ImportErrorDT)
    End Sub

    Private Sub ImportaTabFissa(ByRef DettTracciato As DettaglioTracciato, ByRef InfoTabella As InfoTrovataTabellaEventArgs)
        Dim DATabReport As DatiExtra 'Dichiaro una variabile di tipo tabella relativa alla tabella da inserire al fine di richiamare i dettagli di import per le varie tabelle
        Dim CurrValue As String 'Valore del campoletto durante l'importazione
        Dim CurrFld As Integer 'Posizione del campo del tracciato nel file
        Dim PrevNumRig As Integer
        DATabReport = New DatiExtra(InfoTabella.ConnessioneDBLoc, "DatiExtraTabelleFisse")
        Dim AlreadyGot As Boolean = False

        With ExtSrc
            'Aggiorno direttamente la tabella delle tabelle fisse
            'Inserisco nella tabella delle tabelle DatiExtraTabelleFisse, la riga appena trovata, passo il CodDefinizione e 
            While (Not .EOF) AndAlso Not (TabelleNonInSequenza) AndAlso ((.Field(DettTracciato.CodDBLocPos - 1)) = InfoTabella.CodDBLocEst) AndAlso _
                  .Field(DettTracciato.CodTabellaPos - 1) = InfoTabella.CodTabellaEst
                Try
                    ' Structure rows before index 3 are not read as values. Index 3 holds the
                    ' description given to every row written for the following fields.
                    For Irow As Integer = 3 To DettTracciato.StructureRowOrd.Count - 1
                        If DettTracciato.TipoTracciato = ExtSrcTxt.TypeIE.Separator Then
                            ' Field positions in the layout are 1-based, while Field() is
                            ' 0-based.
                            CurrFld = (DettTracciato.StructureRowOrd(Irow))("CampoExtDa") - 1 'Prendo il nome del campo sul file, al netto del campo che indica se è supercampo o meno
                        Else
                            CurrFld = (DettTracciato.StructureRowOrd(Irow))("NomeCampoExt") - 1 'Prendo il nome del campo sul file, al netto del campo che indica se è supercampo o meno
                        End If
                        If Irow = 3 Then
                            CurrValue = LeggiValoreFile(CurrFld, DettTracciato.StructureRowOrd(Irow))
                        Else
                            'finche non è cambiato il valore
                            While PrevNumRig = Int(Now.Subtract(Today).TotalSeconds * 10000)
                                'scarto i giri a vuoto
                            End While
                            DATabReport.GetNewRow()
                            DATabReport("CodDefinizione") = InfoTabella.CodDefinizione
                            DATabReport("CodInterno") = Int(Now.Subtract(Today).TotalSeconds * 10000)
                            ' Codice joins table code, trimmed row id and field ordinal, e.g.
                            ' table "T1", row " 05" and Irow 4 give "T1_05_1".
                            DATabReport("Codice") = InfoTabella.CodTabellaEst & "_" & .Field(DettTracciato.RigaIDPos - 1).Trim & "_" & (Irow - 3).ToString()
                            DATabReport("Descrizione") = CurrValue
                            'Inserisco il valore
                            If DettTracciato.StructureRowOrd(Irow)("TipoCampoInt") = FieldType.INT Then
                                'es. 0123 / (10 ^ 2)
                                DATabReport("Valore") = LeggiValoreFile(CurrFld, DettTracciato.StructureRowOrd(Irow)) / (10 ^ prvNumeroDecimali)
                            Else
                                DATabReport("Testo") = LeggiValoreFile(CurrFld, DettTracciato.StructureRowOrd(Irow))
                            End If
                            ' A handler sets the flag to leave this row out.
                            AlreadyGot = False
                            RaiseEvent BeforeUpdate(AlreadyGot, ExtSrc.PercentDone, DATabReport.GetCurrentRow)
                            If Not AlreadyGot Then DATabReport.Insert()
                            PrevNumRig = DATabReport("CodInterno")
                        End If
                    Next
                Catch IncFldExc As IncorrectFieldTypeException
                    ' A type error drops the remaining fields of this line, while rows already
                    ' inserted for it stay. DefaultValueNotDefinedException is not caught here
                    ' and propagates out of ExecImport.
                    ImportErrorDT.LoadDataRow(New Object() {ImportErrorDT.Rows.Count, "Incorrect Field Type Error", "Dato non numerico in campo numerico! - Fondo\Tabella: " & InfoTabella.CodDBLocEst & "\" & InfoTabella.CodTabellaEst.ToString & " - Codice: " & DATabReport("Codice") & " - Valore: " & ExtSrc.Field(CurrFld)}, True)
                End Try
                ' The line fetched here is the one the loop condition checks. When the loop
                ' ends, it is left parsed for ExecImport.
                .FetchLine()
                .ParseLine()
            End While
        End With
        DATabReport.Update()
    End Sub

    Private Sub ImportaTabVariabile(ByRef DettTracciato As DettaglioTracciato, ByRef InfoTabella As InfoTrovataTabellaEventArgs)
        Dim ImpDataTable As New DataTable
        Dim ImpDataRow As DataRow
        Dim Cancel As Boolean = False 'Valore per controllare se è stato dato ordine di esclusione di riga su evento di proposizione dei dati.
        Dim CurrFld As Integer 'Posizione del campo del tracciato nel file
        Dim CurrCellTmpRowStart As Integer 'Variabile che contiene quale valore dovrebbe avere la cella corrente
        Dim NumRowDelta As Integer 'Variabile che contiene l'offset per eventualmente l'iterazione sulle righe espresse in formule
        Dim TotNumRow As Integer 'Numero di righe lette e processate nel ciclo di legge tabelle variabili per aggiornare il numero di righe 
        Dim SaltaRiga As Boolean 'Variabile determinante di usare o meno una riga se errore nel leggere 
        ImpDataTable.Columns.Add(New DataColumn("RigaID", GetType(String)))
        ' Structure row irow becomes column col_(irow - 2), so index 3 is col_1. INT fields
        ' get Decimal columns, the rest String.
        For irow As Integer = 3 To DettTracciato.StructureRowOrd.Count - 1
            If DettTracciato.StructureRowOrd(irow)("TipoCampoInt") = FieldType.INT Then
                ImpDataTable.Columns.Add(New DataColumn("col_" & irow - 2, GetType(Decimal)))
            Else
                ImpDataTable.Columns.Add(New DataColumn("col_" & irow - 2, GetType(String)))
            End If
        Next
        With ExtSrc
            While (Not (.EOF)) AndAlso Not (TabelleNonInSequenza) AndAlso ((.Field(DettTracciato.CodDBLocPos - 1)) = InfoTabella.CodDBLocEst) AndAlso _
                  .Field(DettTracciato.CodTabellaPos - 1) = InfoTabella.CodTabellaEst
                SaltaRiga = False 'Resetto la variabile SaltaRiga
                ImpDataRow = ImpDataTable.NewRow
                ImpDataRow("RigaID") = .Field(DettTracciato.RigaIDPos - 1)
                For irow As Integer = 3 To DettTracciato.StructureRowOrd.Count - 1
                    Try
                        If DettTracciato.TipoTracciato = ExtSrcTxt.TypeIE.Separator Then
                            CurrFld = (DettTracciato.StructureRowOrd(irow))("CampoExtDa") - 1 'Prendo il nome del campo sul file, al netto del campo che indica se è supercampo o meno
                        Else
                            ' Fixed layouts use the structure index itself as the field index.
                            CurrFld = irow 'Prendo il nome del campo sul file, al netto del campo che indica se è supercampo o meno
                        End If
                        ' "Col_" finds "col_" because DataTable column lookup ignores case
                        ' when the name is unique.
                        ImpDataRow("Col_" & irow - 2) = LeggiValoreFile(CurrFld, DettTracciato.StructureRowOrd(irow))
                    Catch IncFldExc As IncorrectFieldTypeException
                        ' The value shown is the field as LeggiValoreFile left it, after any
                        ' sign, default or separator rewriting.
                        ImportErrorDT.LoadDataRow(New Object() {ImportErrorDT.Rows.Count, "Incorrect Field Type Error", "Dato non numerico in campo numerico! - Fondo\Tabella: " & InfoTabella.CodDBLocEst & "\" & InfoTabella.CodTabellaEst.ToString & " - Codice: " & ImpDataRow("RigaID") & " - Valore: " & ExtSrc.Field(CurrFld)}, True)
                        ' With saltaRigaSeErrore the whole row is dropped. Otherwise the cell
                        ' is set to DBNull and the next field is read.
                        If saltaRigaSeErrore Then
                            SaltaRiga = True
                            Exit For
                        End If
                        ImpDataRow("Col_" & irow - 2) = DBNull.Value
                    Catch DefValExc As DefaultValueNotDefinedException
                        ImportErrorDT.LoadDataRow(New Object() {ImportErrorDT.Rows.Count, "Incorrect Field Type Error", "Valore nono presente nel file in importazione! Nessun dato di default specificato - Fondo\Tabella: " & InfoTabella.CodDBLocEst & "\" & InfoTabella.CodTabellaEst.ToString & " - Codice: " & ImpDataRow("RigaID") & " - Valore: " & ExtSrc.Field(CurrFld)}, True)
                        If saltaRigaSeErrore Then
                            SaltaRiga = True
                            Exit For
                        End If
                        ImpDataRow("Col_" & irow - 2) = DBNull.Value
                    End Try
                Next
                If Not SaltaRiga Then
                    ' The handler receives the row before it is added, so changes it makes to
                    ' the row are stored; setting Cancel leaves the row out.
                    Cancel = False
                    RaiseEvent BeforeUpdate(Cancel, ExtSrc.PercentDone, ImpDataRow)
                    If Not Cancel Then ImpDataTable.Rows.Add(ImpDataRow)
                End If

                .FetchLine()
                .ParseLine()
            End While
        End With
        'Aggiorno direttamente la tabella delle tabelle variabili
        'Istanzio le classi per la testa, le celle e la riga di default della tabella
        TestaTab = New TabelleTeste(InfoTabella.ConnessioneDBLoc, "TestaTabellaVariabile_temp")
        TestaTab.WhereString = "Codice=?"
        TestaTab.Param(0) = InfoTabella.CodTabella
        TestaTab.GetTable()
        CellDataTable = New DETabellaCelle(InfoTabella.ConnessioneDBLoc, "TabellaVariabile_temp", CType(InfoTabella.TestaStrutturaTabella("TraduzioneDefault"), Integer))
        CellDataTable.WhereString = "TC.Codice=?"
        CellDataTable.Param(0) = InfoTabella.CodTabella
        CellDataTable.GetTable()
        RigaDefault = New DETabelleRigheCol(InfoTabella.ConnessioneDBLoc, "TabellaRigaDefault_temp", TabelleRigheCol.Tipo.Riga)
        RigaDefault.WhereString = "Codice=?"
        RigaDefault.Param(0) = InfoTabella.CodTabella
        RigaDefault.GetTable()
        prvAnalizImp = New AnalizzatoreImportazione(prvAppEnv, CellDataTable.GetDataTable, RigaDefault.GetDataTable, ImpDataTable)
        prvAnalizImp.Parameter("TraduzioneDefault") = TestaTab("TraduzioneDefault")
        prvAnalizImp.Parameter("NumeroDecimali") = prvNumeroDecimali
        ' NumRowDelta starts at 0, so the first pass takes every cell with PosRiga > 0. Each
        ' pass hands formula cells to the analyzer until one returns a delta of 0 or more. The
        ' next pass then starts after CurrCellTmpRowStart + delta: a formula on row 5
        ' returning 3 resumes at PosRiga > 8 and adds 3 to TotNumRow. A pass where no formula
        ' returns 0 or more leaves NumRowDelta at -1 and ends the loop.
        While NumRowDelta >= 0
            Dim CellRowTmp() As DataRow = CellDataTable.GetDataTable.Select("PosRiga>" & CurrCellTmpRowStart + NumRowDelta) 'Se son arrivato a un'altra riga lascio il ciclo 
            NumRowDelta = -1
            For Each CellRow As DataRow In CellRowTmp
                If Not IsDBNull(CellRow("Formula")) AndAlso CellRow("Formula") <> "" Then
                    CurrCellTmpRowStart = CellRow("PosRiga") 'Setto la variabile con la riga da valorizzare
                    NumRowDelta = prvAnalizImp.Analizza(CellRow)
                    If NumRowDelta >= 0 Then
                        TotNumRow += NumRowDelta
                        Exit For
                    End If
                End If
            Next
        End While
        CellDataTable.Update()
        RigaDefault.Update()
        With TestaTab
            'Qui incremento il numero delle righe per poter dare il corretto valore se ho processato sia parti variabili sia parti fisse. Il campo in tabella testa serve a poter determinare il numero di record a caratteri indipendentemente dal fatto se faccia parte di una tabella fissa o variabile
            .Item("NumRighe") = .Item("NumRighe") + TotNumRow
        End With
        TestaTab.Update()
    End Sub

    Private Function LeggiValoreFile(ByVal FieldPos As Integer, ByRef DettCampoTracciato As DataRowView) As Object
        Dim ReturnValue As Object
        With ExtSrc
            ' A trailing minus becomes a leading one after leading spaces are dropped, e.g. "
            ' 123-" gives "-123".
            If .Field(FieldPos).EndsWith("-") AndAlso (DettCampoTracciato("TipoCampoInt") = FieldType.INT) Then
                'Inizia per: segno - lunghezza, senza considerare le , che fungono da separattore di migliaia, e di conseguenza la prima cella è relativa alla lunghezza della cema che è sempre positiva
                .Field(FieldPos) = "-" & .Field(FieldPos).TrimStart(" "c).Substring(0, .Field(FieldPos).TrimStart(" "c).Length - 1)
            End If
            ' Zeros before a minus are dropped, e.g. "00-12" gives "-12".
            If .Field(FieldPos).StartsWith("0") AndAlso .Field(FieldPos).TrimStart("0"c).StartsWith("-") Then
                'Caso seguente inizia con segno seguito da uno o più 0 no neccessari per renderlo diverso da semplicemente 0
                .Field(FieldPos) = .Field(FieldPos).TrimStart("0"c)
            End If
            ' The default is written back into the field, so later steps and error messages
            ' see it. Without a default and with SegnalaCampiMancanti False, text types return
            ' "" and other types return 0, with no type check.
            If .Field(FieldPos).Trim = "" Then
                If DettCampoTracciato("ValoreDefault") IsNot DBNull.Value Then
                    .Field(FieldPos) = DettCampoTracciato("ValoreDefault")
                Else
                    If Not SegnalaCampiMancanti Then
                        If DettCampoTracciato("TipoCampoInt") = FieldType.VARCHAR Or DettCampoTracciato("TipoCampoInt") = FieldType.FIXCHAR Then
                            Return ""
                        Else
                            Return 0
                        End If
                    Else
                        Throw New DefaultValueNotDefinedException
                    End If
                End If
            End If
            Dim RetValueStr As String = .Field(FieldPos)
            ' Separator conversion applies only to INT fields and must run before the numeric
            ' check.
            If DettCampoTracciato("TipoCampoInt") = FieldType.INT AndAlso prvCorreggiPunteggiaturaNum Then RetValueStr = ConvertiPunteggiaturaNumero(RetValueStr)
            If Not (CheckFieldType(DettCampoTracciato("TipoCampoInt"), RetValueStr)) Then Throw New IncorrectFieldTypeException
            If (DettCampoTracciato("TipoCampoInt") = FieldType.VARCHAR Or _
                DettCampoTracciato("TipoCampoInt") = FieldType.FIXCHAR) Then
                ReturnValue = RetValueStr.Trim
            Else
                Try
                    ReturnValue = RetValueStr
                Catch argExc As ArgumentException
                    ReturnValue = CDec(RetValueStr)
                Catch exc As Exception
                    MsgBox("Dato non numerico in campo numerico!" & vbCrLf & "Valore: " & RetValueStr, MsgBoxStyle.Critical)
                    ReturnValue = 0
                End Try
            End If
        End With
        Return ReturnValue
    End Function

    Private Function CheckFieldType(ByVal FieldType As FieldType, ByVal Field As String) As Boolean
        Select Case FieldType
            ' Type 1 is checked with IsNumeric, which follows the current culture. Types 10
            ' and 11 always pass; any other type falls through to False, so LeggiValoreFile
            ' throws IncorrectFieldTypeException.
            Case 1 'Trova possibili caratteri strani nella stringa in input e li tratta
                Return IsNumeric(Field)
            Case 10, 11
                Return True
        End Select
    End Function

    Private Function ConvertiSeparatori(ByVal Separatore As String) As Char
        Select Case Separatore
            ' "\t" and "\n" are the two-character escapes as stored in the layout. Any other
            ' value uses only its first character, and an empty string throws.
            Case ("\t")
                Return ControlChars.Tab
            Case ("\n")
                Return ControlChars.CrLf
            Case Else
                Return Separatore.Chars(0)
        End Select
    End Function

    Private Function ConvertiPunteggiaturaNumero(ByVal Numero As String) As String
        If Numero.Length = 0 Then Return ""
        ' The last occurrence of the file's decimal separator splits the number, and group
        ' separators are replaced only in the integer part. With file "." and "," and culture
        ' "," and ".", "1,234.56" gives "1.234,56". Without a decimal separator, only group
        ' separators are replaced.
        Dim LastIndex As Integer = Numero.LastIndexOf(prvDecimalSeparator)
        If LastIndex > -1 Then
            Dim DecimalPart As String = Numero.Substring(LastIndex + 1)
            Dim IntPart As String = Numero.Substring(0, LastIndex)
            Return IntPart.Replace(prvGroupSeparator, prvCurrentGroupSep) & prvCurrentDecimalSep & DecimalPart
        Else
            Return Numero.Replace(prvGroupSeparator, prvCurrentGroupSep)
        End If
    End Function

End Class
