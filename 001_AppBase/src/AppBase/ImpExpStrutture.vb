' Copies balance-sheet layouts, made of a header table and four child tables keyed by the header's
' Codice, between the global database and an XML file. Each private nested class reads its base
' table joined to a lookup table so a readable key (Sigla or Nome) travels in the file, and writes
' back through a second table object limited to the base table's own columns. Export builds the
' five internal tables, fills them with all layouts or only those listed in StruttureBilancio, and
' writes them with their schema. Import loads the file into the same tables, renumbers every
' layout, resolves style and translation codes by name against the destination, lets an event
' handler skip or replace each layout whose CodStruttura already exists, deletes replaced layouts
' and then writes the imported rows. CreaTabelleInterne must run first, since its tables are the
' state every other step shares.
Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Imports <xmlns:ns="XBRLProspetto">
Imports AppGrid
Imports System.Xml
Imports System.IO

Namespace AppBase
Public Class ImpExpStrutture
    ''' <summary>
    ''' Header rows joined to Traduzioni so each row also carries the Sigla of its default
    ''' translation, which import uses to find the matching translation code in the destination.
    ''' </summary>
    Private Class ImpExpStruttureTeste
        Inherits AppDb.AppDbTable
        Private _StruttureTeste As AppDBBaseClass.StruttureTeste
        Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
            MyBase.New(DataAdapterConn, Name)
            Me.FromString = "StruttureTeste ST INNER JOIN Traduzioni TR ON ST.CodTradDef=TR.Codice"
            MyBase.FieldsNameList = "ST.Codice AS Codice,CodStruttura,DescStruttura,TipoCE,CodTradDef,StruttCompatibile,ST.TabellaGlobale AS TabellaGlobale,ST.EntitaLocale AS EntitaLocale,TR.Sigla"
            ' Writes go through this second object, whose field list leaves out the joined Sigla
            ' column, so Update sends back only StruttureTeste's own columns.
            _StruttureTeste = New AppDBBaseClass.StruttureTeste(DataAdapterConn, "StruttureTeste")
            _StruttureTeste.FieldsNameList = "Codice,CodStruttura,DescStruttura,TipoCE,CodTradDef,StruttCompatibile,TabellaGlobale,EntitaLocale"
            _StruttureTeste.ParameterType = AppDb.AppDbTable.ParameterTypeAvaiable.INTERNAL
        End Sub
        Public Function GetDataTable() As DataTable
            Return MyBase.GetIntDataTable()
        End Function
        Public Sub GetTableSchema()
            MyBase.GetTableSchema()
        End Sub
        ''' <summary>
        ''' Hands the joined internal table to the base-table object with insert, update and delete
        ''' all allowed, so every pending row change in it is written.
        ''' </summary>
        Public Overrides Function Update()
            _StruttureTeste.Update(MyBase.GetIntDataTable(), True, AppDb.AppDbTable.AvaiableOperationType.DB_INSERT Or AppDb.AppDbTable.AvaiableOperationType.DB_UPDATE Or AppDb.AppDbTable.AvaiableOperationType.DB_DELETE)
        End Function

    End Class
    ''' <summary>
    ''' Row table joined to Stili so the style Nome travels with each row; the LEFT OUTER JOIN keeps
    ''' rows that have no matching style.
    ''' </summary>
    Private Class ImpExpStruttureRighe
        Inherits AppDb.AppDbTable
        Private _StruttureRighe As AppDBBaseClass.StruttureRighe
        Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
            MyBase.New(DataAdapterConn, Name)
            Me.FromString = "StruttureRighe SR LEFT OUTER JOIN Stili S ON SR.CodStile=S.Codice"
            MyBase.FieldsNameList = "SR.Codice AS Codice,Conto,Sottoconto,NaturaConto,TipoConto,Parametro,Escludi,Rettifiche,Somma,CodStile,ContoEsterno,Decimali,DecimaliSD,ColonnaStampa,GruppoStampa,VediInConsolid,S.Nome"
            _StruttureRighe = New AppDBBaseClass.StruttureRighe(DataAdapterConn, "StruttureRighe")
            _StruttureRighe.FieldsNameList = "Codice,Conto,Sottoconto,NaturaConto,TipoConto,Parametro,Escludi,Rettifiche,Somma,CodStile,ContoEsterno,Decimali,DecimaliSD,ColonnaStampa,GruppoStampa,VediInConsolid"
            _StruttureRighe.ParameterType = AppDb.AppDbTable.ParameterTypeAvaiable.INTERNAL
        End Sub
        Public Function GetDataTable() As DataTable
            Return MyBase.GetIntDataTable()
        End Function
        Public Sub GetTableSchema()
            MyBase.GetTableSchema()
        End Sub
        Public Overrides Function Update()
            _StruttureRighe.Update(MyBase.GetIntDataTable, True, AppDb.AppDbTable.AvaiableOperationType.DB_INSERT Or AppDb.AppDbTable.AvaiableOperationType.DB_UPDATE Or AppDb.AppDbTable.AvaiableOperationType.DB_DELETE)
        End Function
    End Class
    ''' <summary>
    ''' Translation rows joined to Traduzioni for the language Sigla; the outer join keeps rows
    ''' whose CodTraduzione has no match, with a null Sigla.
    ''' </summary>
    Private Class ImpExpStruttureRigheTrad
        Inherits AppDb.AppDbTable
        Private _StruttureRigheTrad As AppDBBaseClass.StruttureRigheTrad
        Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
            MyBase.New(DataAdapterConn, Name)
            Me.FromString = "StruttureRigheTrad STR LEFT OUTER JOIN Traduzioni TR ON STR.CodTraduzione=TR.Codice"
            MyBase.FieldsNameList = "STR.Codice AS Codice,Conto,SottoConto,CodTraduzione,STR.Descrizione AS Descrizione,Sigla"
            _StruttureRigheTrad = New AppDBBaseClass.StruttureRigheTrad(DataAdapterConn, "StruttureRigheTrad")
            _StruttureRigheTrad.FieldsNameList = "Codice,Conto,SottoConto,CodTraduzione,Descrizione"
            _StruttureRigheTrad.ParameterType = AppDb.AppDbTable.ParameterTypeAvaiable.INTERNAL
        End Sub
        Public Function GetDataTable() As DataTable
            Return MyBase.GetIntDataTable()
        End Function
        Public Sub GetTableSchema()
            MyBase.GetTableSchema()
        End Sub
        Public Overrides Function Update()
            _StruttureRigheTrad.Update(MyBase.GetIntDataTable, True, AppDb.AppDbTable.AvaiableOperationType.DB_INSERT Or AppDb.AppDbTable.AvaiableOperationType.DB_UPDATE Or AppDb.AppDbTable.AvaiableOperationType.DB_DELETE)
        End Function
    End Class

    ''' <summary>
    ''' Same shape and join as the translation rows above, over StruttureRigheTradEcc.
    ''' </summary>
    Private Class ImpExpStruttureRigheTradEcc
        Inherits AppDb.AppDbTable
        Private _StruttureRigheTradEcc As AppDBBaseClass.StruttureRigheTradEcc
        Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
            MyBase.New(DataAdapterConn, Name)
            Me.FromString = "StruttureRigheTradEcc STR LEFT OUTER JOIN Traduzioni TR ON STR.CodTraduzione=TR.Codice"
            MyBase.FieldsNameList = "STR.Codice AS Codice,Conto,SottoConto,CodTraduzione,STR.Descrizione AS Descrizione,Sigla"
            _StruttureRigheTradEcc = New AppDBBaseClass.StruttureRigheTradEcc(DataAdapterConn, "StruttureRigheTrad")
            _StruttureRigheTradEcc.FieldsNameList = "Codice,Conto,SottoConto,CodTraduzione,Descrizione"
            _StruttureRigheTradEcc.ParameterType = AppDb.AppDbTable.ParameterTypeAvaiable.INTERNAL
        End Sub
        Public Function GetDataTable() As DataTable
            Return MyBase.GetIntDataTable()
        End Function
        Public Sub GetTableSchema()
            MyBase.GetTableSchema()
        End Sub
        Public Overrides Function Update()
            _StruttureRigheTradEcc.Update(MyBase.GetIntDataTable, True, AppDb.AppDbTable.AvaiableOperationType.DB_INSERT Or AppDb.AppDbTable.AvaiableOperationType.DB_UPDATE Or AppDb.AppDbTable.AvaiableOperationType.DB_DELETE)
        End Function
    End Class

    ''' <summary>
    ''' The four wrappers and the plain form table below are created by CreaTabelleInterne; their
    ''' DataTables are also the tables of expds.
    ''' </summary>
    Private _StruttureTesteTab As ImpExpStruttureTeste
    Private _StruttureRigheTab As ImpExpStruttureRighe
    Private _StruttureRigheFormTab As AppDBBaseClass.StruttureRigheForm
    Private _StruttureRigheTradTab As ImpExpStruttureRigheTrad
    Private _StruttureRigheTradEccTab As ImpExpStruttureRigheTradEcc


    ''' <summary>
    ''' Maps style Nome to destination Codice; filled by LeggiCodiciStili and never cleared, so it
    ''' keeps entries from earlier imports on the same instance.
    ''' </summary>
    Private CodiciStile As New Hashtable                        'codici degli stili nella destinazione
    ''' <summary>
    ''' Maps translation Sigla to destination Codice, filled by LeggiCodiciTraduzioni with the same
    ''' first-wins, never-cleared rule.
    ''' </summary>
    Private CodiciTraduzioni As New Hashtable                   'codici delle traduzioni
    Private MyEnv As AppObject.AppEnv
    ''' <summary>
    ''' Holds the five internal tables; WriteXml and ReadXml act on it as a whole.
    ''' </summary>
    Private expds As New DataSet
    ''' <summary>
    ''' Nothing means export every layout; membership is tested with ArrayList.Contains, so entries
    ''' must be boxed in the same type as the Codice column (an Integer 5 does not match a Long 5).
    ''' </summary>
    Private _StruttureBil As ArrayList                          'codici delle strutture di bilancio da importare/esportare
    ''' <summary>
    ''' Raised once for each file layout whose CodStruttura already exists; a handler that sets
    ''' Cancel to True skips that layout, and leaving it False replaces the existing one.
    ''' </summary>
    Public Event ConflittoImportazioneEvent(ByRef InfoConflitto As ConflittoImportazioneEventArgs)

    Public Sub New(ByRef CurrentEnvironment As AppObject.AppEnv)
        MyEnv = CurrentEnvironment
    End Sub
    Public Property StruttureBilancio As ArrayList
        Get
            Return _StruttureBil
        End Get
        Set(ByVal value As ArrayList)
            _StruttureBil = value
        End Set
    End Property

    'esportazione delle strutture di bilancio in formato XML
    Public Sub EsportaXML(ByVal NomeFileExp As String)
        ' Creating the tables first gives the DataSet its five empty tables, which the next step
        ' fills and WriteXml then writes.
        CreaTabelleInterne()                                             'crea le tabelle temporanee per l'importazione
        CreaTabelleStruttureBilancio()                                   'crea le tabelle contenenti le strutture selezionate
        ' WriteSchema puts the tables' schema in the file ahead of the data.
        expds.WriteXml(NomeFileExp, XmlWriteMode.WriteSchema)            'esporta tutti i file in XML
    End Sub

    'importazione delle strutture da file XML 
    Public Sub ImportaXML(ByVal NomeFileExp As String)
        ' The internal tables must exist before ReadXml so the file's rows load, matched by table
        ' name, into the tables the wrappers later write from.
        CreaTabelleInterne()                                                        'crea le tabelle temporanee per l'importazione
        expds.ReadXml(NomeFileExp)                                                  'importa il file XML
        ' Both lookups must be filled before ImportaStruttureBilancio, which uses them to remap
        ' style and translation codes.
        LeggiCodiciStili()                                                          'legge i codici degli stili
        LeggiCodiciTraduzioni()                                                     'legge i codici delle traduzioni
        ImportaStruttureBilancio()                                                  'importa le strutture di bilancio
        '--aggiorna le nuove tabelle--- 
        Me._StruttureTesteTab.Update()
        _StruttureRigheTab.Update()
        _StruttureRigheFormTab.Update()
        _StruttureRigheTradTab.Update()
        _StruttureRigheTradEccTab.Update()
    End Sub
    'verifica dell'esistenza di stutture da importare
    Public Sub ImportaStruttureBilancio()
        Dim ContestoOK As Boolean
        Dim MyContatore As AppDBBaseClass.Contatore
        Dim JoinTableCodici As Hashtable
        Dim CodiNuoviCE As Integer
        Dim StruttureTable As AppDBBaseClass.StruttureTeste
        Dim StruttureRigheTable As AppDBBaseClass.StruttureRighe
        Dim StruttureRigheFormTable As AppDBBaseClass.StruttureRigheForm
        '
        Dim StruttureRigheTradTable As AppDBBaseClass.StruttureRigheTrad
        Dim StruttureRigheTradEccTable As AppDBBaseClass.StruttureRigheTradEcc
        Dim SRighe(), SRigheForm(), SRigheTrad(), SRigheTradEcc() As DataRow
        StruttureTable = New AppDBBaseClass.StruttureTeste(MyEnv.EnvConnGlobal.Conn, "StruttureTesteCorrenti")
        StruttureRigheTable = New AppDBBaseClass.StruttureRighe(MyEnv.EnvConnGlobal.Conn, "StruttureTesteRigheCorrenti")
        StruttureRigheFormTable = New AppDBBaseClass.StruttureRigheForm(MyEnv.EnvConnGlobal.Conn, "StruttureTesteRigheFormCorrenti")
        StruttureRigheTradTable = New AppDBBaseClass.StruttureRigheTrad(MyEnv.EnvConnGlobal.Conn, "StruttureTesteRigheTradCorrenti")
        StruttureRigheTradEccTable = New AppDBBaseClass.StruttureRigheTradEcc(MyEnv.EnvConnGlobal.Conn, "StruttureTesteRigheTradEccCorrenti")
        JoinTableCodici = New Hashtable
        ContestoOK = False
        Dim RigheEliminate As New ArrayList

        StruttureTable.GetTable()                                           'legge tutte le strutture di bilancio
        StruttureRigheTable.GetTable()                                      'legge le righe
        StruttureRigheFormTable.GetTable()
        StruttureRigheTradTable.GetTable()
        StruttureRigheTradEccTable.GetTable()
        MyContatore = New AppDBBaseClass.Contatore(MyEnv.EnvConnGlobal.Conn, "ContatoreStrutture")
        MyContatore.GetCounter(2)
        ' The codes read from the file are made negative first, so a code given below to an
        ' earlier layout (from the counter or from a replaced layout) is never taken for a later
        ' layout's code in the file.
        For Each Tabella As DataTable In expds.Tables
            For Each Riga As DataRow In Tabella.Rows
                ' In the child tables Codice is the owning header's code, as the Select calls
                ' below match child rows on it, so the link is negated along with the header.
                ' Example: a file header 5 and its rows become -5; if the counter then hands out 5
                ' to an earlier layout, a filter on Codice=-5 still finds only this file layout's
                ' rows.
                Riga("Codice") = -Riga("Codice")
            Next
        Next
        For Each CERow As DataRow In _StruttureTesteTab.GetDataTable.Rows
            ContestoOK = False                                              'inizializza se il conflitto è gia stato trattato
            Dim CodiceAnother As Integer
            Dim NuovoCodice As Integer
            Dim ceradef() As DataRow

            NuovoCodice = 0
            CodiceAnother = CERow("Codice")
            ' Doubling single quotes keeps the code inside the filter literal, so a code O'B is
            ' searched as 'O''B'.
            ceradef = StruttureTable.SelectRow("CodStruttura='" & Replace(CERow("CodStruttura").ToString(), "'", "''") & "'")
            ' Any non-zero length counts as True, so the event is raised only when the destination
            ' already has a layout with the same CodStruttura.
            If ceradef.Length Then                                                          'se è già definita
                'genera l'evento evidenziando il conflitto
                Dim ConflittoInfo As New ConflittoImportazioneEventArgs("Struttura '" & CERow("CodStruttura") & " - " & CERow("DescStruttura") & "' già definita!") 'condizione di conflitto
                RaiseEvent ConflittoImportazioneEvent(ConflittoInfo)
                ContestoOK = ConflittoInfo.Cancel           'condizione di conflitto
            End If

            ' True only when a handler set Cancel; a layout with no conflict always takes the Else
            ' branch.
            If ContestoOK = True Then       'in caso di Skip (mantenimento valori settati)
                ' The header is only queued here and deleted after the loop, so the Rows
                ' collection being enumerated is not changed inside it; its child rows, in other
                ' tables, are deleted at once.
                RigheEliminate.Add(CERow)
                '
                SRighe = _StruttureRigheTab.GetDataTable.Select("Codice=" & CERow("Codice"))
                For i As Integer = 0 To SRighe.Length - 1
                    SRighe(i).Delete()
                Next
                SRigheForm = _StruttureRigheFormTab.GetDataTable.Select("Codice=" & CERow("Codice"))
                For i As Integer = 0 To SRigheForm.Length - 1
                    SRigheForm(i).Delete()
                Next
                SRigheTrad = _StruttureRigheTradTab.GetDataTable.Select("Codice=" & CERow("Codice"))
                For i As Integer = 0 To SRigheTrad.Length - 1
                    SRigheTrad(i).Delete()
                Next
                SRigheTradEcc = _StruttureRigheTradEccTab.GetDataTable.Select("Codice=" & CERow("Codice"))
                For i As Integer = 0 To SRigheTradEcc.Length - 1
                    SRigheTradEcc(i).Delete()
                Next
                JoinTableCodici.Add(CodiceAnother, CodiceAnother)

            Else
                ' Replace: the existing layout's code is reused, and its header and its rows in
                ' all four child tables are marked deleted in the destination copies, to be
                ' written by the Update calls after the loop.
                If ceradef.Length > 0 Then                                                              'se viene sostituito un esistente
                    NuovoCodice = ceradef(0)("Codice")                                                      'ripristina il vecchio codice
                    'elimina le righe della struttura corrente
                    Dim dr() As DataRow
                    dr = StruttureRigheTable.GetDataTable.Select("Codice=" & ceradef(0)("Codice"))
                    For i As Integer = 0 To dr.Length - 1
                        dr(i).Delete()
                    Next
                    dr = StruttureRigheFormTable.GetDataTable.Select("Codice=" & ceradef(0)("Codice"))
                    For i As Integer = 0 To dr.Length - 1
                        dr(i).Delete()
                    Next
                    dr = StruttureRigheTradTable.GetDataTable.Select("Codice=" & ceradef(0)("Codice"))
                    For i As Integer = 0 To dr.Length - 1
                        dr(i).Delete()
                    Next
                    dr = StruttureRigheTradEccTable.GetDataTable.Select("Codice=" & ceradef(0)("Codice"))
                    For i As Integer = 0 To dr.Length - 1
                        dr(i).Delete()
                    Next
                    ceradef(0).Delete()
                Else
                    NuovoCodice = MyContatore.GetCounterValue(1)                                                'genera un nuovo codice
                End If
                JoinTableCodici.Add(CodiceAnother, NuovoCodice)
                CERow("Codice") = NuovoCodice
                ' The default translation is relinked through its Sigla, since CodTradDef in the
                ' file is a code from the source database.
                CERow("CodTradDef") = CodiciTraduzioni(CERow("Sigla"))
                ' Every imported header, new or replacing, gets EntitaLocale F whatever the file
                ' held.
                CERow("EntitaLocale") = "F"
                ' Child rows still carry the (negated) code from the file, so they are found
                ' through CodiceAnother, as CERow already holds the new code.
                For Each RigaSingola As DataRow In _StruttureRigheTab.SelectRow("Codice=" & CodiceAnother.ToString)         'aggiorna le righe della struttura
                    RigaSingola("Codice") = NuovoCodice
                    ' A style name not found among the destination's styles, including a row
                    ' exported with no style, leaves CodStile at 0.
                    If CodiciStile.Contains(RigaSingola("Nome")) Then
                        RigaSingola("CodStile") = CodiciStile(RigaSingola("Nome"))
                    Else
                        RigaSingola("CodStile") = 0
                    End If
                Next
                '---
                For Each RigaSingola As DataRow In _StruttureRigheFormTab.SelectRow("Codice=" & CodiceAnother.ToString)         'aggiorna le righe della struttura
                    RigaSingola("Codice") = NuovoCodice
                Next

                For Each RigaSingola As DataRow In _StruttureRigheTradTab.SelectRow("Codice=" & CodiceAnother.ToString)         'aggiorna le righe della struttura
                    RigaSingola("Codice") = NuovoCodice
                    ' Translation rows are relinked by language Sigla, the same way as the
                    ' header's default translation.
                    RigaSingola("CodTraduzione") = CodiciTraduzioni(RigaSingola("Sigla"))
                Next
                For Each RigaSingola As DataRow In _StruttureRigheTradEccTab.SelectRow("Codice=" & CodiceAnother.ToString)         'aggiorna le righe della struttura
                    RigaSingola("Codice") = NuovoCodice
                    RigaSingola("CodTraduzione") = CodiciTraduzioni(RigaSingola("Sigla"))
                Next
            End If

        Next
        'elimina effettivamente le righe che sono state segnalate con la procedura Remove
        For Each RigaSingola As DataRow In RigheEliminate
            RigaSingola.Delete()
        Next
        ' These write only the deletions of replaced layouts; they run before ImportaXML writes
        ' the imported rows that reuse those codes.
        StruttureTable.Update()
        StruttureRigheTable.Update()
        StruttureRigheFormTable.Update()
        StruttureRigheTradTable.Update()
        StruttureRigheTradEccTable.Update()

    End Sub
    'Creazione della tabella destinazione interna, da esportare/importare
    Public Sub CreaTabelleInterne()
        ' The names given here are the DataSet table names and so the XML element names, which
        ' ReadXml matches to these tables on import.
        _StruttureTesteTab = New ImpExpStruttureTeste(MyEnv.EnvConnGlobal.Conn, "IH_StruttureTeste")
        _StruttureTesteTab.GetTableSchema()
        _StruttureRigheTab = New ImpExpStruttureRighe(MyEnv.EnvConnGlobal.Conn, "IH_StruttureRighe")
        _StruttureRigheTab.GetTableSchema()
        ' The form rows use the base class directly, with no join, so no lookup column travels
        ' with them.
        _StruttureRigheFormTab = New AppDBBaseClass.StruttureRigheForm(MyEnv.EnvConnGlobal.Conn, "IH_StruttureRigheForm")
        _StruttureRigheFormTab.GetTableSchema()
        '
        _StruttureRigheTradTab = New ImpExpStruttureRigheTrad(MyEnv.EnvConnGlobal.Conn, "IH_StruttureRigheTrad")
        _StruttureRigheTradTab.GetTableSchema()

        _StruttureRigheTradEccTab = New ImpExpStruttureRigheTradEcc(MyEnv.EnvConnGlobal.Conn, "IH_StruttureRigheTradEcc")
        _StruttureRigheTradEccTab.GetTableSchema()

        expds.Tables.Add(_StruttureTesteTab.GetDataTable())
        expds.Tables.Add(_StruttureRigheTab.GetDataTable())
        expds.Tables.Add(_StruttureRigheFormTab.GetDataTable())
        '
        expds.Tables.Add(_StruttureRigheTradTab.GetDataTable())
        expds.Tables.Add(_StruttureRigheTradEccTab.GetDataTable())
    End Sub

    'creazione della tabelle dejle strutture da esportare
    Private Sub CreaTabelleStruttureBilancio()
        _StruttureTesteTab.GetTable()                                   'legge tutte le strutture
        If Not _StruttureBil Is Nothing Then
            ' Aliases SR and STR qualify Codice because the joined lookup tables also have a
            ' Codice column; the ? is bound from Param(0) for each header below.
            _StruttureRigheTab.WhereString = "SR.Codice=?"
            _StruttureRigheFormTab.WhereString = "Codice=?"
            _StruttureRigheTradTab.WhereString = "STR.Codice=?"
            _StruttureRigheTradEccTab.WhereString = "STR.Codice=?"



            For Each RigaDaTrattare As DataRow In _StruttureTesteTab.GetDataTable.Rows
                If _StruttureBil.Contains(RigaDaTrattare("Codice")) Then
                    _StruttureRigheTab.Param(0) = RigaDaTrattare("Codice")       'setta il parametro
                    ' Called once per selected header on the same table with the where clause set
                    ' above, so each call brings in one layout's rows.
                    _StruttureRigheTab.GetTable(False)                           'legge le righe della struttura corrente
                    _StruttureRigheFormTab.Param(0) = RigaDaTrattare("Codice")       'setta il parametro
                    _StruttureRigheFormTab.GetTable(False)                           'legge le righe della struttura corrente
                    _StruttureRigheTradTab.Param(0) = RigaDaTrattare("Codice")   'setta il parametro
                    _StruttureRigheTradTab.GetTable(False)
                    _StruttureRigheTradEccTab.Param(0) = RigaDaTrattare("Codice")   'setta il parametro
                    _StruttureRigheTradEccTab.GetTable(False)
                Else
                    ' Rows read from the database are only marked deleted here, which leaves the
                    ' collection intact during the loop; AcceptChanges below drops them, so
                    ' unlisted headers are not exported.
                    RigaDaTrattare.Delete()
                End If
            Next
        Else
            _StruttureRigheTab.GetTable()                                       'legge le righe della struttura corrente
            _StruttureRigheFormTab.GetTable()                                   'legge le righe della struttura corrente
            _StruttureRigheTradTab.GetTable()                                   'legge le righe della struttura corrente
            _StruttureRigheTradEccTab.GetTable()                                   'legge le righe della struttura corrente
        End If
        ' Accepting changes removes the deleted headers and leaves every remaining row unchanged,
        ' so the file holds plain current rows with no pending edits.
        _StruttureRigheTab.GetDataTable.AcceptChanges()
        _StruttureRigheFormTab.GetDataTable.AcceptChanges()
        _StruttureRigheTradTab.GetDataTable.AcceptChanges()
        _StruttureRigheTradEccTab.GetDataTable.AcceptChanges()
        _StruttureTesteTab.GetDataTable.AcceptChanges()
    End Sub

    'legge i codici degli stili per poterli riassegnare se esistono
    Private Sub LeggiCodiciStili()
        Dim StiliTable As New AppDBBaseClass.Stili(MyEnv.EnvConnGlobal.Conn, "Stili")
        StiliTable.GetTable()
        For Each myrow As DataRow In StiliTable.GetDataTable.Rows
            ' Skipping names already present keeps the first row for each name and avoids the
            ' exception Hashtable.Add throws on a duplicate key.
            If Not CodiciStile.Contains(myrow("Nome")) Then
                CodiciStile.Add(myrow("Nome"), myrow("Codice"))
            End If
        Next
    End Sub
    'legge i codici delle traduzioni per poterli riassegnare se esistono
    Private Sub LeggiCodiciTraduzioni()
        Dim TradTable As New AppDBBaseClass.Traduzioni(MyEnv.EnvConnGlobal.Conn, "Traduzioni")
        TradTable.GetTable()
        For Each myrow As DataRow In TradTable.GetDataTable.Rows
            ' Same first-wins rule as for styles, keyed by the language Sigla.
            If Not CodiciTraduzioni.Contains(myrow("Sigla")) Then
                CodiciTraduzioni.Add(myrow("Sigla"), myrow("Codice"))
            End If
        Next
    End Sub
End Class
End Namespace
