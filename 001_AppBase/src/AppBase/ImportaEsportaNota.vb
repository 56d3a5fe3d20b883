' Exports a note, or a note structure, with its chapters, RTF text and attached tables into one
' XML file carrying an inline schema, and imports such a file back under new codes. Each public
' entry point first builds the working tables on the local or the global connection and adds them
' to the shared DataSet expds. It then either fills them by database queries and writes the XML,
' or reads the XML into them, renumbers the keys and saves each table with Update. The constructor
' reads lookup tables from the global connection, and the translation and style lookups turn the
' sigla and style names found in a file into codes of the target database. expds is never cleared,
' so a second call on the same instance adds its tables to a DataSet that already holds those of
' the first.
Imports System
Imports System.Data
Imports System.IO
Imports System.Collections
Imports System.Runtime.InteropServices
Imports System.Xml
Imports AppDb
Imports AppDb.AppDbTable
Imports System.Windows.Forms
Imports AppDBBaseClass
Imports AppObject
Imports AppComponents

Namespace AppBase
Public Class ImportaEsportaNota
    Private MyEnv As AppEnv
    ''' <summary>
    ''' Shared DataSet that every working table is added to; WriteXml and ReadXml act on it as a
    ''' whole, so the table names decide which XML elements are written and read.
    ''' </summary>
    Private expds As New DataSet
    Private _ImpBilanciTeste As ImpExpBilanciTeste
    Private _ImpNotaTeste As AppDBBaseClass.Nota
    Private _ImpNotaStruttureTeste As ImpExpStrutturaNota
    Private _ImpNotaCapitoli As AppDBBaseClass.NotaCapitoli
    Private _ImpNotaRTF As ImpExpNotaRTF
    Private _ImpTabelleTeste As ImpExpTabelleTeste
    Private _ImpTabelleRigheCol As ImpExpTabelleRigheCol
    Private _ImpTabelleCelle As ImpExpTabelleCelle
    Private _ImpTabelleCelleContTesto As ImpExpTabelleCelleContTesto
    Private _ImpTabelleCelleContNum As AppDBBaseClass.TabelleCelleContNum
    Private _ImpTabelleCelleForm As AppDBBaseClass.TabelleCelleForm
    Private _ImpTabelleCelleUnione As AppDBBaseClass.TabelleCelleUnione
    ''' <summary>
    ''' Counters for new note codes and new table codes; only the import methods create them, so
    ''' RimappaStruttureNota must run after those lines.
    ''' </summary>
    Private ContatoreNota As AppDBBaseClass.Contatore
    Private ContatoreTabelle As AppDBBaseClass.Contatore
    ''' <summary>
    ''' Maps CodStruttura to Codice; in this and the other Hashtables below, the first row read wins
    ''' when a key repeats, because later duplicates fail the Contains check.
    ''' </summary>
    Private CodiciStruttureTeste As New Hashtable
    Private CodiciTraduzioni As New Hashtable
    ''' <summary>
    ''' Unlike the Hashtables, this list keeps every currency code, duplicates included.
    ''' </summary>
    Private CodiciDivise As New ArrayList
    Private CodiciStili As New Hashtable

    Public Event NotaImportata(ByRef TestaNota As DataRow)

    ''' <summary>
    ''' All four lookups are loaded once here, so later changes to those global tables are not seen
    ''' by this instance.
    ''' </summary>
    Public Sub New(ByRef CurrentEnvironment As AppEnv)
        MyEnv = CurrentEnvironment
        LeggiCodiciStrutture()
        LeggiCodiciTraduzioni()
        LeggiCodiciDivise()
        LeggiCodiciStili()
    End Sub

    ''' <summary>
    ''' A note of the company: the global tables it refers to are copied into the company database first.
    ''' </summary>
    Private Sub CopiaTabelleAzienda()
        MyEnv.EnvTabManager.CopyTab(4)
        MyEnv.EnvTabManager.CopyTab(3)
        MyEnv.EnvTabManager.CopyTab(5)
        MyEnv.EnvTabManager.CopyTab(6)
        MyEnv.EnvTabManager.CopyTab(0)
    End Sub

    Private Sub LeggiCodiciStrutture()
        Dim StruttureTeste As New AppDBBaseClass.StruttureTeste(MyEnv.EnvConnGlobal.Conn, "StruttureTeste")
        StruttureTeste.GetTable()
        Dim Riga As DataRow
        For Each Riga In StruttureTeste.GetDataTable.Rows
            If Not CodiciStruttureTeste.Contains(Riga("CodStruttura")) Then
                CodiciStruttureTeste.Add(Riga("CodStruttura"), Riga("Codice"))
            End If
        Next
    End Sub
    Private Sub LeggiCodiciTraduzioni()
        Dim Traduzioni As New Traduzioni(MyEnv.EnvConnGlobal.Conn, "Traduzioni")
        Traduzioni.GetTable()
        Dim Riga As DataRow
        For Each Riga In Traduzioni.GetDataTable.Rows
            If Not CodiciTraduzioni.Contains(Riga("Sigla")) Then
                CodiciTraduzioni.Add(Riga("Sigla"), Riga("Codice"))
            End If
        Next
    End Sub

    Private Sub LeggiCodiciDivise()
        Dim Divise As New Divise(MyEnv.EnvConnGlobal.Conn, "Divise")
        Divise.GetTable()
        Dim Riga As DataRow
        For Each Riga In Divise.GetDataTable.Rows
            CodiciDivise.Add(Riga("Codice"))
        Next
    End Sub

    Private Sub LeggiCodiciStili()
        Dim Stili As New AppDBBaseClass.Stili(MyEnv.EnvConnGlobal.Conn, "Stili")
        Stili.GetTable()
        Dim Riga As DataRow
        For Each Riga In Stili.GetDataTable.Rows
            If Not CodiciStili.Contains(Riga("Nome")) Then
                CodiciStili.Add(Riga("Nome"), Riga("Codice"))
            End If
        Next
    End Sub
    ''' <summary>
    ''' The one-argument overloads of the Crea loaders clear the target table before loading, since
    ''' they pass CancellaTabella as True.
    ''' </summary>
    Private Sub CreaTabelleBilancio(ByVal CodiceBilancio As Integer)
        CreaTabelleBilancio(CodiceBilancio, True)
    End Sub
    Private Sub CreaTabelleBilancio(ByVal CodiceBilancio As Integer, ByVal CancellaTabella As Boolean)
        ' WhereString stays set on the table object, so each loader sets it right before GetTable.
        _ImpBilanciTeste.WhereString = "BT.Codice=" & CodiceBilancio.ToString
        _ImpBilanciTeste.GetTable(CancellaTabella)
    End Sub

    Private Sub CreaTabelleNota(ByVal CodiceNota As Integer)
        CreaTabelleNota(CodiceNota, True)
    End Sub
    Private Sub CreaTabelleNota(ByVal CodiceNota As Integer, ByVal CancellaTabella As Boolean)
        _ImpNotaTeste.WhereString = "Codice=" & CodiceNota.ToString
        _ImpNotaTeste.GetTable(CancellaTabella)
    End Sub

    Private Sub CreaTabelleStrutturaNota(ByVal CodiceStrutturaNota As Integer, ByVal CancellaTabella As Boolean)
        _ImpNotaStruttureTeste.WhereString = "N.Codice=" & CodiceStrutturaNota.ToString
        _ImpNotaStruttureTeste.GetTable(CancellaTabella)
    End Sub

    Private Sub CreaTabelleNotaCapitoli(ByVal CodiceNota As Integer)
        CreaTabelleNotaCapitoli(CodiceNota, True)
    End Sub
    Private Sub CreaTabelleNotaCapitoli(ByVal CodiceNota As Integer, ByVal CancellaTabella As Boolean)
        _ImpNotaCapitoli.WhereString = "NotaID=" & CodiceNota.ToString
        _ImpNotaCapitoli.GetTable(CancellaTabella)
    End Sub

    ''' <summary>
    ''' Loads the RTF file through a rich text box and keeps its Rtf text; if loading fails the user
    ''' sees a message, _ImpNotaRTF.RTF keeps whatever it held, and the caller goes on to write the
    ''' export anyway.
    ''' </summary>
    Private Sub CreaNotaRTF(ByVal rtfName As String)
        Dim tmpRtfBox As New EnhRichTextBox
        Try
            tmpRtfBox.LoadFile(rtfName)
        Catch excpt As Exception
            MsgBox("Errore durante l'apertura del documento." & Chr(10) & excpt.Message, MsgBoxStyle.Critical)
            Exit Sub
        End Try
        _ImpNotaRTF.RTF = tmpRtfBox.Rtf
    End Sub

    Private Sub CreaTabelleTabelleBilancio(ByVal CodiceBilancio As Integer)
        CreaTabelleTabelleBilancio(CodiceBilancio, True)
    End Sub
    Private Sub CreaTabelleTabelleBilancio(ByVal CodiceBilancio As Integer, ByVal CancellaTabella As Boolean)
        ' Delegates to the three-argument overload with the Bilancio table type.
        CreaTabelleTabelleBilancio(CodiceBilancio, True, TabelleTeste.TipoTabella.Bilancio)
    End Sub
    ''' <summary>
    ''' Loads the table heads of one owner entity and type, then appends the rows and columns,
    ''' cells, contents, formats and merges of each head, and finally negates every Codice.
    ''' </summary>
    Private Sub CreaTabelleTabelleBilancio(ByVal CodEntitaColl As Integer, ByVal CancellaTabella As Boolean, ByVal TipoTabelle As TabelleTeste.TipoTabella)
        _ImpTabelleTeste.WhereString = "CodEntitaColl=" & CodEntitaColl & " AND Tipo=" & TipoTabelle
        _ImpTabelleTeste.GetTable(CancellaTabella)
        Dim Riga As DataRow
        ' Child tables are cleared once here, not per head, because the loop below loads them with
        ' GetTable(False) so that the rows of all heads accumulate.
        If CancellaTabella Then
            _ImpTabelleRigheCol.GetDataTable.Clear()
            _ImpTabelleCelle.GetDataTable.Clear()
            _ImpTabelleCelleContTesto.GetDataTable.Clear()
            _ImpTabelleCelleContNum.GetDataTable.Clear()
            _ImpTabelleCelleForm.GetDataTable.Clear()
            _ImpTabelleCelleUnione.GetDataTable.Clear()
        End If
        For Each Riga In _ImpTabelleTeste.GetDataTable.Rows
            _ImpTabelleRigheCol.WhereString = "TRC.Codice=" & Riga("Codice")
            _ImpTabelleRigheCol.GetTable(False)
            _ImpTabelleCelle.WhereString = "TC.Codice=" & Riga("Codice")
            _ImpTabelleCelle.GetTable(False)
            _ImpTabelleCelleContTesto.WhereString = "TCC.Codice=" & Riga("Codice")
            _ImpTabelleCelleContTesto.GetTable(False)
            _ImpTabelleCelleContNum.WhereString = "Codice=" & Riga("Codice")
            _ImpTabelleCelleContNum.GetTable(False)
            _ImpTabelleCelleForm.WhereString = "Codice=" & Riga("Codice")
            _ImpTabelleCelleForm.GetTable(False)
            _ImpTabelleCelleUnione.WhereString = "Codice=" & Riga("Codice")
            ' The cell-region list of the merge table is emptied before each head's merges are
            ' loaded.
            _ImpTabelleCelleUnione.GetCellRegion.Clear()
            _ImpTabelleCelleUnione.GetTable(False)
            ' The head is negated only after its children were queried, since those queries need
            ' the positive code; for example, head 12 loads children with Codice=12 and then
            ' becomes -12.
            Riga("Codice") = Riga("Codice") * -1
        Next
        ' Children get the same sign change, so head -12 and its child rows still match when the
        ' import selects "Codice=-12"; as long as the counters give positive values, a row still
        ' waiting to be renumbered can never match a code already handed out.
        For Each Riga In _ImpTabelleRigheCol.GetDataTable.Rows
            Riga("Codice") = Riga("Codice") * -1
        Next
        For Each Riga In _ImpTabelleCelle.GetDataTable.Rows
            Riga("Codice") = Riga("Codice") * -1
        Next
        For Each Riga In _ImpTabelleCelleContTesto.GetDataTable.Rows
            Riga("Codice") = Riga("Codice") * -1
        Next
        For Each Riga In _ImpTabelleCelleContNum.GetDataTable.Rows
            Riga("Codice") = Riga("Codice") * -1
        Next
        For Each Riga In _ImpTabelleCelleForm.GetDataTable.Rows
            Riga("Codice") = Riga("Codice") * -1
        Next
        For Each Riga In _ImpTabelleCelleUnione.GetDataTable.Rows
            Riga("Codice") = Riga("Codice") * -1
        Next
    End Sub

    ''' <summary>
    ''' Builds empty working tables with the schema of their source and adds them to expds: the
    ''' local connection gets the balance head and note tables, any other connection gets the
    ''' structure-note table, and the remaining tables are common to both.
    ''' </summary>
    Private Sub CreaStrutTabelleNota(ByRef Connection As AppDbConnection, ByVal CodiceAzienda As String, ByVal RemoveChk As Boolean)
        ' This is a reference comparison, so only the exact local connection object selects the
        ' first branch.
        If Connection Is MyEnv.EnvConnLocal.Conn Then
            _ImpBilanciTeste = New ImpExpBilanciTeste(Connection, "IE_BilanciTeste" & CodiceAzienda)
            _ImpBilanciTeste.GetTableSchema()
            _ImpNotaTeste = New AppDBBaseClass.Nota(Connection, "ImpExpNota")
            _ImpNotaTeste.GetTableSchema()
            expds.Tables.Add(_ImpBilanciTeste.GetDataTable)
            expds.Tables.Add(_ImpNotaTeste.GetDataTable)
        Else
            _ImpNotaStruttureTeste = New ImpExpStrutturaNota(Connection, "IE_StrutturaNota")
            _ImpNotaStruttureTeste.GetTableSchema()
            expds.Tables.Add(_ImpNotaStruttureTeste.GetDataTable)
        End If
        _ImpNotaCapitoli = New AppDBBaseClass.NotaCapitoli(Connection, "ImpExpCapitoliNota")
        _ImpNotaCapitoli.GetTableSchema()
        _ImpNotaRTF = New ImpExpNotaRTF
        _ImpNotaRTF.GetTableSchema()
        ' CodiceAzienda is appended to every IE_ table name, and every caller here passes an empty
        ' string.
        _ImpTabelleTeste = New ImpExpTabelleTeste(Connection, "IE_TabelleTeste" & CodiceAzienda)
        _ImpTabelleTeste.GetTableSchema()
        _ImpTabelleRigheCol = New ImpExpTabelleRigheCol(Connection, "IE_TabelleRigheCol" & CodiceAzienda)
        _ImpTabelleRigheCol.GetTableSchema()
        _ImpTabelleCelle = New ImpExpTabelleCelle(Connection, "IE_TabelleCelle" & CodiceAzienda)
        _ImpTabelleCelle.GetTableSchema()
        _ImpTabelleCelleContTesto = New ImpExpTabelleCelleContTesto(Connection, "IE_TabelleCelleContTesto" & CodiceAzienda)
        _ImpTabelleCelleContTesto.GetTableSchema()
        _ImpTabelleCelleContNum = New AppDBBaseClass.TabelleCelleContNum(Connection, "IE_TabelleCelleContNum" & CodiceAzienda)
        _ImpTabelleCelleContNum.GetTableSchema()
        _ImpTabelleCelleForm = New AppDBBaseClass.TabelleCelleForm(Connection, "IE_TabelleCelleForm" & CodiceAzienda)
        _ImpTabelleCelleForm.GetTableSchema()
        ' RemoveChk reaches only the merge table; exports pass False and imports pass True.
        _ImpTabelleCelleUnione = New AppDBBaseClass.TabelleCelleUnione(Connection, "IE_TabelleCelleUnione" & CodiceAzienda, RemoveChk)
        _ImpTabelleCelleUnione.GetTableSchema()
        expds.Tables.Add(_ImpNotaCapitoli.GetDataTable)
        expds.Tables.Add(_ImpNotaRTF.GetDataTable)
        expds.Tables.Add(_ImpTabelleTeste.GetDataTable)
        expds.Tables.Add(_ImpTabelleRigheCol.GetDataTable)
        expds.Tables.Add(_ImpTabelleCelle.GetDataTable)
        expds.Tables.Add(_ImpTabelleCelleContTesto.GetDataTable)
        expds.Tables.Add(_ImpTabelleCelleContNum.GetDataTable)
        expds.Tables.Add(_ImpTabelleCelleForm.GetDataTable)
        expds.Tables.Add(_ImpTabelleCelleUnione.GetDataTable)
    End Sub

    ''' <summary>
    ''' The tables must be built before any loader runs; the balance and note heads are loaded by
    ''' their codes, the chapters by NotaID equal to the note code, and the attached tables are
    ''' those of Bilancio type whose CodEntitaColl is the balance code.
    ''' </summary>
    Public Sub EsportaNota(ByVal NomeFileExp As String, ByVal NomeFileRTF As String, ByVal CodiceNota As Integer, ByVal CodiceBilancio As Integer)
        CopiaTabelleAzienda()
        CreaStrutTabelleNota(MyEnv.EnvConnLocal.Conn, "", False)
        CreaTabelleBilancio(CodiceBilancio)
        CreaTabelleNota(CodiceNota)
        CreaNotaRTF(NomeFileRTF)
        CreaTabelleNotaCapitoli(CodiceNota)
        CreaTabelleTabelleBilancio(CodiceBilancio)
        ' WriteSchema puts the DataSet schema inline, ahead of the data, in the same file.
        expds.WriteXml(NomeFileExp, XmlWriteMode.WriteSchema)
    End Sub

    ''' <summary>
    ''' Structure export uses the global connection, so the balance and note head tables are never
    ''' created; the tables exported are those of type NOTA whose CodEntitaColl is CodiceStruttura.
    ''' </summary>
    Public Sub EsportaStrutturaNota(ByVal NomeFileExp As String, ByVal NomeFileRTF As String, ByVal CodiceStrutturaNota As Integer, ByVal CodiceStruttura As Integer)
        CreaStrutTabelleNota(MyEnv.EnvConnGlobal.Conn, "", False)
        CreaTabelleStrutturaNota(CodiceStrutturaNota, True)
        CreaNotaRTF(NomeFileRTF)
        CreaTabelleNotaCapitoli(CodiceStrutturaNota)
        CreaTabelleTabelleBilancio(CodiceStruttura, True, TabelleTeste.TipoTabella.NOTA)
        expds.WriteXml(NomeFileExp, XmlWriteMode.WriteSchema)
    End Sub

    ''' <summary>
    ''' With DTD processing prohibited, a file that carries a DOCTYPE makes the read fail with an
    ''' XmlException, and the null resolver stops any external resource from being fetched.
    ''' </summary>
    Private Function CreaLettoreXml(ByVal NomeFile As String) As XmlReader
        Dim Impostazioni As New XmlReaderSettings
        Impostazioni.DtdProcessing = DtdProcessing.Prohibit
        Impostazioni.XmlResolver = Nothing
        Return XmlReader.Create(NomeFile, Impostazioni)
    End Function

    Public Sub ImportaNota(ByVal NomeFileImp As String, ByVal CodEntitaColl As Integer)
        CopiaTabelleAzienda()
        CreaStrutTabelleNota(MyEnv.EnvConnLocal.Conn, "", True)
        ' IgnoreSchema fills only the tables already present in expds and discards data for any
        ' other element, so the file's inline schema cannot add tables.
        Using Lettore As XmlReader = CreaLettoreXml(NomeFileImp)
            expds.ReadXml(Lettore, XmlReadMode.IgnoreSchema)
        End Using
        ' The counters are opened on the global connection only after the file has been read.
        ContatoreNota = New AppDBBaseClass.Contatore(MyEnv.EnvConnGlobal.Conn, "ContatoreNota")
        ContatoreNota.GetCounter(10)
        ContatoreTabelle = New AppDBBaseClass.Contatore(MyEnv.EnvConnGlobal.Conn, "ContatoreTesteTabelle")
        ContatoreTabelle.GetCounter(11)
        ' All renumbering happens in memory before any Update; the saves below go from note heads
        ' to chapters, then table heads, then their child tables.
        RimappaStruttureNota(CodEntitaColl, _ImpNotaTeste.GetDataTable.Select)
        _ImpNotaTeste.Update()
        _ImpNotaCapitoli.Update
        _ImpTabelleTeste.Update()
        _ImpTabelleRigheCol.Update()
        _ImpTabelleCelle.Update()
        _ImpTabelleCelleContTesto.Update()
        _ImpTabelleCelleContNum.Update()
        _ImpTabelleCelleForm.Update()
        _ImpTabelleCelleUnione.Update()
    End Sub

    Public Sub ImportaStrutturaNota(ByVal NomeFileImp As String, ByVal CodEntitaColl As Integer, ByVal SiglaStrutturaCorrente As String)
        CreaStrutTabelleNota(MyEnv.EnvConnGlobal.Conn, "", True)
        Using Lettore As XmlReader = CreaLettoreXml(NomeFileImp)
            ' With no explicit mode the read uses Auto, which also reads the inline schema of a
            ' file that has one, so tables from the file can be added to expds.
            expds.ReadXml(Lettore)
        End Using
        ' Rejects the file before any counter is opened or any row is saved.
        If Not expds.Tables.Contains("IE_StrutturaNota") Then
            Throw New InvalidInputFileException(NomeFileImp)
        End If
        ContatoreNota = New AppDBBaseClass.Contatore(MyEnv.EnvConnGlobal.Conn, "ContatoreNota")
        ContatoreNota.GetCounter(10)
        ContatoreTabelle = New AppDBBaseClass.Contatore(MyEnv.EnvConnGlobal.Conn, "ContatoreTesteTabelle")
        ContatoreTabelle.GetCounter(11)
        ' Passing True makes each head's Sigla be compared with SiglaStrutturaCorrente and selects
        ' the structure RTF path.
        RimappaStruttureNota(CodEntitaColl, _ImpNotaStruttureTeste.GetDataTable.Select, True, SiglaStrutturaCorrente)
        _ImpNotaStruttureTeste.Update()
        _ImpNotaCapitoli.Update
        _ImpTabelleTeste.Update()
        _ImpTabelleRigheCol.Update()
        _ImpTabelleCelle.Update()
        _ImpTabelleCelleContTesto.Update()
        _ImpTabelleCelleContNum.Update()
        _ImpTabelleCelleForm.Update()
        _ImpTabelleCelleUnione.Update()
    End Sub

    Private Sub RimappaStruttureNota(ByVal NuovoCodEntitaColl As Integer, ByRef TesteNota() As DataRow)
        RimappaStruttureNota(NuovoCodEntitaColl, TesteNota, False, "")
    End Sub
    ''' <summary>
    ''' Renumbers each imported note head, its chapters and the tables of its owner entity with
    ''' fresh counter values, and writes the note's RTF file. A failed translation lookup throws
    ''' InvalidInputDataException; since this runs before any Update, no row is saved then, though
    ''' the RTF files of heads already processed stay on disk.
    ''' </summary>
    Private Sub RimappaStruttureNota(ByVal NuovoCodEntitaColl As Integer, ByRef TesteNota() As DataRow, ByVal Struttura As Boolean, ByVal SiglaStrutturaCorrente As String)
        ' The current company row is read only for its CodAzienda, which names the folder of the
        ' note RTF files.
        Dim Aziende As New AppDBBaseClass.Aziende(MyEnv.EnvConnGlobal.Conn, "Aziende")
        Aziende.FieldsNameList = "Codice,CodAzienda,RagioneSociale"
        Aziende.WhereString = "Codice = " & MyEnv.EnvAziende.AziendaCorrente.ToString
        Aziende.GetTable()
        Dim TestaNota As DataRow
        Dim Annullato As Boolean
        Dim VecchioCodice As Integer
        Dim VecchioCodiceTabella As Integer
        Dim NuovoCodiceTabella As Integer
        Dim VecchioCodEntitaColl As Integer
        Dim NuovoCodice As Integer
        Dim RigaTabClone As DataRow
        Dim Documento As EnhRichTextBox
        For Each TestaNota In TesteNota
            VecchioCodice = TestaNota("Codice")
            VecchioCodEntitaColl = TestaNota("CodEntitaColl")
            ' The new code is drawn before the user is asked, so a head the user cancels still
            ' uses up one counter value.
            NuovoCodice = ContatoreNota.GetCounterValue(1)
            Annullato = False
            If Struttura Then
                If TestaNota("Sigla") <> SiglaStrutturaCorrente Then
                    If MsgBox("Si sta importando una stuttura di nota su una struttura di bilancio con codice differente! Continuare?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.No Then _
                        Annullato = True
                End If
            End If
            ' A cancelled head keeps its imported codes and file name, and its chapters and tables
            ' are not renumbered.
            If Not Annullato Then
                If Struttura Then
                    ' Paths are relative to MyEnv.Path; for example, new code 57 gives \Strutture
                    ' Base\Strutture Nota\SN57.rtf for a structure, or \Strutture
                    ' Base\Nota\<CodAzienda>\BN57.rtf for a note.
                    TestaNota("NomeFile") = "\Strutture Base\Strutture Nota\SN" & NuovoCodice.ToString & ".rtf"
                Else
                    TestaNota("NomeFile") = "\Strutture Base\Nota" & "\" + Aziende("CodAzienda") & "\BN" & NuovoCodice.ToString & ".rtf"
                End If
                Dim CC As DataRow
                ' Chapters are matched on the head's old Codice, so this must run before that code
                ' is overwritten just below.
                For Each CC In _ImpNotaCapitoli.SelectRow("NotaID=" & TestaNota("Codice").ToString)
                    CC("NotaID") = NuovoCodice
                Next
                TestaNota("Codice") = NuovoCodice
                TestaNota("CodEntitaColl") = NuovoCodEntitaColl
                Documento = New EnhRichTextBox
                ' Every head gets the same single RTF text read from the file.
                Documento.Rtf = _ImpNotaRTF.RTF
                Documento.SaveFile(MyEnv.Path & TestaNota("NomeFile"), RichTextBoxStreamType.RichText)
                Dim RigaTestaTab As DataRow
                ' Table heads are linked by the old CodEntitaColl rather than by the note code, so
                ' every table of that owner moves with this note to the new owner.
                For Each RigaTestaTab In _ImpTabelleTeste.SelectRow("CodEntitaColl=" & VecchioCodEntitaColl.ToString)
                    VecchioCodiceTabella = RigaTestaTab("Codice")
                    NuovoCodiceTabella = ContatoreTabelle.GetCounterValue(1)
                    RigaTestaTab("Codice") = NuovoCodiceTabella
                    RigaTestaTab("CodEntitaColl") = NuovoCodEntitaColl
                    ' A table head whose Sigla is missing from the translation lookup stops the
                    ' whole import.
                    If CodiciTraduzioni.Contains(RigaTestaTab("Sigla")) Then
                        RigaTestaTab("TraduzioneDefault") = CodiciTraduzioni.Item(RigaTestaTab("Sigla"))
                    Else
                        Throw New InvalidInputDataException("'Codice traduzione tabelle'", RigaTestaTab("Sigla"))
                    End If
                    ' Rows and columns are matched on the old table code; a style name unknown in
                    ' the target leaves CodStile empty instead of failing.
                    For Each RigaTabClone In _ImpTabelleRigheCol.SelectRow("Codice=" & VecchioCodiceTabella.ToString)
                        RigaTabClone("Codice") = NuovoCodiceTabella
                        If CodiciStili.Contains(RigaTabClone("Nome")) Then
                            RigaTabClone("CodStile") = CodiciStili.Item(RigaTabClone("Nome"))
                        Else
                            RigaTabClone("CodStile") = DBNull.Value
                        End If
                    Next
                    For Each RigaTabClone In _ImpTabelleCelle.SelectRow("Codice=" & VecchioCodiceTabella.ToString)
                        RigaTabClone("Codice") = NuovoCodiceTabella
                        If CodiciStili.Contains(RigaTabClone("Nome")) Then
                            RigaTabClone("CodStile") = CodiciStili.Item(RigaTabClone("Nome"))
                        Else
                            RigaTabClone("CodStile") = DBNull.Value
                        End If
                    Next
                    ' Text contents need a known translation sigla, otherwise the import stops.
                    For Each RigaTabClone In _ImpTabelleCelleContTesto.SelectRow("Codice=" & VecchioCodiceTabella.ToString)
                        RigaTabClone("Codice") = NuovoCodiceTabella
                        If CodiciTraduzioni.Contains(RigaTabClone("Sigla")) Then
                            RigaTabClone("CodTraduzione") = CodiciTraduzioni.Item(RigaTabClone("Sigla"))
                        Else
                            Throw New InvalidInputDataException("'Codice traduzione tabelle'", RigaTabClone("Sigla"))
                        End If
                    Next
                    ' Numeric contents, formats and merges only take the new table code.
                    For Each RigaTabClone In _ImpTabelleCelleContNum.SelectRow("Codice=" & VecchioCodiceTabella.ToString)
                        RigaTabClone("Codice") = NuovoCodiceTabella
                    Next
                    For Each RigaTabClone In _ImpTabelleCelleForm.SelectRow("Codice=" & VecchioCodiceTabella.ToString)
                        RigaTabClone("Codice") = NuovoCodiceTabella
                    Next
                    For Each RigaTabClone In _ImpTabelleCelleUnione.SelectRow("Codice=" & VecchioCodiceTabella.ToString)
                        RigaTabClone("Codice") = NuovoCodiceTabella
                    Next
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Working table for note structures: it reads notes joined to their structure head, so each
    ''' row carries that head's CodStruttura as Sigla, and it saves through a separate Nota object.
    ''' </summary>
    Private Class ImpExpStrutturaNota
        Inherits AppDbTable
        Public Function GetDataTable() As DataTable
            Return MyBase.GetIntDataTable
        End Function
        Public Overloads Sub GetTableSchema()
            MyBase.GetTableSchema()
        End Sub
        Public Overrides Function Update() As Object
            ' Saving goes through _StrutturaNota, whose field list leaves out Sigla, so the join
            ' column is not written back.
            _StrutturaNota.Update(MyBase.GetIntDataTable, True, 7)
        End Function
        Private _StrutturaNota As AppDBBaseClass.Nota
        Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
            MyBase.New(DataAdapterConn, Name)
            MyBase.FromString = "Nota N LEFT OUTER JOIN StruttureTeste ST" & _
                                " ON N.CodEntitaColl=ST.Codice"
            MyBase.FieldsNameList = "N.Codice AS Codice,Descrizione,CodEntitaColl,NomeFile,Tipo," & _
                                     "TipoBilRif,DivisaTabRif,ST.CodStruttura as Sigla"
            _StrutturaNota = New AppDBBaseClass.Nota(DataAdapterConn, "StruttureNota")
            _StrutturaNota.FieldsNameList = "Codice,Descrizione,CodEntitaColl,NomeFile,Tipo,TipoBilRif,DivisaTabRif"
            _StrutturaNota.ParameterType = AppDbTable.ParameterTypeAvaiable.INTERNAL
        End Sub
    End Class
End Class
End Namespace
