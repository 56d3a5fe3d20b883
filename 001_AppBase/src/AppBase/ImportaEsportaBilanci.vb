Namespace AppBase
''' <summary>
''' Exports one financial statement and its dependent tables into a DataSet, then writes it as XML.
''' Imports by reading that XML back into tables of the same structure. Each statement, adjustment
''' row, table head and extra-accounting datum gets a new counter code. Sigle and names are swapped
''' for the local codes, and everything is saved.
''' </summary>
Public Class ImportaEsportaBilanci

    ''' <summary>
    ''' Raised once for each imported head row, after all rows that depend on it carry the new
    ''' statement code. No rows have been saved to the database at that point.
    ''' </summary>
    Event BilancioImportato(ByRef TestaBilancio As DataRow)

    Private MyEnv As AppObject.AppEnv
    Private expds As New DataSet

    Private _ImpExpAnagraficaXBRL As ImpExpAnagraficaXBRL
    Private _ImpBilanciTeste As ImpExpBilanciTeste
    Private _ImpBilanciRighe As ImpExpBilanciRighe
    Private _ImpBilanciRigheRett As AppDBBaseClass.BilanciRigheRettificate
    Private _ImpBilanciRigheForm As AppDBBaseClass.BilanciFormule
    Private _ImpBilanciRigheTrad As ImpExpBilanciTraduzioni
    Private _ImpRettificheTeste As AppDBBaseClass.RettificheTeste
    Private _ImpRettificheRighe As ImpExpRettificheRighe
    Private _ImpIntercompany As ImpExpIntercompany
    Private _ImpTrascodifica As ImpExpTrascodifica
    Private _ImpBilanciDatiBilancio As AppDBBaseClass.BilanciDatiBilancio
    Private _ImpDefinizioneDatiExt As AppDBBaseClass.DefinizioneDatiExt
    Private _ImpDatiBilancio As AppDBBaseClass.DatiBilancio
    Private _ImpTabelleTeste As ImpExpTabelleTeste
    Private _ImpTabelleRigheCol As ImpExpTabelleRigheCol
    Private _ImpTabelleCelle As ImpExpTabelleCelle
    Private _ImpTabelleCelleContTesto As ImpExpTabelleCelleContTesto
    Private _ImpTabelleCelleContNum As AppDBBaseClass.TabelleCelleContNum
    Private _ImpTabelleCelleForm As AppDBBaseClass.TabelleCelleForm
    Private _ImpTabelleCelleUnione As AppDBBaseClass.TabelleCelleUnione

    Private Contatore As AppDBBaseClass.Contatore
    Private ContatoreRettRighe As AppDBBaseClass.Contatore
    Private ContatoreTesteTabelle As AppDBBaseClass.Contatore
    Private ContatoreDatiBilancio As AppDBBaseClass.Contatore

    'HashTable contenente i codici delle strutture di teste, le chiavi dell'hash
    'rappresentano la sigla struttura, i valori la codice della struttura
    Private CodiciStruttureTeste As New Hashtable
    ''' <summary>
    ''' Keyed by sigla, valued with the local Codice. A sigla missing from this table makes the
    ''' import throw wherever a translation is required.
    ''' </summary>
    Private CodiciTraduzioni As New Hashtable
    ''' <summary>
    ''' Holds only the valid currency codes. Currencies are checked, not remapped, so the file must
    ''' use the same currency codes as the target database.
    ''' </summary>
    Private CodiciDivise As New ArrayList
    ''' <summary>
    ''' Keyed by style name. Unknown names fall back to style 0 instead of failing.
    ''' </summary>
    Private CodiciStili As New Hashtable
    ''' <summary>
    ''' Keyed by company sigla, valued with the local Codice.
    ''' </summary>
    Private CodiciAziende As New Hashtable

    ''' <summary>
    ''' The lookup tables are filled once here, after the global tables are copied. Traductions,
    ''' styles, companies or currencies added later are not seen by this instance.
    ''' </summary>
    Sub New(ByRef CurrentEnvironment As AppObject.AppEnv)
        MyEnv = CurrentEnvironment

        'Copia le tabelle globali
        MyEnv.EnvTabManager.CopyTab(AppObject.TabManager.TabID.Traduzioni)
        MyEnv.EnvTabManager.CopyTab(AppObject.TabManager.TabID.Aziende)
        MyEnv.EnvTabManager.CopyTab(AppObject.TabManager.TabID.Divise)
        MyEnv.EnvTabManager.CopyTab(AppObject.TabManager.TabID.Stili)
        MyEnv.EnvTabManager.CopyTab(AppObject.TabManager.TabID.StruttureTeste)
        ' The heads are read joined to the periods of the company database.
        MyEnv.EnvTabManager.CopyTab(AppObject.TabManager.TabID.Periodi)

        'Legge dalle tabelle locali i codici delle varie tabelle contenuti nello
        'hash, in modo che possano essere usati in seguito
        LeggiCodiciStrutture()
        LeggiCodiciTraduzioni()
        LeggiCodiciDivise()
        LeggiCodiciStili()
        LeggiCodiciAziende()

    End Sub

    Private Sub LeggiCodiciStrutture()
        Dim TabStruttureTeste As New AppDBBaseClass.StruttureTeste(MyEnv.EnvConnGlobal.Conn, "StruttureTeste")

        TabStruttureTeste.GetTable()

        For Each Riga As DataRow In TabStruttureTeste.GetDataTable.Rows
            If Not CodiciStruttureTeste.Contains(Riga("CodStruttura")) Then
                CodiciStruttureTeste.Add(Riga("CodStruttura"), Riga("Codice"))
            End If
        Next
    End Sub

    Private Sub LeggiCodiciTraduzioni()
        Dim TabTraduzioni As New AppDBBaseClass.Traduzioni(MyEnv.EnvConnGlobal.Conn, "Traduzioni")

        TabTraduzioni.GetTable()

        For Each Riga As DataRow In TabTraduzioni.GetDataTable.Rows
            ' When two rows share a sigla, the first one read wins and later ones are ignored.
            If Not CodiciTraduzioni.Contains(Riga("Sigla")) Then
                CodiciTraduzioni.Add(Riga("Sigla"), Riga("Codice"))
            End If
        Next
    End Sub

    Private Sub LeggiCodiciDivise()
        Dim TabDivise As New AppDBBaseClass.Divise(MyEnv.EnvConnGlobal.Conn, "Divise")

        TabDivise.GetTable()

        For Each Riga As DataRow In TabDivise.GetDataTable.Rows
            ' Appends without checking for duplicates. The list is only used with Contains, so
            ' repeats do no harm.
            CodiciDivise.Add(Riga("Codice"))
        Next
    End Sub

    Private Sub LeggiCodiciStili()
        Dim TabStili As New AppDBBaseClass.Stili(MyEnv.EnvConnGlobal.Conn, "Stili")

        TabStili.GetTable()

        For Each Riga As DataRow In TabStili.GetDataTable.Rows
            ' When two styles share a name, the first one read keeps the mapping.
            If Not CodiciStili.Contains(Riga("Nome")) Then
                CodiciStili.Add(Riga("Nome"), Riga("Codice"))
            End If
        Next
    End Sub

    Private Sub LeggiCodiciAziende()
        Dim TabAziende As New AppDBBaseClass.Aziende(MyEnv.EnvConnGlobal.Conn, "Aziende")

        TabAziende.GetTable()

        For Each Riga As DataRow In TabAziende.GetDataTable.Rows
            ' When two companies share a sigla, the first one read keeps the mapping.
            If Not CodiciAziende.Contains(Riga("CodAzienda")) Then
                CodiciAziende.Add(Riga("CodAzienda"), Riga("Codice"))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Bit flags, combined with Or. Each value must stay a distinct power of two so the And tests
    ''' in EsportaBilancio select single parts.
    ''' </summary>
    Enum TipiInfoBilancio
        Bilancio = 1
        Rettifiche = 2
        Intercompany = 4
        TabelleBilancio = 8
        TrascodificaDatiBilancio = 16
        XBRL = 32
        ''' <summary>
        ''' 65535 sets the low 16 bits, so every flag above tests true.
        ''' </summary>
        Tutte = &HFFFF
    End Enum

    ''' <summary>
    ''' expds is never cleared. Calling an export or an import twice on the same instance adds a
    ''' second set of tables to it. WriteSchema stores the table structure in the file together with
    ''' the rows.
    ''' </summary>
    Sub EsportaBilancio(ByVal NomeFileExp As String, ByVal CodiceBilancio As Integer, ByVal TipoInfoBilancio As TipiInfoBilancio)

        'Crea le strutture delle tabelle nella connessione locale
        CreaStrutTabelleBilancio(MyEnv.EnvConnLocal.Conn, "")

        ' The XBRL option also exports the statement head and rows. With Bilancio set too,
        ' CreaTabelleBilancio runs a second time for the same code.
        If (TipoInfoBilancio And TipiInfoBilancio.XBRL) Then
            'Esporta i dati XBRL
            CreaTabelleAnagraficaXBRL(True)
            CreaTabelleBilancio(CodiceBilancio)
        End If

        If (TipoInfoBilancio And TipiInfoBilancio.Bilancio) Then
            'Esporta i dati bilancio
            CreaTabelleBilancio(CodiceBilancio)
        End If

        If (TipoInfoBilancio And TipiInfoBilancio.Rettifiche) Then
            'Esporta i dati rettifiche
            CreaTabelleRettifiche(CodiceBilancio)
        End If

        If (TipoInfoBilancio And TipiInfoBilancio.Intercompany) Then
            'Esporta i dati intercompany
            CreaTabelleIntercompany(CodiceBilancio)
        End If

        If (TipoInfoBilancio And TipiInfoBilancio.TrascodificaDatiBilancio) Then
            'Esporta i dati trascodifica e dati extracontabili
            CreaTabelleTrascodifica(CodiceBilancio)
        End If

        If (TipoInfoBilancio And TipiInfoBilancio.TabelleBilancio) Then
            'Esporta i dati tabelle
            CreaTabelleTabelleBilancio(CodiceBilancio)
        End If

        'Salva le informazioni del DataSet su file xml
        expds.WriteXml(NomeFileExp, XmlWriteMode.WriteSchema)
    End Sub

    Private Sub CreaTabelleAnagraficaXBRL(ByVal CancellaTabella As Boolean)
        ' This table is added to expds here, separately from the tables built in
        ' CreaStrutTabelleBilancio.
        _ImpExpAnagraficaXBRL = New ImpExpAnagraficaXBRL(MyEnv.EnvConnGlobal.Conn, "IE_AnagraficaXBRL", MyEnv.EnvAziende.AziendaCorrente)
        expds.Tables.Add(_ImpExpAnagraficaXBRL.CreateTableAnagraficaXBRL(CancellaTabella))
    End Sub

    Private Sub CreaTabelleBilancio(ByVal CodiceBilancio As Integer)
        CreaTabelleBilancio(CodiceBilancio, True)
    End Sub

    ''' <summary>
    ''' With CancellaTabella True the read replaces earlier contents. With False it appends. Rows,
    ''' formulas and translations are read only when the head exists, so an unknown code exports
    ''' empty tables.
    ''' </summary>
    Private Sub CreaTabelleBilancio(ByVal CodiceBilancio As Integer, ByVal CancellaTabella As Boolean)
        'Legge la testa del bilancio
        _ImpBilanciTeste.WhereString = "BT.Codice=" & CodiceBilancio.ToString
        _ImpBilanciTeste.GetTable(CancellaTabella)

        'Se trova la testa del bilancio, cerca le righe e le successive tabelle
        If _ImpBilanciTeste.GetDataTable.Rows.Count > 0 Then

            'Legge le righe del bilancio
            _ImpBilanciRighe.WhereString = "BR.BilancioID=" & CodiceBilancio.ToString
            _ImpBilanciRighe.GetTable(CancellaTabella)

            _ImpBilanciRigheRett.WhereString = "BilancioID=" & CodiceBilancio.ToString
            _ImpBilanciRigheRett.GetTable(CancellaTabella)

            _ImpBilanciRigheForm.WhereString = "BilancioID=" & CodiceBilancio.ToString
            _ImpBilanciRigheForm.GetTable(CancellaTabella)

            'Legge le traduzioni del bilancio
            _ImpBilanciRigheTrad.WhereString = "BTR.BilancioID=" & CodiceBilancio.ToString
            _ImpBilanciRigheTrad.GetTable(CancellaTabella)

        End If
    End Sub

    Private Sub CreaTabelleRettifiche(ByVal CodiceBilancio As Integer)
        CreaTabelleRettifiche(CodiceBilancio, True)
    End Sub

    Private Sub CreaTabelleRettifiche(ByVal CodiceBilancio As Integer, ByVal CancellaTabella As Boolean)
        'Legge tutte le teste delle rettifiche legate al bilancio
        _ImpRettificheTeste.WhereString = "BilancioID=" & CodiceBilancio
        _ImpRettificheTeste.GetTable(CancellaTabella)

        'Legge tutte le righe delle rettifiche legate al bilancio
        _ImpRettificheRighe.WhereString = "BilancioID=" & CodiceBilancio
        _ImpRettificheRighe.GetTable(CancellaTabella)

    End Sub

    Private Sub CreaTabelleIntercompany(ByVal CodiceBilancio As Integer)
        CreaTabelleIntercompany(CodiceBilancio, True)
    End Sub

    Private Sub CreaTabelleIntercompany(ByVal CodiceBilancio As Integer, ByVal CancellaTabella As Boolean)
        'Legge tutte le righe di intercompany legate al bilancio
        _ImpIntercompany.WhereString = "BilancioID=" & CodiceBilancio
        _ImpIntercompany.GetTable(CancellaTabella)
    End Sub

    Private Sub CreaTabelleTrascodifica(ByVal CodiceBilancio As Integer)
        CreaTabelleTrascodifica(CodiceBilancio, True)
    End Sub

    Private Sub CreaTabelleTrascodifica(ByVal CodiceBilancio As Integer, ByVal CancellaTabella As Boolean)
        'Legge tutte le righe di trascodifica dei dati bilancio legate allo stesso
        _ImpTrascodifica.WhereString = "CodiceBilancio=" & CodiceBilancio
        _ImpTrascodifica.GetTable(CancellaTabella)

        'Legge tutti i dati extracontabili e le corrispondenze tra codici interni alla
        'procedura e codici di definizione dei dati extracontabili
        _ImpBilanciDatiBilancio.WhereString = "BilancioID=" & CodiceBilancio
        _ImpBilanciDatiBilancio.GetTable(CancellaTabella)

        'Legge le definizioni dei dati aggiuntivi
        If CancellaTabella Then
            ' The loop below reads with GetTable(False), appending the rows for each
            ' DatiBilancioID. Clearing therefore happens once, before the loop.
            _ImpDefinizioneDatiExt.GetDataTable.Clear()
            _ImpDatiBilancio.GetDataTable.Clear()
        End If

        For Each DbRow As DataRow In _ImpBilanciDatiBilancio.GetDataTable.Rows
            _ImpDefinizioneDatiExt.WhereString = "Codice=" & DbRow("DatiBilancioID")
            _ImpDefinizioneDatiExt.GetTable(False)

            'Legge tutti i dati Bilancio dell'importo
            _ImpDatiBilancio.WhereString = "CodDefinizione=" & DbRow("DatiBilancioID")
            _ImpDatiBilancio.GetTable(False)
        Next
    End Sub

    Private Sub CreaTabelleTabelleBilancio(ByVal CodiceBilancio As Integer)
        CreaTabelleTabelleBilancio(CodiceBilancio, True)
    End Sub

    Private Sub CreaTabelleTabelleBilancio(ByVal CodiceBilancio As Integer, ByVal CancellaTabella As Boolean)
        'Cerca le tabelle relative al bilancio
        _ImpTabelleTeste.WhereString = "CodEntitaColl=" & CodiceBilancio & " AND Tipo=" & AppDBBaseClass.TabelleTeste.TipoTabella.BILANCIO
        _ImpTabelleTeste.GetTable(CancellaTabella)

        ' The child tables are filled by appending once per table head, so they are cleared once
        ' here, before the loop.
        If CancellaTabella Then
            _ImpTabelleRigheCol.GetDataTable.Clear()
            _ImpTabelleCelle.GetDataTable.Clear()
            _ImpTabelleCelleContTesto.GetDataTable.Clear()
            _ImpTabelleCelleContNum.GetDataTable.Clear()
            _ImpTabelleCelleForm.GetDataTable.Clear()
            _ImpTabelleCelleUnione.GetDataTable.Clear()
        End If

        For Each TestaTabelle As DataRow In _ImpTabelleTeste.GetDataTable.Rows
            _ImpTabelleRigheCol.WhereString = "TRC.Codice=" & TestaTabelle("Codice")
            _ImpTabelleRigheCol.GetTable(False)

            _ImpTabelleCelle.WhereString = "TC.Codice=" & TestaTabelle("Codice")
            _ImpTabelleCelle.GetTable(False)

            _ImpTabelleCelleContTesto.WhereString = "TCC.Codice=" & TestaTabelle("Codice")
            _ImpTabelleCelleContTesto.GetTable(False)

            _ImpTabelleCelleContNum.WhereString = "Codice=" & TestaTabelle("Codice")
            _ImpTabelleCelleContNum.GetTable(False)

            _ImpTabelleCelleForm.WhereString = "Codice=" & TestaTabelle("Codice")
            _ImpTabelleCelleForm.GetTable(False)

            _ImpTabelleCelleUnione.WhereString = "Codice=" & TestaTabelle("Codice")
            _ImpTabelleCelleUnione.GetCellRegion.Clear()
            _ImpTabelleCelleUnione.GetTable(False)
        Next

    End Sub

    ''' <summary>
    ''' IgnoreSchema loads rows only into tables and columns already present in expds. Data in the
    ''' file that matches no table or column created by CreaStrutTabelleBilancio is discarded.
    ''' </summary>
    Sub ImportaBilancio(ByVal NomeFileImp As String, ByVal CodicePeriodo As Integer)
        'Crea le strutture delle tabelle di importazione nella connessione locale
        CreaStrutTabelleBilancio(MyEnv.EnvConnLocal.Conn, "")

        'Legge i dati all'interno del DataSet
        expds.ReadXml(NomeFileImp, XmlReadMode.IgnoreSchema)

        'Crea i contatori necessari all'importazione dei dati
        Contatore = New AppDBBaseClass.Contatore(MyEnv.EnvConnGlobal.Conn, "Contatore")
        ' Each counter hands out new codes through GetCounterValue(1) during remapping. All four
        ' must be ready before RimappaStruttureBilancio runs.
        Contatore.GetCounter(AppDBBaseClass.Contatore.Contatori.Bilancio)

        ContatoreRettRighe = New AppDBBaseClass.Contatore(MyEnv.EnvConnGlobal.Conn, "ContatoreRettificheRighe")
        ContatoreRettRighe.GetCounter(AppDBBaseClass.Contatore.Contatori.Righe_Rettifiche)

        ContatoreTesteTabelle = New AppDBBaseClass.Contatore(MyEnv.EnvConnGlobal.Conn, "ContatoreTesteTabelle")
        ContatoreTesteTabelle.GetCounter(AppDBBaseClass.Contatore.Contatori.Tabelle_Teste)

        ContatoreDatiBilancio = New AppDBBaseClass.Contatore(MyEnv.EnvConnGlobal.Conn, "DefinizioneDati")
        ContatoreDatiBilancio.GetCounter(AppDBBaseClass.Contatore.Contatori.Definizione_Dati)

        'Cambia le sigle delle strutture e delle traduzioni nei codici corrispondenti
        RimappaStruttureBilancio(CodicePeriodo, _ImpBilanciTeste.GetDataTable.Select)

        'Salva le informazioni delle tabelle di importazione sul database
        _ImpBilanciTeste.Update()
        ' Saving starts only after every statement has been remapped. An InvalidInputDataException
        ' during remapping stops the import before any Update is reached.
        _ImpBilanciRighe.Update()

        _ImpBilanciRigheRett.Update()
        _ImpBilanciRigheForm.Update()
        _ImpBilanciRigheTrad.Update()

        _ImpRettificheTeste.Update()
        _ImpRettificheRighe.Update()

        _ImpIntercompany.Update()

        _ImpTrascodifica.Update()
        _ImpBilanciDatiBilancio.Update()
        _ImpDefinizioneDatiExt.Update()
        _ImpDatiBilancio.Update()

        _ImpTabelleTeste.Update()
        _ImpTabelleRigheCol.Update()
        _ImpTabelleCelle.Update()
        _ImpTabelleCelleContTesto.Update()
        _ImpTabelleCelleContNum.Update()
        _ImpTabelleCelleForm.Update()
        _ImpTabelleCelleUnione.Update()

    End Sub

    ''' <summary>
    ''' Both callers pass an empty CodiceAzienda, so the tables use the bare IE_ names. Every call
    ''' creates new table objects and adds their DataTables to expds.
    ''' </summary>
    Private Sub CreaStrutTabelleBilancio(ByRef Connection As AppDb.AppDbConnection, ByVal CodiceAzienda As String)
        'Crea delle tabelle di importazione per ciascuna delle
        'tabelle necessarie all'importazione dei dati del bilancio.
        _ImpBilanciTeste = New ImpExpBilanciTeste(Connection, "IE_BilanciTeste" & CodiceAzienda)
        _ImpBilanciTeste.GetTableSchema()

        _ImpBilanciRighe = New ImpExpBilanciRighe(Connection, "IE_BilanciRighe" & CodiceAzienda)
        _ImpBilanciRighe.GetTableSchema()

        _ImpBilanciRigheRett = New AppDBBaseClass.BilanciRigheRettificate(Connection, "IE_BilanciRigheRettificate" & CodiceAzienda)
        _ImpBilanciRigheRett.GetTableSchema()

        _ImpBilanciRigheForm = New AppDBBaseClass.BilanciFormule(Connection, "IE_BilanciFormule" & CodiceAzienda)
        _ImpBilanciRigheForm.GetTableSchema()

        _ImpBilanciRigheTrad = New ImpExpBilanciTraduzioni(Connection, "IE_BilanciTraduzioni" & CodiceAzienda)
        _ImpBilanciRigheTrad.GetTableSchema()

        _ImpRettificheTeste = New AppDBBaseClass.RettificheTeste(Connection, "IE_RettificheTeste" & CodiceAzienda)
        _ImpRettificheTeste.GetTableSchema()

        _ImpRettificheRighe = New ImpExpRettificheRighe(Connection, "IE_RettificheRighe" & CodiceAzienda)
        _ImpRettificheRighe.GetTableSchema()

        _ImpIntercompany = New ImpExpIntercompany(Connection, "IE_Intercompany" & CodiceAzienda)
        _ImpIntercompany.GetTableSchema()

        _ImpTrascodifica = New ImpExpTrascodifica(Connection, "IE_Trascodifica" & CodiceAzienda)
        _ImpTrascodifica.GetTableSchema()

        _ImpBilanciDatiBilancio = New AppDBBaseClass.BilanciDatiBilancio(Connection, "IE_BilanciDatiBilancio" & CodiceAzienda)
        _ImpBilanciDatiBilancio.GetTableSchema()

        _ImpDefinizioneDatiExt = New AppDBBaseClass.DefinizioneDatiExt(Connection, "IE_DefinizioneDatiExt" & CodiceAzienda)
        _ImpDefinizioneDatiExt.GetTableSchema()

        _ImpDatiBilancio = New AppDBBaseClass.DatiBilancio(Connection, "IE_DatiBilancio" & CodiceAzienda)
        _ImpDatiBilancio.GetTableSchema()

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

        _ImpTabelleCelleUnione = New AppDBBaseClass.TabelleCelleUnione(Connection, "IE_TabelleCelleUnione" & CodiceAzienda)
        _ImpTabelleCelleUnione.GetTableSchema()

        'Crea tutte le tabelle necessarie all'esportazione dei dati
        'e le aggiunge al DataSet
        expds.Tables.Add(_ImpBilanciRighe.GetDataTable)

        expds.Tables.Add(_ImpBilanciRigheRett.GetDataTable())
        expds.Tables.Add(_ImpBilanciRigheForm.GetDataTable())
        expds.Tables.Add(_ImpBilanciRigheTrad.GetDataTable)

        expds.Tables.Add(_ImpBilanciTeste.GetDataTable())

        expds.Tables.Add(_ImpRettificheTeste.GetDataTable)
        expds.Tables.Add(_ImpRettificheRighe.GetDataTable)

        expds.Tables.Add(_ImpIntercompany.GetDataTable)

        expds.Tables.Add(_ImpTrascodifica.GetDataTable)
        expds.Tables.Add(_ImpBilanciDatiBilancio.GetDataTable)
        expds.Tables.Add(_ImpDefinizioneDatiExt.GetDataTable)
        expds.Tables.Add(_ImpDatiBilancio.GetDataTable)

        expds.Tables.Add(_ImpTabelleTeste.GetDataTable)
        expds.Tables.Add(_ImpTabelleRigheCol.GetDataTable)
        expds.Tables.Add(_ImpTabelleCelle.GetDataTable)
        expds.Tables.Add(_ImpTabelleCelleContTesto.GetDataTable)
        expds.Tables.Add(_ImpTabelleCelleContNum.GetDataTable)
        expds.Tables.Add(_ImpTabelleCelleForm.GetDataTable)
        expds.Tables.Add(_ImpTabelleCelleUnione.GetDataTable)

    End Sub

    ''' <summary>
    ''' For each head, every sigla is checked and mapped first. Then the head gets a new code, and
    ''' each dependent table is found by the old code and rewritten. An unknown sigla in any
    ''' required place throws and ends the whole import.
    ''' </summary>
    Private Sub RimappaStruttureBilancio(ByVal CodicePeriodo As Integer, ByRef TesteBilancio() As DataRow)

        For Each TestaBilancio As DataRow In TesteBilancio

            'Modifica il codice della struttura con il nuovo codice, se esistente
            'altrimenti genera un'eccezione

            If CodiciStruttureTeste.Contains(TestaBilancio("SiglaStruttura")) Then
                ' A structure sigla with no local match throws. There is no default structure.
                TestaBilancio("CodStruttura") = CodiciStruttureTeste(TestaBilancio("SiglaStruttura"))
            Else
                Throw New InvalidInputDataException("'Codice Struttura'", TestaBilancio("SiglaStruttura"))
            End If

            'Modifica il codice della traduzione con il nuovo codice, se esistente
            'altrimenti genera un'eccezione

            If CodiciTraduzioni.Contains(TestaBilancio("Sigla")) Then
                TestaBilancio("CodTradDef") = CodiciTraduzioni(TestaBilancio("Sigla"))
            Else
                Throw New InvalidInputDataException("'Codice Traduzione'", TestaBilancio("Sigla"))
            End If

            'Controlla che il codice della prima divisa sia valido
            If Not CodiciDivise.Contains(TestaBilancio("CodPrimaDivisa")) Then
                ' Both currencies are required and must exist locally with the same code.
                Throw New InvalidInputDataException("'Codice Prima Divisa'", TestaBilancio("CodPrimaDivisa"))
            End If

            'Controlla che il codice della seconada divisa sia valido
            If Not CodiciDivise.Contains(TestaBilancio("CodSecondaDivisa")) Then
                Throw New InvalidInputDataException("'Codice Seconda Divisa'", TestaBilancio("CodSecondaDivisa"))
            End If

            'Inserisce il codice del periodo fornito come parametro
            TestaBilancio("Periodo") = CodicePeriodo

            Dim CodiceBilancio, CodiceVecchioBilancio As Integer
            Dim CodiceDatoBilancio As Integer
            Dim CodiceTabella, CodiceVecchiaTabella As Integer


            'Assegna un nuovo codice al bilancio e lo modifica in
            'tutte le tabelle dell'importazione
            CodiceBilancio = Contatore.GetCounterValue(1)
            ' The old code must be kept before the head is overwritten, because every SelectRow
            ' below filters on it. For example, statement 12 in the file gets counter value 345,
            ' and all rows with BilancioID=12 become 345.
            CodiceVecchioBilancio = TestaBilancio("Codice")
            TestaBilancio("Codice") = CodiceBilancio

            'Modifica il codice del bilancio delle tabelle delle righe
            For Each RigaBilancio As DataRow In _
                _ImpBilanciRighe.SelectRow("BilancioID=" & CodiceVecchioBilancio.ToString)

                'Assegna ad ogni riga bilancio il nuovo codice
                RigaBilancio("BilancioID") = CodiceBilancio

                'Modifica il nome dello stile utilizzato con il codice riferito ad esso
                If CodiciStili.Contains(RigaBilancio("Nome")) Then
                    RigaBilancio("CodStile") = CodiciStili(RigaBilancio("Nome"))
                Else
                    ' An unknown style name is not an error. The row gets style 0.
                    RigaBilancio("CodStile") = 0
                End If
            Next

            For Each RigaRett As DataRow In _
                 _ImpBilanciRigheRett.SelectRow("BilancioID=" & CodiceVecchioBilancio.ToString)

                'Assegna ad ogni riga bilancio il nuovo codice
                RigaRett("BilancioID") = CodiceBilancio
            Next

            For Each RigaForm As DataRow In _
                 _ImpBilanciRigheForm.SelectRow("BilancioID=" & CodiceVecchioBilancio.ToString)

                'Assegna ad ogni riga bilancio il nuovo codice
                RigaForm("BilancioID") = CodiceBilancio
            Next

            'Modifica il codice della riga bilancio e del bilancio per tutte le traduzioni
            'del bilancio
            For Each RigaTrad As DataRow In _ImpBilanciRigheTrad.SelectRow("BilancioID=" & CodiceVecchioBilancio.ToString)

                'Assegna il nuovo codice di bilancio
                RigaTrad("BilancioID") = CodiceBilancio

                If CodiciTraduzioni.Contains(RigaTrad("Sigla")) Then
                    RigaTrad("CodTraduzione") = CodiciTraduzioni(RigaTrad("Sigla"))
                Else
                    Throw New InvalidInputDataException("'Codice traduzione'", RigaTrad("Sigla"))
                End If
            Next

            'Modifica il codice del bilancio delle tabelle delle rettifiche
            For Each RigaBilancio As DataRow In _
                _ImpRettificheTeste.SelectRow("BilancioID=" & CodiceVecchioBilancio.ToString)

                'Assegna al bilancio il nuovo codice
                RigaBilancio("BilancioID") = CodiceBilancio
            Next

            ' Each adjustment row gets its own new Codice from ContatoreRettRighe. Adjustment
            ' heads keep their Codice and change only BilancioID.
            For Each RigaBilancio As DataRow In _
                _ImpRettificheRighe.SelectRow("BilancioID=" & CodiceVecchioBilancio.ToString)

                'Assegna al bilancio il nuovo codice
                RigaBilancio("Codice") = ContatoreRettRighe.GetCounterValue(1)
                RigaBilancio("BilancioID") = CodiceBilancio

                'Se presente, trasforma il riferimento alla sigla delle aziende da e a nella
                'chiave primaria della tabella delle aziende
                'Sigla azienda da
                If Not IsDBNull(RigaBilancio("SiglaAziendaDa")) Then
                    ' A null company sigla is allowed and leaves the code column as read from the
                    ' file. A non-null sigla with no local match throws.
                    If CodiciAziende.Contains(RigaBilancio("SiglaAziendaDa")) Then
                        RigaBilancio("CodAziendaDa") = CodiciAziende(RigaBilancio("SiglaAziendaDa"))
                    Else
                        Throw New InvalidInputDataException("'Sigla azienda Da'", RigaBilancio("SiglaAziendaDa"))
                    End If
                End If

                'Sigla azienda a
                If Not IsDBNull(RigaBilancio("SiglaAziendaA")) Then
                    If CodiciAziende.Contains(RigaBilancio("SiglaAziendaA")) Then
                        RigaBilancio("CodAziendaA") = CodiciAziende(RigaBilancio("SiglaAziendaA"))
                    Else
                        Throw New InvalidInputDataException("'Sigla azienda A'", RigaBilancio("SiglaAziendaA"))
                    End If
                End If

            Next

            'Modifica il codice del bilancio delle tabelle degli intercompany
            For Each RigaBilancio As DataRow In _ImpIntercompany.SelectRow("BilancioID=" & CodiceVecchioBilancio.ToString)
                'Assegna al bilancio il nuovo codice
                RigaBilancio("BilancioID") = CodiceBilancio

                ' Unlike adjustments, intercompany rows require both company sigle. A null sigla
                ' throws here as well.
                If Not IsDBNull(RigaBilancio("SiglaAziendaSrc")) AndAlso CodiciAziende.Contains(RigaBilancio("SiglaAziendaSrc")) Then
                    RigaBilancio("AziendaSrcID") = CodiciAziende(RigaBilancio("SiglaAziendaSrc"))
                Else
                    Throw New InvalidInputDataException("'Sigla azienda Src'", RigaBilancio("SiglaAziendaSrc"))
                End If

                If Not IsDBNull(RigaBilancio("SiglaAziendaDest")) AndAlso CodiciAziende.Contains(RigaBilancio("SiglaAziendaDest")) Then
                    RigaBilancio("AziendaDestID") = CodiciAziende(RigaBilancio("SiglaAziendaDest"))
                Else
                    Throw New InvalidInputDataException("'Sigla azienda Dest'", RigaBilancio("SiglaAziendaDest"))
                End If

                'Se presente una divisa controlla se il codice è valido
                If Not IsDBNull(RigaBilancio("DivisaID")) Then
                    If Not CodiciDivise.Contains(RigaBilancio("DivisaID")) Then
                        Throw New InvalidInputDataException("'DivisaID'", RigaBilancio("DivisaID"))
                    End If
                End If

            Next

            For Each RigaBilancio As DataRow In _
                _ImpTrascodifica.SelectRow("CodiceBilancio=" & CodiceVecchioBilancio.ToString)

                'Assegna al bilancio il nuovo codice
                RigaBilancio("CodiceBilancio") = CodiceBilancio

                'Trasforma il codice riferito da Sigla della Società alla Chiave
                If Not IsDBNull(RigaBilancio("SiglaSocietaPoste")) Then
                    ' A null company sigla is allowed. A non-null sigla with no local match
                    ' throws.
                    If CodiciAziende.Contains(RigaBilancio("SiglaSocietaPoste")) Then
                        RigaBilancio("CodSocietaPoste") = CodiciAziende(RigaBilancio("SiglaSocietaPoste"))
                    Else
                        Throw New InvalidInputDataException("'Sigla Societa Poste'", RigaBilancio("SiglaSocietaPoste"))
                    End If
                End If

            Next

            'Modifica i dati extracontabili e il collegamento con tutte le informazioni
            'relative al bilancio.

            For Each RigaBilancio As DataRow In _
                _ImpBilanciDatiBilancio.SelectRow("BilancioID=" & CodiceVecchioBilancio.ToString)

                Dim CodiceVecchioDatoBilancio As Integer

                ' Read before the overwrite below, because definitions and data rows are found
                ' through this old code.
                CodiceVecchioDatoBilancio = RigaBilancio("DatiBilancioID")

                'Genera un nuovo codice
                CodiceDatoBilancio = ContatoreDatiBilancio.GetCounterValue(1)

                'Modofica il bilancio e il codice del dato rispetttivo
                RigaBilancio("BilancioID") = CodiceBilancio
                RigaBilancio("DatiBilancioID") = CodiceDatoBilancio

                'Modifica nella tabella delle Definizione Dati Extracontabili
                'il codice
                For Each RigaDefinizione As DataRow In _
                     _ImpDefinizioneDatiExt.SelectRow("Codice=" & CodiceVecchioDatoBilancio.ToString)

                    'Modifica la riga della definizione inserendovi un nuovo codice
                    RigaDefinizione("Codice") = CodiceDatoBilancio
                    ' The imported definition is detached from any layout, sequence and source
                    ' file. It is tied to the target period and flagged "T" in Manuale.
                    RigaDefinizione("CodTracciato") = DBNull.Value
                    RigaDefinizione("Sequenza") = DBNull.Value
                    RigaDefinizione("NomeFile") = DBNull.Value
                    RigaDefinizione("Periodo") = CodicePeriodo
                    RigaDefinizione("Manuale") = "T"

                Next

                'Associa il nuovo codice definizione a tutte le righe dei dati Bilancio
                For Each RigaDatoBilancio As DataRow In _
                        _ImpDatiBilancio.SelectRow("CodDefinizione=" & CodiceVecchioDatoBilancio.ToString)

                    ' The data rows follow the definition to its new code, so they stay linked
                    ' after saving.
                    RigaDatoBilancio("CodDefinizione") = CodiceDatoBilancio

                Next
            Next

            'Modifica anche i dati delle tabelle
            For Each TabellaBilancio As DataRow In _
                _ImpTabelleTeste.SelectRow("CodEntitaColl=" & CodiceVecchioBilancio)

                'Salvo il codice della vecchia tabella da cui recuperare le sue componenti
                CodiceVecchiaTabella = TabellaBilancio("Codice")

                'Crea un nuovo codice per l'intestazione delle tabelle
                'e lo associa al bilancio
                CodiceTabella = ContatoreTesteTabelle.GetCounterValue(1)
                ' CodiceVecchiaTabella was read just above, before this overwrite. The six child
                ' tables below are matched on that old value, not on the new one.
                TabellaBilancio("Codice") = CodiceTabella
                TabellaBilancio("CodEntitaColl") = CodiceBilancio

                If CodiciTraduzioni.Contains(TabellaBilancio("Sigla")) Then
                    ' A translation sigla on a table head with no local match throws.
                    TabellaBilancio("TraduzioneDefault") = CodiciTraduzioni(TabellaBilancio("Sigla"))
                Else
                    Throw New InvalidInputDataException("'Codice traduzione tabelle'", TabellaBilancio("Sigla"))
                End If

                'Modifica i codici delle informazioni relative alla tabella del bilancio
                For Each RigaTab As DataRow In _
                    _ImpTabelleRigheCol.SelectRow("Codice=" & CodiceVecchiaTabella)

                    RigaTab("Codice") = CodiceTabella

                    If CodiciStili.Contains(RigaTab("Nome")) Then
                        ' An unknown style name on a row or column falls back to style 0.
                        RigaTab("CodStile") = CodiciStili(RigaTab("Nome"))
                    Else
                        RigaTab("CodStile") = 0
                    End If

                Next

                'Modifica la tabella disposizione delle celle
                For Each RigaTab As DataRow In _
                     _ImpTabelleCelle.SelectRow("Codice=" & CodiceVecchiaTabella)

                    RigaTab("Codice") = CodiceTabella

                    If CodiciStili.Contains(RigaTab("Nome")) Then
                        ' An unknown style name on a cell falls back to style 0.
                        RigaTab("CodStile") = CodiciStili(RigaTab("Nome"))
                    Else
                        RigaTab("CodStile") = 0
                    End If

                Next

                'Modifica il contenuto delle celle di testo
                For Each RigaTab As DataRow In _
                     _ImpTabelleCelleContTesto.SelectRow("Codice=" & CodiceVecchiaTabella)

                    RigaTab("Codice") = CodiceTabella

                    If CodiciTraduzioni.Contains(RigaTab("Sigla")) Then
                        ' Text cells require a known translation sigla. An unknown one throws.
                        RigaTab("CodTraduzione") = CodiciTraduzioni(RigaTab("Sigla"))
                    Else
                        Throw New InvalidInputDataException("'Codice traduzione tabelle'", RigaTab("Sigla"))
                    End If
                Next

                'Modifica il contenuto delle celle numeriche
                For Each RigaTab As DataRow In _
                     _ImpTabelleCelleContNum.SelectRow("Codice=" & CodiceVecchiaTabella)

                    RigaTab("Codice") = CodiceTabella

                Next

                'Modifica il contenuto delle celle formula
                For Each RigaTab As DataRow In _
                     _ImpTabelleCelleForm.SelectRow("Codice=" & CodiceVecchiaTabella)

                    RigaTab("Codice") = CodiceTabella

                Next

                'Modifica il contenuto delle celle unione
                For Each RigaTab As DataRow In _
                     _ImpTabelleCelleUnione.SelectRow("Codice=" & CodiceVecchiaTabella)

                    RigaTab("Codice") = CodiceTabella

                Next

            Next

            'Se è associato un'evento di bilancio importato, alza l'evento
            RaiseEvent BilancioImportato(TestaBilancio)

        Next

    End Sub

End Class
End Namespace
