' Copies table definitions, each a header row in TabelleTesta plus detail rows in seven tables
' keyed by the same Codice, between databases or inside the local one, and builds the XBRL rows of
' a note from the taxonomy held in the global database. The copy routines make two passes over one
' selection of header rows. The first pass draws a new code from the TesteTab_Contatore counter
' for every row and stores it in an array by row position. The second rewinds with MoveToFirst and
' copies the seven detail tables under the code at the same position, so both passes must see the
' rows in the same order. SQL is built by concatenation: taxonomy text goes through TestoSql
' before being quoted, numeric codes are inserted unquoted, and filter arguments are inserted as
' given.
Imports AppDb
Imports AppDBBaseClass

''' <summary>
''' Holds only Shared methods and no fields, so calls share no state; each method builds its own
''' commands on the connections it receives or reads from AppEnv.
''' </summary>
Public Class ObjCopy

    ''' <summary>
    ''' Deletes the detail rows of one table definition, whose Codice is TabellaID, from the seven
    ''' detail tables through Conn, one DELETE per table in array order. TabelleTesta is not
    ''' touched, so the header row stays. No transaction is opened here, so if a later DELETE fails
    ''' the earlier ones have already run.
    ''' </summary>
    Public Shared Sub CancellaTabellaInfo(ByRef Conn As AppDb.AppDbConnection, ByVal TabellaID As Integer)
        Dim Cmd As AppDb.AppDbCommand
        Dim TableName As String
        Dim TableArray() As String
        ' The same seven detail tables, in the same order, that the copy routines below use.
        Dim TableArrayDef() As String = {"TabelleRigheCol", _
                                   "TabelleCelleUnione", _
                                   "TabelleCelleForm", _
                                   "TabelleCelleContTesto", _
                                   "TabelleCelleContNum", _
                                   "TabelleCelle", _
                                   "TabelleCelleEtichette"}

        'Cancella tabella dalle tabelle Info
        Cmd = New AppDb.AppDbCommand(Conn.ProviderType)
        Cmd.Connection = Conn

        TableArray = TableArrayDef
        For Each TableName In TableArray
            ' TabellaID is an Integer, so only digits and a possible minus sign reach the SQL; a
            ' code with no rows deletes nothing in that table.
            Cmd.CommandText = "DELETE FROM " & TableName & " Where Codice = " & TabellaID.ToString
            Cmd.ExecuteNonQuery()
        Next

    End Sub

    ''' <summary>
    ''' Copies rows of tableName from database dbName into the same-named table of Conn's current
    ''' database with one INSERT ... SELECT. Both names are written as three-part [db].dbo.table
    ''' names, so both databases must be reachable from Conn's server.
    ''' </summary>
    Private Shared Sub CopiaSTabellaInfoCmd(ByRef Conn As AppDb.AppDbConnection, ByRef dbName As String, ByRef tableName As String, ByVal fieldsNameList As String, ByVal whereString As String)

        Dim cmdString As String
        Dim cmd As AppDb.AppDbCommand

        ' The INSERT names no target columns, so the SELECT list must match the destination
        ' table's column order and count exactly. Callers put Codice first and then the field
        ' list, so the destination columns must be Codice followed by those fields in that order.
        cmdString = "INSERT INTO [" & Conn.Database & "].dbo." & tableName & " "
        cmdString &= "SELECT " & fieldsNameList & " "
        cmdString &= "FROM [" & dbName & "].dbo." & tableName & " "
        ' whereString is used verbatim as the whole WHERE condition and fieldsNameList verbatim as
        ' the SELECT list; an empty whereString leaves a bare WHERE and the statement fails.
        cmdString &= "WHERE " & whereString

        cmd = New AppDb.AppDbCommand(Conn.ProviderType)
        cmd.Connection = Conn
        cmd.CommandText = cmdString
        cmd.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Copies one definition's detail rows from the source database to the destination database and
    ''' renumbers them: rows selected by Codice = FiltroCodiceTab are written with Codice =
    ''' CodiceTab. Only the seven detail tables are copied, not the TabelleTesta header.
    ''' SorgenteConn supplies only its Database name, and every command runs on DestinazioneConn.
    ''' </summary>
    Public Shared Sub CopiaTabellaInfo(ByRef SorgenteConn As AppDb.AppDbConnection, ByRef DestinazioneConn As AppDb.AppDbConnection, _
                                       ByVal CodiceTab As Integer, ByVal FiltroCodiceTab As Integer)
        Dim i As Integer
        Dim tableName As String
        Dim fieldsNameList() As String
        Dim tableArray() As String

        Dim tableArrayDef() As String = {"TabelleRigheCol", _
                                         "TabelleCelleUnione", _
                                         "TabelleCelleForm", _
                                         "TabelleCelleContTesto", _
                                         "TabelleCelleContNum", _
                                         "TabelleCelle", _
                                         "TabelleCelleEtichette"}

        tableArray = tableArrayDef

        ' Entry i holds the columns copied for tableArray(i), without Codice, which is always
        ' supplied as the new code. The two arrays must keep the same length and order.
        Dim fieldsNameListDef() As String = {"Tipo,Posizione,CodStile,Dimensione,NumeroDecimali,Sezione,TipoVisibilita,TipoContenuto,IndiceOrdinamento,AppCambioRidDec,Bordo,Allineamento", _
                                             "PosRiga,PosCol,Larghezza,Lunghezza", _
                                             "PosRiga,PosCol,TipoFormula,Formula", _
                                             "PosRiga,PosCol,CodTraduzione,Contenuto", _
                                             "PosRiga,PosCol,Valore1,Valore2", _
                                             "PosRiga,PosCol,TipoContenuto,CodStile,NumeroDecimali,AppCambioRidDec,Bordo,Allineamento", _
                                             "PosRiga,PosCol,Etichetta"}

        fieldsNameList = fieldsNameListDef

        i = 0

        'Copia le tabelle INFO
        For Each tableName In tableArray
            ' Example: CodiceTab 500 and FiltroCodiceTab 12 give, for the third table, INSERT INTO
            ' [dest].dbo.TabelleCelleForm SELECT 500 AS Codice,PosRiga,PosCol,TipoFormula,Formula
            ' FROM [src].dbo.TabelleCelleForm WHERE Codice = 12, so every copied row gets the
            ' constant 500.
            CopiaSTabellaInfoCmd(DestinazioneConn, SorgenteConn.Database, tableName, _
                                      CodiceTab.ToString & " AS Codice," & fieldsNameList(i), _
                                      "Codice = " & FiltroCodiceTab)

            i += 1
        Next

    End Sub

    ''' <summary>
    ''' Same copy, but with caller-supplied tables and field lists. NomiCampi(i) belongs to
    ''' NomiTabelle(i), so NomiCampi needs at least as many entries as NomiTabelle, or indexing
    ''' raises IndexOutOfRangeException. Filtro is the whole WHERE condition and is applied
    ''' unchanged to every table, so it may only use columns that all of them share.
    ''' </summary>
    Public Shared Sub CopiaTabellaInfo(ByRef SorgenteConn As AppDb.AppDbConnection, ByRef DestinazioneConn As AppDb.AppDbConnection, _
                                       ByVal NomiTabelle() As String, ByVal NomiCampi() As String, _
                                       ByVal Filtro As String, ByVal NuovoCodiceTabella As Integer)
        Dim i As Integer = 0
        Dim nomeTabella As String

        'Copia le tabelle Info
        For Each nomeTabella In NomiTabelle
            ' The new code is prepended as a literal aliased Codice, so each destination table
            ' needs Codice as its first column.
            CopiaSTabellaInfoCmd(DestinazioneConn, SorgenteConn.Database, nomeTabella, _
                                 NuovoCodiceTabella.ToString & " AS Codice," & NomiCampi(i), _
                                 Filtro)

            i += 1
        Next

    End Sub

    ' Copia delle strutture da globale a locale per le note
    '  copiando solo la testata dei capitoli e i capitoli principali;
    Public Shared Sub CopiaTabNotaSoloCapitoli(ByRef AppEnv As AppEnv, _
                                  ByRef SorgenteConn As AppDb.AppDbConnection, _
                                  ByVal NewCodiceNota As Integer, ByVal CodiceNota As Integer)
        ' Copies the chapter list of note CodiceNota from SorgenteConn into the local database's
        ' NotaCapitoli under NewCodiceNota; no table definitions are copied here. Dispose runs
        ' only on the normal path, so an exception from AppendFrom skips it.
        Dim DestinConn As New AppDb.AppDbLGTable(AppEnv.EnvConnLocal.Conn, "Destinazione")
        Dim SorgenteCapitoliConn As New AppDb.AppDbLGTable(SorgenteConn, "Sorgente")

#Region "Codice per Spostare testatine di capitoli (Informazioni di tipo 'NotaInfo' con capitolo <> 0)"
        'Impostazione tabella Capitoli Sorgente
        SorgenteCapitoliConn.FromString = "NotaCapitoli"
        ' NewCodiceNota is placed as a literal column aliased NotaID, so each chapter row is
        ' re-keyed to the new note while Capitolo and Descrizione keep their source values.
        SorgenteCapitoliConn.FieldsNameList = NewCodiceNota.ToString & " AS NotaID,Capitolo,Descrizione"
        SorgenteCapitoliConn.WhereString = "NotaID  = " & CodiceNota.ToString

        'Destinatarione
        DestinConn.FromString = "NotaCapitoli"
        ' The destination wrapper gets only a FROM. AppendFrom receives the source wrapper with
        ' its FROM, field list and WHERE already set, so those three properties must be assigned
        ' before this call.
        DestinConn.AppendFrom(SorgenteCapitoliConn)

        SorgenteCapitoliConn.Dispose()
        SorgenteCapitoliConn = Nothing

        DestinConn.Dispose()
        DestinConn = Nothing
#End Region
    End Sub

    ''' <summary>
    ''' Copies every table definition owned by CodEntitaColl with type TipoTabella from SorgenteConn
    ''' into the local database, attaching the copies to NewCodEntitaColl. It then copies the note's
    ''' chapters from CodiceNota to NewCodiceNota. Headers go through ImportFrom on the destination
    ''' wrapper followed by one Update; detail rows go through AppendFrom, once per table per
    ''' definition. A non-empty Filtro is a comma-separated list of CodInterno values to leave out,
    ''' inserted into the SQL as given.
    ''' </summary>
    Public Shared Sub CopiaTabNota(ByRef AppEnv As AppEnv, ByRef SorgenteConn As AppDb.AppDbConnection, _
                                   ByVal Filtro As String, ByVal NewCodiceNota As Integer, ByVal NewCodEntitaColl As Integer, _
                                   ByVal CodiceNota As Integer, ByVal CodEntitaColl As Integer, _
                                   ByVal TipoTabella As AppDBBaseClass.TabelleTeste.TipoTabella)
        'Codice
        Dim DestinConn As New AppDb.AppDbLGTable(AppEnv.EnvConnLocal.Conn, "Destinazione")
        Dim SorgenteTab As New AppDb.AppDbLGTable(SorgenteConn, "Sorgente")
        Dim SorgenteTabelle As AppDBBaseClass.TabelleTeste = New AppDBBaseClass.TabelleTeste(SorgenteConn, "TabelleTeste")
        ' Maps row position to new code: CodiceTabella(j) is the code given to the j-th header row
        ' in the first pass, read back for the same row in the second pass.
        Dim CodiceTabella(0) As Integer
        Dim i As Integer
        Dim k As Integer
        Dim j As Integer
        Dim Tabella As String
        Dim TabellaArray() As String
        Dim FieldsNameListArray() As String
        Dim TabelleNomiArray() As String
        Dim TabelleFieldsNameListArray() As String

        j = 0
        i = 0

        'Dichiarazione Contatore
        Dim Contatore As AppDBBaseClass.Contatore = New AppDBBaseClass.Contatore(AppEnv.EnvConnGlobal.Conn, "TesteTab_Contatore")
        ' New codes come from the counter on the global connection, although the rows are written
        ' to the local database. GetCounter runs once before the loop that calls GetCounterValue.
        Contatore.GetCounter(11)

#Region "Tabella TABELLETESTA: Codice per Copiare i filtri"
        SorgenteTab.FromString = "TabelleTesta"
        DestinConn.FromString = "TabelleTesta"

        '   Costruzione SORGENTE
        If Filtro = "" Then
            ' Without a filter, headers are chosen by owner and type only; CInt turns the enum
            ' into the number stored in Tipo.
            SorgenteTabelle.WhereString = "CodEntitaColl = " & CodEntitaColl & " AND Tipo = " & CInt(TipoTabella)
        Else
            ' With a filter, the owner and type test is bracketed and headers whose CodInterno is
            ' in the list are excluded. Filtro is spliced in unchanged, so its values must already
            ' be valid SQL literals for CodInterno.
            SorgenteTabelle.WhereString = "(CodEntitaColl = " & CodEntitaColl & " AND Tipo = " & CInt(TipoTabella) & ") AND CodInterno NOT IN (" & Filtro & ")"
        End If
        SorgenteTabelle.GetTable()
        ' ReDim takes an upper bound, so a RecordCount of 3 gives slots 0 to 3, one more than the
        ' rows. An empty selection gives one slot and neither loop runs.
        ReDim CodiceTabella(CInt(SorgenteTabelle.RecordCount))

        While Not SorgenteTabelle.NoMoreRows
            ' One counter value per header row, drawn in row order; the second pass relies on
            ' reading the rows back in that same order.
            CodiceTabella(j) = Contatore.GetCounterValue(1)

            ' The source header is re-keyed in the SELECT list with a new Codice, the new
            ' CodEntitaColl and a literal Tipo of 1, whatever TipoTabella was used to select it.
            ' CodInterno, Natura and the other columns keep their source values.
            SorgenteTab.FieldsNameList = CodiceTabella(j).ToString & " AS Codice,CodInterno," & (NewCodEntitaColl) & " AS CodEntitaColl,Descrizione," & (1) & " AS Tipo,Natura,NumRighe,NumColonne,Larghezza,Stile,RiduzioneCifre,TraduzioneDefault,CodEsterno,TracciatoID,Sequenza,TipoVisibilita,TipoBilRif,AltezzaRighe,RuotaInStampa,EtichettaMax"
            ' Each import picks the current header row by its source Codice, so one header is
            ' brought across per iteration.
            SorgenteTab.WhereString = "Codice = " & (SorgenteTabelle.Item("Codice")).ToString

            'Add recordset selezionato
            DestinConn.ImportFrom(SorgenteTab)

            ' Advancing before j += 1 keeps j equal to the index of the row that is now current,
            ' which the second pass depends on.
            SorgenteTabelle.GetNextRow()
            j += 1
        End While

        ' Salva la copia dei filtri nella tabella locale
        DestinConn.Update()

#End Region

#Region "Codice per Copiare le altre tabelle"
        'Codice tabelle
        TabellaArray = {"TabelleRigheCol", "TabelleCelleUnione", "TabelleCelleForm", _
                        "TabelleCelleContTesto", "TabelleCelleContNum", "TabelleCelle", "TabelleCelleEtichette"}
        ' Entry k of this list belongs to entry k of TabellaArray; both must stay seven long and
        ' in the same order.
        FieldsNameListArray = {"Tipo,Posizione,CodStile,Dimensione,NumeroDecimali,Sezione,TipoVisibilita,TipoContenuto,IndiceOrdinamento,AppCambioRidDec,Bordo,Allineamento", _
                               "PosRiga,PosCol,Larghezza,Lunghezza", _
                               "PosRiga,PosCol,TipoFormula,Formula", _
                               "PosRiga,PosCol,CodTraduzione,Contenuto", _
                               "PosRiga,PosCol,Valore1,Valore2", _
                               "PosRiga,PosCol,TipoContenuto,CodStile,NumeroDecimali,AppCambioRidDec,Bordo,Allineamento", _
                               "PosRiga,PosCol,Etichetta"}
        ' Reset j and rewind the same header selection so that CodiceTabella(j) again matches the
        ' current row. Without MoveToFirst the cursor would stay past the last row and no detail
        ' rows would be copied.
        j = 0
        SorgenteTabelle.MoveToFirst()

        '   Costruzione Tabelle Sorgente
        While Not SorgenteTabelle.NoMoreRows
            k = 0

            TabelleNomiArray = TabellaArray
            TabelleFieldsNameListArray = FieldsNameListArray

            For Each Tabella In TabelleNomiArray
                ' Copia le tabelle che contengono solo filtro nella destinazione
                SorgenteTab.FromString = Tabella
                ' Detail rows keep every listed column but get the new Codice; the WHERE still
                ' selects by the source Codice of the current header.
                SorgenteTab.FieldsNameList = CodiceTabella(j).ToString & " AS Codice," & TabelleFieldsNameListArray(k)
                SorgenteTab.WhereString = "Codice = " & (SorgenteTabelle.Item("Codice")).ToString

                ' One destination wrapper serves all seven tables, so its FromString is switched
                ' to the same table as SorgenteTab before each AppendFrom.
                DestinConn.FromString = Tabella
                DestinConn.AppendFrom(SorgenteTab)

                k += 1
            Next

            SorgenteTabelle.GetNextRow()
            j += 1
        End While

#End Region

        ' Copia dei capitoli
        SorgenteTab.FromString = "NotaCapitoli"
        ' Chapters are copied last and re-keyed from CodiceNota to NewCodiceNota, reusing the same
        ' source and destination wrappers with a new FROM, field list and WHERE.
        SorgenteTab.FieldsNameList = NewCodiceNota.ToString & " AS NotaID,Capitolo,Descrizione"
        SorgenteTab.WhereString = "NotaID  = " & CodiceNota.ToString

        DestinConn.FromString = "NotaCapitoli"
        DestinConn.AppendFrom(SorgenteTab)

        SorgenteTab.Dispose()
        SorgenteTab = Nothing

        DestinConn.Dispose()
        DestinConn = Nothing

    End Sub

    ''' <summary>
    ''' Local-only variant: headers are read from and written to the local database with plain
    ''' INSERT ... SELECT commands, so source rows and copies live in the same tables. The steps
    ''' match the overload above: filtered header selection, one new code per header, a second pass
    ''' over the same rows for the seven detail tables, then the chapters of CodiceNota under
    ''' NewCodiceNota. Unlike that overload, every INSERT here lists its target columns.
    ''' </summary>
    Public Shared Sub CopiaTabNota(ByRef AppEnv As AppEnv, ByVal Filtro As String, ByVal NewCodiceNota As Integer, ByVal NewCodEntitacoll As Integer, _
                                   ByVal CodiceNota As Integer, ByVal CodEntitacoll As Integer, _
                                   ByVal TipoTabella As AppDBBaseClass.TabelleTeste.TipoTabella)
        'Codice
        Dim SorgenteTabelle As AppDBBaseClass.TabelleTeste = New AppDBBaseClass.TabelleTeste(AppEnv.EnvConnLocal.Conn, "TabelleTeste")
        ' Same row-position to new-code map as in the other overload, resized once the header
        ' query has run.
        Dim CodiceTabella(0) As Integer
        Dim i As Integer
        Dim k As Integer
        Dim j As Integer
        Dim Tabella As String
        Dim TabellaArray() As String
        Dim FieldsNameListArray() As String
        Dim TabelleNomiArray() As String
        Dim TabelleFieldsNameListArray() As String
        Dim cmd As AppDb.AppDbCommand
        Dim cmdString As String

        j = 0
        i = 0

        'Dichiarazione Contatore
        Dim Contatore As AppDBBaseClass.Contatore = New AppDBBaseClass.Contatore(AppEnv.EnvConnGlobal.Conn, "TesteTab_Contatore")
        Contatore.GetCounter(11)

#Region "Tabella TABELLETESTA: Codice per Copiare i filtri"
        ' One command on the local connection is reused for every statement; CommandText is reset
        ' before each ExecuteNonQuery.
        cmd = New AppDb.AppDbCommand(AppEnv.EnvConnLocal.Conn.ProviderType)
        cmd.Connection = AppEnv.EnvConnLocal.Conn

        '   Costruzione SORGENTE
        If Filtro = "" Then
            SorgenteTabelle.WhereString = "CodEntitaColl = " & CodEntitacoll & " AND Tipo = " & CInt(TipoTabella)
        Else
            SorgenteTabelle.WhereString = "(CodEntitaColl = " & CodEntitacoll & " AND Tipo = " & CInt(TipoTabella) & ") AND CodInterno NOT IN (" & Filtro & ")"
        End If
        SorgenteTabelle.GetTable()
        ' RecordCount 3 gives indices 0 to 3, while j reaches at most 2.
        ReDim CodiceTabella(CInt(SorgenteTabelle.RecordCount))

        While Not SorgenteTabelle.NoMoreRows
            CodiceTabella(j) = Contatore.GetCounterValue(1)

            ' The column list and the SELECT list have the same twenty entries in the same order,
            ' so adding a column means adding it to both at the same position.
            cmdString = "INSERT INTO TabelleTesta (Codice,CodInterno,CodEntitaColl,Descrizione,Tipo,Natura,NumRighe,NumColonne,Larghezza,Stile,RiduzioneCifre,TraduzioneDefault,CodEsterno,TracciatoID,Sequenza,TipoVisibilita,TipoBilRif,AltezzaRighe,RuotaInStampa,EtichettaMax) SELECT "
            cmdString = cmdString & CodiceTabella(j).ToString & " AS Codice,CodInterno," _
                                         & NewCodEntitacoll & " AS CodEntitaColl,Descrizione," _
                                         & 1 & " AS Tipo,Natura,NumRighe,NumColonne,Larghezza,Stile,RiduzioneCifre,TraduzioneDefault,CodEsterno,TracciatoID,Sequenza,TipoVisibilita,TipoBilRif,AltezzaRighe,RuotaInStampa,EtichettaMax "
            ' Source and target are the same TabelleTesta, so the new header is a copy of the
            ' current row with a new Codice, the new CodEntitaColl and a Tipo of 1.
            cmdString = cmdString & "FROM TabelleTesta  WHERE Codice = " & (SorgenteTabelle.Item("Codice")).ToString

            cmd.CommandText = cmdString
            cmd.ExecuteNonQuery()

            SorgenteTabelle.GetNextRow()
            j += 1
        End While

#End Region

#Region "Codice per Copiare le altre tabelle"
        'Codice tabelle
        TabellaArray = {"TabelleRigheCol", "TabelleCelleUnione", "TabelleCelleForm", _
                        "TabelleCelleContTesto", "TabelleCelleContNum", "TabelleCelle", "TabelleCelleEtichette"}
        FieldsNameListArray = {"Tipo,Posizione,CodStile,Dimensione,NumeroDecimali,Sezione,TipoVisibilita,TipoContenuto,IndiceOrdinamento,AppCambioRidDec,Bordo,Allineamento", _
                               "PosRiga,PosCol,Larghezza,Lunghezza", _
                               "PosRiga,PosCol,TipoFormula,Formula", _
                               "PosRiga,PosCol,CodTraduzione,Contenuto", _
                               "PosRiga,PosCol,Valore1,Valore2", _
                               "PosRiga,PosCol,TipoContenuto,CodStile,NumeroDecimali,AppCambioRidDec,Bordo,Allineamento", _
                               "PosRiga,PosCol,Etichetta"}
        j = 0
        ' Rewind so the second pass visits the same headers in the same order as the first,
        ' keeping CodiceTabella(j) aligned with each one.
        SorgenteTabelle.MoveToFirst()

        '   Costruzione Tabelle Sorgente
        While Not SorgenteTabelle.NoMoreRows
            k = 0

            TabelleNomiArray = TabellaArray
            TabelleFieldsNameListArray = FieldsNameListArray

            For Each Tabella In TabelleNomiArray
                ' Copia le tabelle che contengono solo filtro nella destinazione
                cmdString = "INSERT INTO " & Tabella & " (Codice," & TabelleFieldsNameListArray(k) & ") SELECT " & CodiceTabella(j).ToString & " AS Codice," & TabelleFieldsNameListArray(k)
                ' The target column list is Codice plus the same field list used in the SELECT, so
                ' both sides agree. Rows are read from and written to the same detail table,
                ' selected by the source header's Codice.
                cmdString = cmdString & " FROM " & Tabella & " WHERE Codice = " & (SorgenteTabelle.Item("Codice")).ToString
                cmd.CommandText = cmdString
                cmd.ExecuteNonQuery()

                k += 1
            Next

            SorgenteTabelle.GetNextRow()
            j += 1
        End While

#End Region


        ' Copia dei capitoli
        cmdString = "INSERT INTO NotaCapitoli (NotaID,Capitolo,Descrizione) SELECT "
        ' The chapter copy stays inside the local NotaCapitoli: rows of CodiceNota are duplicated
        ' under NewCodiceNota with the same Capitolo and Descrizione.
        cmdString = cmdString & NewCodiceNota.ToString & " AS NotaID,Capitolo,Descrizione"
        cmdString = cmdString & " FROM NotaCapitoli WHERE NotaID  = " & CodiceNota.ToString

        cmd.CommandText = cmdString
        cmd.ExecuteNonQuery()


    End Sub

    ''' <summary>
    ''' Copies into the local database with no extra header filter, by passing the local connection
    ''' and an empty FiltroTeste to the full overload.
    ''' </summary>
    Public Shared Sub CopiaTab(ByRef AppEnv As AppEnv, ByRef SorgenteConn As AppDb.AppDbConnection, _
                   ByVal NewCodEntitaColl As Integer, ByVal CodEntitaColl As Integer, _
                   ByVal NewTipoTabella As AppDBBaseClass.TabelleTeste.TipoTabella, ByVal TipoTabella As AppDBBaseClass.TabelleTeste.TipoTabella, _
                    ByVal NewNaturaTabella As AppDBBaseClass.TabelleTeste.NaturaTabella)

        CopiaTab(AppEnv, SorgenteConn, AppEnv.EnvConnLocal.Conn, NewCodEntitaColl, CodEntitaColl, NewTipoTabella, TipoTabella, NewNaturaTabella, "")

    End Sub


    ''' <summary>
    ''' Copies every table definition owned by CodEntitaColl with type TipoTabella from SorgenteConn
    ''' into DestinazioneConn. Each copy gets a new code, NewCodEntitaColl as owner, NewTipoTabella
    ''' as Tipo and NewNaturaTabella as Natura. A non-empty FiltroTeste is ANDed onto the header
    ''' selection as a raw condition. Headers go through ImportFrom and then one Update, and detail
    ''' rows through AppendFrom, in the same two-pass shape as CopiaTabNota. Chapters are not copied
    ''' here.
    ''' </summary>
    Public Shared Sub CopiaTab(ByRef AppEnv As AppEnv, ByRef SorgenteConn As AppDb.AppDbConnection, ByRef DestinazioneConn As AppDb.AppDbConnection, _
                ByVal NewCodEntitaColl As Integer, ByVal CodEntitaColl As Integer, _
                ByVal NewTipoTabella As AppDBBaseClass.TabelleTeste.TipoTabella, ByVal TipoTabella As AppDBBaseClass.TabelleTeste.TipoTabella, _
                 ByVal NewNaturaTabella As AppDBBaseClass.TabelleTeste.NaturaTabella, ByVal FiltroTeste As String)

        Dim DestinConn As New AppDb.AppDbLGTable(DestinazioneConn, "Destinazione")
        Dim SorgenteTab As New AppDb.AppDbTable(SorgenteConn, "Sorgente")
        Dim SorgenteTabelle As AppDBBaseClass.TabelleTeste = New AppDBBaseClass.TabelleTeste(SorgenteConn, "TabelleTeste")
        Dim CodiceTabella(0) As Integer
        Dim i As Integer
        Dim k As Integer
        Dim j As Integer
        Dim Tabella As String
        Dim TabellaArray() As String
        Dim FieldsNameListArray() As String
        Dim TabelleNomiArray() As String
        Dim TabelleFieldsNameListArray() As String
        ' Stays 0 unless NewTipoTabella is 4 or 5; 0 means each header's own TipoBilRif is carried
        ' over.
        Dim TipoBilRif As Integer

        j = 0
        i = 0
        k = 0

        'Dichiarazione Contatore
        Dim Contatore As AppDBBaseClass.Contatore = New AppDBBaseClass.Contatore(AppEnv.EnvConnGlobal.Conn, "TesteTab_Contatore")
        Contatore.GetCounter(11)

        ' NewTipoTabella 4 sets TipoBilRif to 1 and 5 sets it to 2; any other type leaves it at 0.
        ' Example: copying into type 5 writes 2 into the TipoBilRif of every copied header.
        If NewTipoTabella = 4 Then
            TipoBilRif = 1
        ElseIf NewTipoTabella = 5 Then
            TipoBilRif = 2
        End If

#Region "Tabella TABELLETESTA: Codice per Copiare i filtri"
        SorgenteTab.FromString = "TabelleTesta"
        DestinConn.FromString = "TabelleTesta"
        DestinConn.WhereString = "Codice = -1"

        '   Costruzione SORGENTE
        If FiltroTeste <> "" Then
            ' FiltroTeste follows AND without brackets, so a filter containing OR must bracket
            ' itself, or it loosens the owner and type test.
            SorgenteTabelle.WhereString = "CodEntitaColl = " & CodEntitaColl & " AND Tipo = " & CInt(TipoTabella) & " AND " & FiltroTeste
        Else
            SorgenteTabelle.WhereString = "CodEntitaColl = " & CodEntitaColl & " AND Tipo = " & CInt(TipoTabella)
        End If
        SorgenteTabelle.GetTable()
        ' One slot more than the header count, because ReDim takes the upper bound.
        ReDim CodiceTabella(CInt(SorgenteTabelle.RecordCount))

        While Not SorgenteTabelle.NoMoreRows
            CodiceTabella(j) = Contatore.GetCounterValue(1)

            ' The two SELECT lists differ only in TipoBilRif: the source column when no override
            ' applies, or the literal 1 or 2 otherwise.
            If TipoBilRif = 0 Then
                SorgenteTab.FieldsNameList = CodiceTabella(j).ToString & " AS Codice,CodInterno," & NewCodEntitaColl & " AS CodEntitaColl,Descrizione," & NewTipoTabella & " AS Tipo," & NewNaturaTabella & " AS Natura,NumRighe,NumColonne,Larghezza,Stile,RiduzioneCifre,TraduzioneDefault,CodEsterno,TracciatoID,Sequenza,TipoVisibilita,TipoBilRif,AltezzaRighe,RuotaInStampa,EtichettaMax"
            Else
                SorgenteTab.FieldsNameList = CodiceTabella(j).ToString & " AS Codice,CodInterno," & NewCodEntitaColl & " AS CodEntitaColl,Descrizione," & NewTipoTabella & " AS Tipo," & NewNaturaTabella & " AS Natura,NumRighe,NumColonne,Larghezza,Stile,RiduzioneCifre,TraduzioneDefault,CodEsterno,TracciatoID,Sequenza,TipoVisibilita," & TipoBilRif.ToString & " AS TipoBilRif,AltezzaRighe,RuotaInStampa,EtichettaMax"
            End If
            SorgenteTab.WhereString = "Codice = " & (SorgenteTabelle.Item("Codice")).ToString

            'Add recordset selezionato
            DestinConn.ImportFrom(SorgenteTab)

            SorgenteTabelle.GetNextRow()
            j += 1
        End While

        ' Salva la copia dei filtri nella tabella locale
        DestinConn.Update()

#End Region

#Region "Codice per Copiare le altre tabelle"
        'Codice tabelle
        TabellaArray = {"TabelleRigheCol", "TabelleCelleUnione", "TabelleCelleForm", _
                        "TabelleCelleContTesto", "TabelleCelleContNum", "TabelleCelle", "TabelleCelleEtichette"}
        FieldsNameListArray = {"Tipo,Posizione,CodStile,Dimensione,NumeroDecimali,Sezione,TipoVisibilita,TipoContenuto,IndiceOrdinamento,AppCambioRidDec,Bordo,Allineamento", _
                               "PosRiga,PosCol,Larghezza,Lunghezza", _
                               "PosRiga,PosCol,TipoFormula,Formula", _
                               "PosRiga,PosCol,CodTraduzione,Contenuto", _
                               "PosRiga,PosCol,Valore1,Valore2", _
                               "PosRiga,PosCol,TipoContenuto,CodStile,NumeroDecimali,AppCambioRidDec,Bordo,Allineamento", _
                               "PosRiga,PosCol,Etichetta"}
        j = 0
        ' The first loop left the selection past its last row, so it is rewound; the second pass
        ' needs the same rows in the same order to pair each one with CodiceTabella(j).
        SorgenteTabelle.MoveToFirst()

        '   Costruzione Tabelle Sorgente
        While Not SorgenteTabelle.NoMoreRows
            k = 0

            TabelleNomiArray = TabellaArray
            TabelleFieldsNameListArray = FieldsNameListArray

            For Each Tabella In TabelleNomiArray
                ' Copia le tabelle che contengono solo filtro nella destinazione
                SorgenteTab.FromString = Tabella
                ' Every detail row of the current header is copied under its new code, with the
                ' other columns taken from the field list at the same index k.
                SorgenteTab.FieldsNameList = CodiceTabella(j).ToString & " AS Codice," & TabelleFieldsNameListArray(k)
                SorgenteTab.WhereString = "Codice = " & (SorgenteTabelle.Item("Codice")).ToString
                DestinConn.FromString = Tabella
                DestinConn.AppendFrom(SorgenteTab)

                k += 1
            Next

            SorgenteTabelle.GetNextRow()
            j += 1
        End While

#End Region

        SorgenteTab.Dispose()
        SorgenteTab = Nothing

        DestinConn.Dispose()
        DestinConn = Nothing

    End Sub


    ''' <summary>
    ''' Copies the headers chosen by an arbitrary Filtro from SorgenteConn's database into the local
    ''' database, then their seven detail tables. It uses the same counter, the same TipoBilRif rule
    ''' and the same two-pass shape as CopiaTab. Filtro is the whole WHERE of the header selection,
    ''' so owner and type are not restricted unless the filter says so.
    ''' </summary>
    Public Shared Sub CopiaTabelle(ByRef AppEnv As AppEnv, ByRef SorgenteConn As AppDb.AppDbConnection, _
             ByVal Filtro As String, ByVal NewCodEntitacoll As Integer, _
                ByVal NewTipoTabella As AppDBBaseClass.TabelleTeste.TipoTabella, ByVal NewNaturaTabella As AppDBBaseClass.TabelleTeste.NaturaTabella)

        'Codice
        Dim SorgenteTabelle As AppDBBaseClass.TabelleTeste = New AppDBBaseClass.TabelleTeste(SorgenteConn, "TabelleTeste")
        Dim CodiceTabella(0) As Integer
        Dim i As Integer
        Dim k As Integer
        Dim j As Integer
        Dim Tabella As String
        Dim TabellaArray() As String
        Dim FieldsNameListArray() As String
        Dim TabelleNomiArray() As String
        Dim TabelleFieldsNameListArray() As String
        Dim TipoBilRif As Integer
        Dim cmd As AppDb.AppDbCommand
        Dim cmdString As String

        j = 0
        i = 0
        k = 0

        'Dichiarazione Contatore
        Dim Contatore As AppDBBaseClass.Contatore = New AppDBBaseClass.Contatore(AppEnv.EnvConnGlobal.Conn, "TesteTab_Contatore")
        Contatore.GetCounter(11)

        ' Same mapping as CopiaTab: type 4 gives TipoBilRif 1, type 5 gives 2, and anything else
        ' keeps the source value.
        If NewTipoTabella = 4 Then
            TipoBilRif = 1
        ElseIf NewTipoTabella = 5 Then
            TipoBilRif = 2
        End If

#Region "Tabella TABELLETESTA: Codice per Copiare i filtri"

        ' Every insert runs on the local connection and reads the source through
        ' [SorgenteConn.Database].dbo names, so both databases must be reachable from the local
        ' connection's server.
        cmd = New AppDb.AppDbCommand(AppEnv.EnvConnLocal.Conn.ProviderType)
        cmd.Connection = AppEnv.EnvConnLocal.Conn

        '   Costruzione SORGENTE
        SorgenteTabelle.WhereString = Filtro
        SorgenteTabelle.GetTable()
        ReDim CodiceTabella(CInt(SorgenteTabelle.RecordCount))

        While Not SorgenteTabelle.NoMoreRows
            CodiceTabella(j) = Contatore.GetCounterValue(1)

            ' The branches differ only in TipoBilRif, which is either taken from the source row or
            ' forced to the computed value.
            If TipoBilRif = 0 Then
                cmdString = "INSERT INTO TabelleTesta (Codice,CodInterno,CodEntitaColl,Descrizione,Tipo,Natura,NumRighe,NumColonne,Larghezza,Stile,RiduzioneCifre,TraduzioneDefault,CodEsterno,TracciatoID,Sequenza,TipoVisibilita,TipoBilRif,AltezzaRighe,RuotaInStampa,EtichettaMax) SELECT "
                cmdString = cmdString & CodiceTabella(j).ToString & " AS Codice,CodInterno," _
                                             & NewCodEntitacoll & " AS CodEntitaColl,Descrizione," _
                                             & NewTipoTabella & " AS Tipo," & NewNaturaTabella & " AS Natura,NumRighe,NumColonne,Larghezza,Stile,RiduzioneCifre,TraduzioneDefault,CodEsterno,TracciatoID,Sequenza,TipoVisibilita,TipoBilRif,AltezzaRighe,RuotaInStampa,EtichettaMax "
                ' The source header is read through a three-part name on the local connection, not
                ' through SorgenteConn. SorgenteConn only serves the header selection and supplies
                ' its database name.
                cmdString = cmdString & "FROM [" & SorgenteConn.Database & "].dbo.TabelleTesta WHERE Codice = " & (SorgenteTabelle.Item("Codice")).ToString
            Else
                cmdString = "INSERT INTO TabelleTesta (Codice,CodInterno,CodEntitaColl,Descrizione,Tipo,Natura,NumRighe,NumColonne,Larghezza,Stile,RiduzioneCifre,TraduzioneDefault,CodEsterno,TracciatoID,Sequenza,TipoVisibilita,TipoBilRif,AltezzaRighe,RuotaInStampa,EtichettaMax) SELECT "
                cmdString = cmdString & CodiceTabella(j).ToString & " AS Codice,CodInterno," _
                                             & NewCodEntitacoll & " AS CodEntitaColl,Descrizione," _
                                             & NewTipoTabella & " AS Tipo," & NewNaturaTabella & " AS Natura,NumRighe,NumColonne,Larghezza,Stile,RiduzioneCifre,TraduzioneDefault,CodEsterno,TracciatoID,Sequenza,TipoVisibilita," & TipoBilRif.ToString & " AS TipoBilRif,AltezzaRighe,RuotaInStampa,EtichettaMax "
                cmdString = cmdString & "FROM [" & SorgenteConn.Database & "].dbo.TabelleTesta WHERE Codice = " & (SorgenteTabelle.Item("Codice")).ToString
            End If

            cmd.CommandText = cmdString
            cmd.ExecuteNonQuery()

            SorgenteTabelle.GetNextRow()
            j += 1
        End While

#End Region

#Region "Codice per Copiare le altre tabelle"
        'Codice tabelle
        TabellaArray = {"TabelleRigheCol", "TabelleCelleUnione", "TabelleCelleForm", _
                        "TabelleCelleContTesto", "TabelleCelleContNum", "TabelleCelle", "TabelleCelleEtichette"}
        FieldsNameListArray = {"Tipo,Posizione,CodStile,Dimensione,NumeroDecimali,Sezione,TipoVisibilita,TipoContenuto,IndiceOrdinamento,AppCambioRidDec,Bordo,Allineamento", _
                               "PosRiga,PosCol,Larghezza,Lunghezza", _
                               "PosRiga,PosCol,TipoFormula,Formula", _
                               "PosRiga,PosCol,CodTraduzione,Contenuto", _
                               "PosRiga,PosCol,Valore1,Valore2", _
                               "PosRiga,PosCol,TipoContenuto,CodStile,NumeroDecimali,AppCambioRidDec,Bordo,Allineamento", _
                               "PosRiga,PosCol,Etichetta"}
        j = 0
        ' Rewind for the detail pass so CodiceTabella(j) matches the current header again.
        SorgenteTabelle.MoveToFirst()

        '   Costruzione Tabelle Sorgente
        While Not SorgenteTabelle.NoMoreRows
            k = 0

            TabelleNomiArray = TabellaArray
            TabelleFieldsNameListArray = FieldsNameListArray

            For Each Tabella In TabelleNomiArray
                ' Copia le tabelle che contengono solo filtro nella destinazione
                cmdString = "INSERT INTO " & Tabella & " (Codice," & TabelleFieldsNameListArray(k) & ") SELECT " & CodiceTabella(j).ToString & " AS Codice," & TabelleFieldsNameListArray(k)
                ' Detail rows are read from the source database's table of the same name and
                ' inserted locally under the new code.
                cmdString = cmdString & " FROM [" & SorgenteConn.Database & "].dbo." & Tabella & " WHERE Codice = " & (SorgenteTabelle.Item("Codice")).ToString
                cmd.CommandText = cmdString
                cmd.ExecuteNonQuery()

                k += 1
            Next

            SorgenteTabelle.GetNextRow()
            j += 1
        End While
#End Region

    End Sub

    ''' <summary>
    ''' Fills XBRLNotaRighe for note NotaID from taxonomy CodiceTassonomia, reading taxonomy rows
    ''' and table headers from the global database and writing into the local one. A first insert
    ''' copies every taxonomy row not of a column or cell type into column 0. Three passes then add
    ''' columns and their cells: for 'Prospetto' rows with no TipoProspetto, for rows whose
    ''' TipoProspetto is 'TLine', and for rows whose TipoProspetto is 'TPeriod'. Every insert joins
    ''' the taxonomy row to TabelleTassonomieNI and TabelleTesta to fill LinkTabella.
    ''' </summary>
    Public Shared Sub CopiaNotaXBRL_DaStrutture(ByRef AppEnv As AppEnv, ByVal CodiceTassonomia As Integer, _
                                                ByVal NotaID As Integer)

        Dim cmdString As String
        Dim cmd As AppDb.AppDbCommand

        Dim TassonomieEleRighe As XBRLTassonomieRigheNI
        Dim TassonomieColonneRighe As XBRLTassonomieRigheNI
        Dim TassonomieColonneTieniPerLink As XBRLTassonomieRigheNI
        Dim TassonomieTieniPerLink As XBRLTassonomieRigheNI
        Dim TassonomieTassonomie As XBRLTassonomieRigheNI
        Dim i As Integer

        ' Recupero delle entita della tassonomia
        cmdString = "INSERT INTO XBRLNotaRighe "
        ' The INSERT has no column list, so these fifteen SELECT expressions must follow the
        ' column order of XBRLNotaRighe; every later insert in this method repeats the same
        ' fifteen in the same order. DISTINCT removes identical result rows produced by the joins.
        cmdString = cmdString & "SELECT DISTINCT " & NotaID.ToString & " AS NotaID, XBRLTassonomieRigheNI.Codice AS CodTassonomia, XBRLTassonomieRigheNI.ID, XBRLTassonomieRigheNI.TassonomiaID, 0 AS Colonna, "
        cmdString = cmdString & "XBRLTassonomieRigheNI.Sezione, XBRLTassonomieRigheNI.Tipo AS TipoTassonomia, XBRLTassonomieRigheNI.Link, NULL AS Contenuto, TabelleTesta.CodInterno AS LinkTabella, XBRLTassonomieRigheNI.TipoProspetto, "
        cmdString = cmdString & "NULL AS UsaValoriManuali, 0 AS TipoValore, XBRLTassonomieRigheNI.TipoPeriodo, XBRLTassonomieRigheNI.PeriodoRiferimento "
        cmdString = cmdString & "FROM [" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.TabelleTesta INNER JOIN "
        ' The RIGHT OUTER JOIN keeps every taxonomy row even when no table is linked to it through
        ' TabelleTassonomieNI; in that case LinkTabella is NULL.
        cmdString = cmdString & "[" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.TabelleTassonomieNI ON TabelleTesta.Codice = TabelleTassonomieNI.Codice RIGHT OUTER JOIN "
        cmdString = cmdString & "[" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.XBRLTassonomieRigheNI ON TabelleTassonomieNI.CodTassonomia = XBRLTassonomieRigheNI.Codice AND "
        cmdString = cmdString & "TabelleTassonomieNI.ID = XBRLTassonomieRigheNI.ID AND TabelleTassonomieNI.TassonomiaID = XBRLTassonomieRigheNI.TassonomiaID "
        ' Column and cell types are left out here because the passes below insert them with real
        ' column numbers; Colonna 0 marks the rows from this step.
        cmdString = cmdString & "WHERE XBRLTassonomieRigheNI.Codice = " & CodiceTassonomia.ToString & " AND NOT XBRLTassonomieRigheNI.Tipo IN ('Colonna', 'Colonna-Line', 'Cella-Line', 'Cella-Etichetta', 'Cella')"

        cmd = New AppDb.AppDbCommand(AppEnv.EnvConnLocal.Conn.ProviderType)
        cmd.Connection = AppEnv.EnvConnLocal.Conn
        cmd.CommandText = cmdString
        cmd.ExecuteNonQuery()

        ' A second command on the local connection, used only for the DELETE statements below.
        Dim CmdConn As New AppDb.AppDbCommand(AppEnv.EnvConnLocal.Conn.ProviderType)

        CmdConn.Connection = AppEnv.EnvConnLocal.Conn

        ' Five readers over the same global taxonomy table. The inner readers are re-queried with
        ' a new WhereString on every outer iteration, so each nesting level needs its own reader
        ' to keep the outer loop's current row.
        TassonomieTieniPerLink = New XBRLTassonomieRigheNI(AppEnv.EnvConnGlobal.Conn, "XBRLTassonomieRigheNI")
        TassonomieColonneRighe = New XBRLTassonomieRigheNI(AppEnv.EnvConnGlobal.Conn, "XBRLTassonomieRigheNI")
        TassonomieEleRighe = New XBRLTassonomieRigheNI(AppEnv.EnvConnGlobal.Conn, "XBRLTassonomieRigheNI")
        TassonomieColonneTieniPerLink = New XBRLTassonomieRigheNI(AppEnv.EnvConnGlobal.Conn, "XBRLTassonomieRigheNI")
        TassonomieTassonomie = New XBRLTassonomieRigheNI(AppEnv.EnvConnGlobal.Conn, "XBRLTassonomieRigheNI")

        'Dichiara gradatamente tutte le strutture aggiuntive tipo Prospetto=TWithDim
        TassonomieTieniPerLink.WhereString = "Codice = " & CodiceTassonomia.ToString & " AND Tipo = 'Prospetto' AND (TipoProspetto Is Null OR TipoProspetto = '')"
        ' First pass: 'Prospetto' rows whose TipoProspetto is NULL or empty.
        TassonomieTieniPerLink.GetTable()
        While Not TassonomieTieniPerLink.NoMoreRows

            ' Declared with an initializer inside the loop body, so it restarts at 1 for every
            ' prospetto; column numbers are local to one prospetto.
            Dim NColonna As Integer = 1

            'Aggiunge e posiziona le colonne
            TassonomieColonneRighe.WhereString = "Codice = " & CodiceTassonomia.ToString & " AND Tipo IN (" & "'Colonna', " & "'Gruppo-Colonne') AND Link = '" & TestoSql(TassonomieTieniPerLink.Item("TassonomiaID")) & "'"
            ' The columns of this prospetto are the 'Colonna' and 'Gruppo-Colonne' rows whose Link
            ' is the prospetto's TassonomiaID, numbered in the order the reader returns them.
            TassonomieColonneRighe.GetTable()
            While Not TassonomieColonneRighe.NoMoreRows

                'Copia l'asse e assegna i valori manuali se nell'asse stesso con le righe appropriate
                If TassonomieColonneRighe.Item("Tipo") = "Gruppo-Colonne" Then

                    'Seleziona i membri dell'asse selezionato e li aggiunge come colonne
                    TassonomieColonneTieniPerLink.WhereString = "Codice = " & CodiceTassonomia.ToString & " AND Link = '" & TestoSql(TassonomieColonneRighe.Item("TassonomiaID")) & "'"
                    ' A group contributes one column per member; its members are the rows whose
                    ' Link is the group's TassonomiaID. Example: if the rows come back as column
                    ' C1, group G with members M1 and M2, then column C2, the numbers are C1 1, M1
                    ' 2, M2 3 and C2 4.
                    TassonomieColonneTieniPerLink.GetTable()
                    While Not TassonomieColonneTieniPerLink.NoMoreRows

                        cmdString = "INSERT INTO XBRLNotaRighe "
                        cmdString = cmdString & "SELECT " & NotaID.ToString & " AS NotaID, XBRLTassonomieRigheNI.Codice AS CodTassonomia, XBRLTassonomieRigheNI.ID, XBRLTassonomieRigheNI.TassonomiaID, "
                        cmdString = cmdString & NColonna.ToString & " AS Colonna, "
                        ' The member row is written with Link replaced by the group's own Link, so
                        ' it hangs from the prospetto like a plain column instead of from the
                        ' group.
                        cmdString = cmdString & "XBRLTassonomieRigheNI.Sezione, XBRLTassonomieRigheNI.Tipo AS TipoTassonomia, '" & TestoSql(TassonomieColonneRighe.Item("Link")) & "' AS Link, NULL AS Contenuto, TabelleTesta.CodInterno AS LinkTabella, XBRLTassonomieRigheNI.TipoProspetto, "
                        cmdString = cmdString & "NULL AS UsaValoriManuali, 0 AS TipoValore, XBRLTassonomieRigheNI.TipoPeriodo, XBRLTassonomieRigheNI.PeriodoRiferimento "
                        cmdString = cmdString & "FROM [" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.TabelleTesta INNER JOIN "
                        cmdString = cmdString & "[" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.TabelleTassonomieNI ON TabelleTesta.Codice = TabelleTassonomieNI.Codice RIGHT OUTER JOIN "
                        cmdString = cmdString & "[" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.XBRLTassonomieRigheNI ON TabelleTassonomieNI.CodTassonomia = XBRLTassonomieRigheNI.Codice AND "
                        cmdString = cmdString & "TabelleTassonomieNI.ID = XBRLTassonomieRigheNI.ID AND TabelleTassonomieNI.TassonomiaID = XBRLTassonomieRigheNI.TassonomiaID "
                        cmdString = cmdString & "WHERE XBRLTassonomieRigheNI.Codice = " & CodiceTassonomia.ToString & " And XBRLTassonomieRigheNI.TassonomiaID = '" & TestoSql(TassonomieColonneTieniPerLink.Item("TassonomiaID")) & "'"

                        cmd.CommandText = cmdString
                        cmd.ExecuteNonQuery()

                        ' Inserisce anche la cella (self nell'asse); previene il caso in cui l'asse è senza celle
                        '(Devono rimanere solo quelli che agganciano l'asse stesso)
                        cmdString = "INSERT INTO XBRLNotaRighe "
                        cmdString = cmdString & "SELECT " & NotaID.ToString & " AS NotaID, XBRLTassonomieRigheNI.Codice AS CodTassonomia, XBRLTassonomieRigheNI.ID, XBRLTassonomieRigheNI.TassonomiaID, "
                        cmdString = cmdString & NColonna.ToString & " AS Colonna, "
                        cmdString = cmdString & "XBRLTassonomieRigheNI.Sezione, XBRLTassonomieRigheNI.Tipo AS TipoTassonomia, XBRLTassonomieRigheNI.Link, NULL AS Contenuto, TabelleTesta.CodInterno AS LinkTabella, XBRLTassonomieRigheNI.TipoProspetto, "
                        cmdString = cmdString & "NULL AS UsaValoriManuali, 0 AS TipoValore, XBRLTassonomieRigheNI.TipoPeriodo, XBRLTassonomieRigheNI.PeriodoRiferimento "
                        cmdString = cmdString & "FROM [" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.TabelleTesta INNER JOIN "
                        cmdString = cmdString & "[" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.TabelleTassonomieNI ON TabelleTesta.Codice = TabelleTassonomieNI.Codice RIGHT OUTER JOIN "
                        cmdString = cmdString & "[" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.XBRLTassonomieRigheNI ON TabelleTassonomieNI.CodTassonomia = XBRLTassonomieRigheNI.Codice AND "
                        cmdString = cmdString & "TabelleTassonomieNI.ID = XBRLTassonomieRigheNI.ID AND TabelleTassonomieNI.TassonomiaID = XBRLTassonomieRigheNI.TassonomiaID "
                        ' The cells of the member are the rows whose Link is the member's
                        ' TassonomiaID; they keep their own Link and take the member's column
                        ' number.
                        cmdString = cmdString & "WHERE XBRLTassonomieRigheNI.Codice = " & CodiceTassonomia.ToString & " And XBRLTassonomieRigheNI.Link = '" & TestoSql(TassonomieColonneTieniPerLink.Item("TassonomiaID")) & "'"

                        cmd.CommandText = cmdString
                        cmd.ExecuteNonQuery()

                        'Inserisce dinamicamente gli assi nelle righe per sottostruttura
                        TassonomieTassonomie.WhereString = "Codice = " & CodiceTassonomia.ToString & " AND Link = '" & TestoSql(TassonomieColonneTieniPerLink.Item("TassonomiaID")) & "'"
                        ' For each of those cells, the rows hanging from it (Link equal to the
                        ' cell's TassonomiaID) are looked up so they can take its place.
                        TassonomieTassonomie.GetTable()
                        While Not TassonomieTassonomie.NoMoreRows

                            cmdString = "INSERT INTO XBRLNotaRighe "
                            cmdString = cmdString & "SELECT " & NotaID.ToString & " AS NotaID, XBRLTassonomieRigheNI.Codice AS CodTassonomia, XBRLTassonomieRigheNI.ID, XBRLTassonomieRigheNI.TassonomiaID, "
                            cmdString = cmdString & NColonna.ToString & " AS Colonna, "
                            ' Child rows are written with the cell's own Link, so they attach to
                            ' the member where the cell was, in the same column.
                            cmdString = cmdString & "XBRLTassonomieRigheNI.Sezione, XBRLTassonomieRigheNI.Tipo AS TipoTassonomia, '" & TestoSql(TassonomieTassonomie.Item("Link")) & "' AS Link, NULL AS Contenuto, TabelleTesta.CodInterno AS LinkTabella, XBRLTassonomieRigheNI.TipoProspetto, "
                            cmdString = cmdString & "NULL AS UsaValoriManuali, 0 AS TipoValore, XBRLTassonomieRigheNI.TipoPeriodo, XBRLTassonomieRigheNI.PeriodoRiferimento "
                            cmdString = cmdString & "FROM [" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.TabelleTesta INNER JOIN "
                            cmdString = cmdString & "[" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.TabelleTassonomieNI ON TabelleTesta.Codice = TabelleTassonomieNI.Codice RIGHT OUTER JOIN "
                            cmdString = cmdString & "[" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.XBRLTassonomieRigheNI ON TabelleTassonomieNI.CodTassonomia = XBRLTassonomieRigheNI.Codice AND "
                            cmdString = cmdString & "TabelleTassonomieNI.ID = XBRLTassonomieRigheNI.ID AND TabelleTassonomieNI.TassonomiaID = XBRLTassonomieRigheNI.TassonomiaID "
                            cmdString = cmdString & "WHERE XBRLTassonomieRigheNI.Codice = " & CodiceTassonomia.ToString & " And XBRLTassonomieRigheNI.Link = '" & TestoSql(TassonomieTassonomie.Item("TassonomiaID")) & "'"

                            cmd.CommandText = cmdString
                            ' ExecuteNonQuery returns the number of rows inserted. The cell is
                            ' removed only when at least one child row went in, so a cell without
                            ' children stays.
                            i = cmd.ExecuteNonQuery
                            If i > 0 Then
                                'Se ha inserito righe elimina anche la cella (self nell'asse)
                                CmdConn.CommandText = "DELETE FROM XBRLNotaRighe WHERE NotaID = " & NotaID.ToString & " AND CodTassonomia = " & CodiceTassonomia.ToString
                                ' The DELETE matches note, taxonomy, ID and TassonomiaID but not
                                ' Colonna, so it removes that entry from every column of the note,
                                ' including any copy in column 0.
                                CmdConn.CommandText = CmdConn.CommandText & " AND ID = " & (TassonomieTassonomie.Item("ID")).ToString & " AND TassonomiaID = '" & TestoSql(TassonomieTassonomie.Item("TassonomiaID")) & "'"
                                CmdConn.ExecuteNonQuery()
                            End If

                            TassonomieTassonomie.GetNextRow()
                        End While

                        ' Each member takes the next column number, whether or not it had any
                        ' cells.
                        NColonna = NColonna + 1
                        TassonomieColonneTieniPerLink.GetNextRow()
                    End While

                Else

                    ' A plain 'Colonna' row is handled like a single group member: the column row,
                    ' its cells and their child rows all get the current NColonna.
                    cmdString = "INSERT INTO XBRLNotaRighe "
                    cmdString = cmdString & "SELECT " & NotaID.ToString & " AS NotaID, XBRLTassonomieRigheNI.Codice AS CodTassonomia, XBRLTassonomieRigheNI.ID, XBRLTassonomieRigheNI.TassonomiaID, "
                    cmdString = cmdString & NColonna.ToString & " AS Colonna, "
                    cmdString = cmdString & "XBRLTassonomieRigheNI.Sezione, XBRLTassonomieRigheNI.Tipo AS TipoTassonomia, XBRLTassonomieRigheNI.Link, NULL AS Contenuto, TabelleTesta.CodInterno AS LinkTabella, XBRLTassonomieRigheNI.TipoProspetto, "
                    cmdString = cmdString & "NULL AS UsaValoriManuali, 0 AS TipoValore, XBRLTassonomieRigheNI.TipoPeriodo, XBRLTassonomieRigheNI.PeriodoRiferimento "
                    cmdString = cmdString & "FROM [" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.TabelleTesta INNER JOIN "
                    cmdString = cmdString & "[" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.TabelleTassonomieNI ON TabelleTesta.Codice = TabelleTassonomieNI.Codice RIGHT OUTER JOIN "
                    cmdString = cmdString & "[" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.XBRLTassonomieRigheNI ON TabelleTassonomieNI.CodTassonomia = XBRLTassonomieRigheNI.Codice AND "
                    cmdString = cmdString & "TabelleTassonomieNI.ID = XBRLTassonomieRigheNI.ID AND TabelleTassonomieNI.TassonomiaID = XBRLTassonomieRigheNI.TassonomiaID "
                    cmdString = cmdString & "WHERE XBRLTassonomieRigheNI.Codice = " & CodiceTassonomia.ToString & " And XBRLTassonomieRigheNI.TassonomiaID = '" & TestoSql(TassonomieColonneRighe.Item("TassonomiaID")) & "'"

                    cmd.CommandText = cmdString
                    cmd.ExecuteNonQuery()

                    ' Inserisce anche la cella (self nell'asse); previene il caso in cui l'asse è senza celle
                    '(Devono rimanere solo quelli che agganciano l'asse stesso)
                    cmdString = "INSERT INTO XBRLNotaRighe "
                    cmdString = cmdString & "SELECT " & NotaID.ToString & " AS NotaID, XBRLTassonomieRigheNI.Codice AS CodTassonomia, XBRLTassonomieRigheNI.ID, XBRLTassonomieRigheNI.TassonomiaID, "
                    cmdString = cmdString & NColonna.ToString & " AS Colonna, "
                    cmdString = cmdString & "XBRLTassonomieRigheNI.Sezione, XBRLTassonomieRigheNI.Tipo AS TipoTassonomia, XBRLTassonomieRigheNI.Link, NULL AS Contenuto, TabelleTesta.CodInterno AS LinkTabella, XBRLTassonomieRigheNI.TipoProspetto, "
                    cmdString = cmdString & "NULL AS UsaValoriManuali, 0 AS TipoValore, XBRLTassonomieRigheNI.TipoPeriodo, XBRLTassonomieRigheNI.PeriodoRiferimento "
                    cmdString = cmdString & "FROM [" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.TabelleTesta INNER JOIN "
                    cmdString = cmdString & "[" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.TabelleTassonomieNI ON TabelleTesta.Codice = TabelleTassonomieNI.Codice RIGHT OUTER JOIN "
                    cmdString = cmdString & "[" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.XBRLTassonomieRigheNI ON TabelleTassonomieNI.CodTassonomia = XBRLTassonomieRigheNI.Codice AND "
                    cmdString = cmdString & "TabelleTassonomieNI.ID = XBRLTassonomieRigheNI.ID AND TabelleTassonomieNI.TassonomiaID = XBRLTassonomieRigheNI.TassonomiaID "
                    ' The cells of the column are the rows linked to its TassonomiaID, written
                    ' with their own Link.
                    cmdString = cmdString & "WHERE XBRLTassonomieRigheNI.Codice = " & CodiceTassonomia.ToString & " And XBRLTassonomieRigheNI.Link = '" & TestoSql(TassonomieColonneRighe.Item("TassonomiaID")) & "'"

                    cmd.CommandText = cmdString
                    cmd.ExecuteNonQuery()

                    'Inserisce dinamicamente gli assi nelle righe per sottostruttura
                    TassonomieTassonomie.WhereString = "Codice = " & CodiceTassonomia.ToString & " AND Link = '" & TestoSql(TassonomieColonneRighe.Item("TassonomiaID")) & "'"
                    ' Child rows replace their cell here exactly as in the group branch, again
                    ' through a DELETE that ignores Colonna.
                    TassonomieTassonomie.GetTable()
                    While Not TassonomieTassonomie.NoMoreRows

                        cmdString = "INSERT INTO XBRLNotaRighe "
                        cmdString = cmdString & "SELECT " & NotaID.ToString & " AS NotaID, XBRLTassonomieRigheNI.Codice AS CodTassonomia, XBRLTassonomieRigheNI.ID, XBRLTassonomieRigheNI.TassonomiaID, "
                        cmdString = cmdString & NColonna.ToString & " AS Colonna, "
                        cmdString = cmdString & "XBRLTassonomieRigheNI.Sezione, XBRLTassonomieRigheNI.Tipo AS TipoTassonomia, '" & TestoSql(TassonomieTassonomie.Item("Link")) & "' AS Link, NULL AS Contenuto, TabelleTesta.CodInterno AS LinkTabella, XBRLTassonomieRigheNI.TipoProspetto, "
                        cmdString = cmdString & "NULL AS UsaValoriManuali, 0 AS TipoValore, XBRLTassonomieRigheNI.TipoPeriodo, XBRLTassonomieRigheNI.PeriodoRiferimento "
                        cmdString = cmdString & "FROM [" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.TabelleTesta INNER JOIN "
                        cmdString = cmdString & "[" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.TabelleTassonomieNI ON TabelleTesta.Codice = TabelleTassonomieNI.Codice RIGHT OUTER JOIN "
                        cmdString = cmdString & "[" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.XBRLTassonomieRigheNI ON TabelleTassonomieNI.CodTassonomia = XBRLTassonomieRigheNI.Codice AND "
                        cmdString = cmdString & "TabelleTassonomieNI.ID = XBRLTassonomieRigheNI.ID AND TabelleTassonomieNI.TassonomiaID = XBRLTassonomieRigheNI.TassonomiaID "
                        cmdString = cmdString & "WHERE XBRLTassonomieRigheNI.Codice = " & CodiceTassonomia.ToString & " And XBRLTassonomieRigheNI.Link = '" & TestoSql(TassonomieTassonomie.Item("TassonomiaID")) & "'"

                        cmd.CommandText = cmdString
                        i = cmd.ExecuteNonQuery
                        If i > 0 Then
                            'Se ha inserito righe elimina anche la cella (self nell'asse)
                            CmdConn.CommandText = "DELETE FROM XBRLNotaRighe WHERE NotaID = " & NotaID.ToString & " AND CodTassonomia = " & CodiceTassonomia.ToString
                            CmdConn.CommandText = CmdConn.CommandText & " AND ID = " & (TassonomieTassonomie.Item("ID")).ToString & " AND TassonomiaID = '" & TestoSql(TassonomieTassonomie.Item("TassonomiaID")) & "'"
                            CmdConn.ExecuteNonQuery()
                        End If

                        TassonomieTassonomie.GetNextRow()
                    End While

                    ' A plain column uses one column number.
                    NColonna = NColonna + 1

                End If

                TassonomieColonneRighe.GetNextRow()
            End While

            TassonomieTieniPerLink.GetNextRow()
        End While

        'Dichiara gradatamente tutte le strutture aggiuntive tipo Prospetto=TLine
        TassonomieTieniPerLink.WhereString = "Codice = " & CodiceTassonomia.ToString & " AND TipoProspetto = 'TLine'"
        ' Second pass: rows whose TipoProspetto is 'TLine'. Each is laid out as column 1 for its
        ' 'Cella-Line' cells and columns 2 to 16 for the rows linked to its 'Colonna-Line' row.
        TassonomieTieniPerLink.GetTable()
        While Not TassonomieTieniPerLink.NoMoreRows

            'Aggiunge e posiziona le colonne
            TassonomieColonneRighe.WhereString = "Codice = " & CodiceTassonomia.ToString & " AND Tipo = 'Colonna-Line' AND Link = '" & TestoSql(TassonomieTieniPerLink.Item("TassonomiaID")) & "'"
            ' Only the current, first row of this reader is used below, so a TLine structure is
            ' treated as having a single 'Colonna-Line' row; Item is read from it without checking
            ' NoMoreRows.
            TassonomieColonneRighe.GetTable()

            ' Se la struttura ha celle di tipo 'Cella-Line' inserisce la colonna e le celle
            TassonomieEleRighe.WhereString = "Codice = " & CodiceTassonomia.ToString & " AND Tipo = 'Cella-Line' AND Link = '" & TestoSql(TassonomieTieniPerLink.Item("TassonomiaID")) & "'"
            TassonomieEleRighe.GetTable()
            ' Column 1 is written only when the structure has at least one 'Cella-Line' row.
            If Not TassonomieEleRighe.NoMoreRows Then
                cmdString = "INSERT INTO XBRLNotaRighe "
                ' The 'Colonna-Line' row is written into column 1 with its type rewritten to
                ' 'Colonna'; its own TassonomiaID is supplied again as a quoted literal.
                cmdString = cmdString & "SELECT " & NotaID.ToString & " AS NotaID, XBRLTassonomieRigheNI.Codice AS CodTassonomia, XBRLTassonomieRigheNI.ID, '" & TestoSql(TassonomieColonneRighe.Item("TassonomiaID")) & "' AS TassonomiaID, 1 AS Colonna, "
                cmdString = cmdString & "XBRLTassonomieRigheNI.Sezione, 'Colonna' AS TipoTassonomia, XBRLTassonomieRigheNI.Link, NULL AS Contenuto, TabelleTesta.CodInterno AS LinkTabella, XBRLTassonomieRigheNI.TipoProspetto, "
                cmdString = cmdString & "NULL AS UsaValoriManuali, 0 AS TipoValore, XBRLTassonomieRigheNI.TipoPeriodo, XBRLTassonomieRigheNI.PeriodoRiferimento "
                cmdString = cmdString & "FROM [" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.TabelleTesta INNER JOIN "
                cmdString = cmdString & "[" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.TabelleTassonomieNI ON TabelleTesta.Codice = TabelleTassonomieNI.Codice RIGHT OUTER JOIN "
                cmdString = cmdString & "[" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.XBRLTassonomieRigheNI ON TabelleTassonomieNI.CodTassonomia = XBRLTassonomieRigheNI.Codice AND "
                cmdString = cmdString & "TabelleTassonomieNI.ID = XBRLTassonomieRigheNI.ID AND TabelleTassonomieNI.TassonomiaID = XBRLTassonomieRigheNI.TassonomiaID "
                cmdString = cmdString & "WHERE XBRLTassonomieRigheNI.Codice = " & CodiceTassonomia.ToString & " And XBRLTassonomieRigheNI.ID = " & (TassonomieColonneRighe.Item("ID")).ToString & " And XBRLTassonomieRigheNI.TassonomiaID = '" & TestoSql(TassonomieColonneRighe.Item("TassonomiaID")) & "'"

                cmd.CommandText = cmdString
                cmd.ExecuteNonQuery()

                cmdString = "INSERT INTO XBRLNotaRighe "
                cmdString = cmdString & "SELECT " & NotaID.ToString & " AS NotaID, XBRLTassonomieRigheNI.Codice AS CodTassonomia, XBRLTassonomieRigheNI.ID, XBRLTassonomieRigheNI.TassonomiaID, 1 AS Colonna, "
                ' Every 'Cella-Line' row of the structure goes into column 1, typed 'Cella' and
                ' linked to the 'Colonna-Line' row instead of to the structure.
                cmdString = cmdString & "XBRLTassonomieRigheNI.Sezione,  'Cella' AS TipoTassonomia, '" & TestoSql(TassonomieColonneRighe.Item("TassonomiaID")) & "' AS Link, NULL AS Contenuto, TabelleTesta.CodInterno AS LinkTabella, XBRLTassonomieRigheNI.TipoProspetto, "
                cmdString = cmdString & "NULL AS UsaValoriManuali, 0 AS TipoValore, XBRLTassonomieRigheNI.TipoPeriodo, XBRLTassonomieRigheNI.PeriodoRiferimento "
                cmdString = cmdString & "FROM [" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.TabelleTesta INNER JOIN "
                cmdString = cmdString & "[" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.TabelleTassonomieNI ON TabelleTesta.Codice = TabelleTassonomieNI.Codice RIGHT OUTER JOIN "
                cmdString = cmdString & "[" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.XBRLTassonomieRigheNI ON TabelleTassonomieNI.CodTassonomia = XBRLTassonomieRigheNI.Codice AND "
                cmdString = cmdString & "TabelleTassonomieNI.ID = XBRLTassonomieRigheNI.ID AND TabelleTassonomieNI.TassonomiaID = XBRLTassonomieRigheNI.TassonomiaID "
                cmdString = cmdString & "WHERE XBRLTassonomieRigheNI.Codice = " & CodiceTassonomia.ToString & " AND XBRLTassonomieRigheNI.Tipo = 'Cella-Line' AND XBRLTassonomieRigheNI.Link = '" & TestoSql(TassonomieTieniPerLink.Item("TassonomiaID")) & "'"

                cmd.CommandText = cmdString
                cmd.ExecuteNonQuery()

            End If

            'Inserisce dinamicamente gli assi nelle righe per sottostruttura
            cmdString = "INSERT INTO XBRLNotaRighe "
            ' The 'Colonna-Line' row is also written, with its original type, as column 2.
            cmdString = cmdString & "SELECT " & NotaID.ToString & " AS NotaID, XBRLTassonomieRigheNI.Codice AS CodTassonomia, XBRLTassonomieRigheNI.ID, XBRLTassonomieRigheNI.TassonomiaID, 2 AS Colonna, "
            cmdString = cmdString & "XBRLTassonomieRigheNI.Sezione, XBRLTassonomieRigheNI.Tipo AS TipoTassonomia, XBRLTassonomieRigheNI.Link, NULL AS Contenuto, TabelleTesta.CodInterno AS LinkTabella, XBRLTassonomieRigheNI.TipoProspetto, "
            cmdString = cmdString & "NULL AS UsaValoriManuali, 0 AS TipoValore, XBRLTassonomieRigheNI.TipoPeriodo, XBRLTassonomieRigheNI.PeriodoRiferimento "
            cmdString = cmdString & "FROM [" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.TabelleTesta INNER JOIN "
            cmdString = cmdString & "[" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.TabelleTassonomieNI ON TabelleTesta.Codice = TabelleTassonomieNI.Codice RIGHT OUTER JOIN "
            cmdString = cmdString & "[" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.XBRLTassonomieRigheNI ON TabelleTassonomieNI.CodTassonomia = XBRLTassonomieRigheNI.Codice AND "
            cmdString = cmdString & "TabelleTassonomieNI.ID = XBRLTassonomieRigheNI.ID AND TabelleTassonomieNI.TassonomiaID = XBRLTassonomieRigheNI.TassonomiaID "
            cmdString = cmdString & "WHERE XBRLTassonomieRigheNI.Codice = " & CodiceTassonomia.ToString & " And XBRLTassonomieRigheNI.TassonomiaID = '" & TestoSql(TassonomieColonneRighe.Item("TassonomiaID")) & "'"
            cmd.CommandText = cmdString
            cmd.ExecuteNonQuery()

            ' Restarts at 2 for every TLine structure because of the initializer.
            Dim NColonna As Integer = 2

            ' Fifteen copies of the rows linked to the 'Colonna-Line' row, one per column: Y = 1
            ' writes column 2 and Y = 15 writes column 16. NColonna ends at 17 and is not used
            ' after the loop.
            For Y As Integer = 1 To 15

                cmdString = "INSERT INTO XBRLNotaRighe "
                cmdString = cmdString & "SELECT " & NotaID.ToString & " AS NotaID, XBRLTassonomieRigheNI.Codice AS CodTassonomia, XBRLTassonomieRigheNI.ID, XBRLTassonomieRigheNI.TassonomiaID, "
                cmdString = cmdString & NColonna.ToString & " AS Colonna, "
                cmdString = cmdString & "XBRLTassonomieRigheNI.Sezione, XBRLTassonomieRigheNI.Tipo AS TipoTassonomia, XBRLTassonomieRigheNI.Link, NULL AS Contenuto, TabelleTesta.CodInterno AS LinkTabella, XBRLTassonomieRigheNI.TipoProspetto, "
                cmdString = cmdString & "NULL AS UsaValoriManuali, 0 AS TipoValore, XBRLTassonomieRigheNI.TipoPeriodo, XBRLTassonomieRigheNI.PeriodoRiferimento "
                cmdString = cmdString & "FROM [" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.TabelleTesta INNER JOIN "
                cmdString = cmdString & "[" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.TabelleTassonomieNI ON TabelleTesta.Codice = TabelleTassonomieNI.Codice RIGHT OUTER JOIN "
                cmdString = cmdString & "[" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.XBRLTassonomieRigheNI ON TabelleTassonomieNI.CodTassonomia = XBRLTassonomieRigheNI.Codice AND "
                cmdString = cmdString & "TabelleTassonomieNI.ID = XBRLTassonomieRigheNI.ID AND TabelleTassonomieNI.TassonomiaID = XBRLTassonomieRigheNI.TassonomiaID "
                cmdString = cmdString & "WHERE XBRLTassonomieRigheNI.Codice = " & CodiceTassonomia.ToString & " And XBRLTassonomieRigheNI.Link = '" & TestoSql(TassonomieColonneRighe.Item("TassonomiaID")) & "'"
                cmd.CommandText = cmdString
                cmd.ExecuteNonQuery()

                NColonna = NColonna + 1

            Next

            TassonomieTieniPerLink.GetNextRow()
        End While

        'Dichiara gradatamente tutte le strutture aggiuntive tipo Prospetto=TPeriod
        TassonomieTieniPerLink.WhereString = "Codice = " & CodiceTassonomia.ToString & " AND TipoProspetto = 'TPeriod'"
        ' Third pass: rows whose TipoProspetto is 'TPeriod'. Every column is laid out twice, first
        ' for period 0 and then for period 1.
        TassonomieTieniPerLink.GetTable()
        While Not TassonomieTieniPerLink.NoMoreRows

            ' Declared outside the For w loop, so numbering continues into the second period.
            ' Example: three columns give columns 1 to 3 with PeriodoRiferimento 0 and columns 4
            ' to 6 with PeriodoRiferimento 1.
            Dim NColonna As Integer = 1

            For w As Integer = 1 To 2

                Dim Periodo As String

                ' Periodo is concatenated unquoted into the SELECT as the numeric
                ' PeriodoRiferimento.
                Periodo = "0"
                If w > 1 Then
                    Periodo = "1"
                End If

                ' Aggiunge e posiziona le colonne
                TassonomieColonneRighe.WhereString = "Codice = " & CodiceTassonomia.ToString & " AND Tipo IN (" & "'Colonna') AND Link = '" & TestoSql(TassonomieTieniPerLink.Item("TassonomiaID")) & "'"
                ' Only plain 'Colonna' rows are taken here, so groups are not expanded in this
                ' pass. The query is re-run for each period, so the same columns come back again.
                TassonomieColonneRighe.GetTable()
                While Not TassonomieColonneRighe.NoMoreRows

                    'Copia l'asse e assegna i valori manuali se nell'asse stesso con le righe appropriate

                    cmdString = "INSERT INTO XBRLNotaRighe "
                    cmdString = cmdString & "SELECT " & NotaID.ToString & " AS NotaID, XBRLTassonomieRigheNI.Codice AS CodTassonomia, XBRLTassonomieRigheNI.ID, XBRLTassonomieRigheNI.TassonomiaID, "
                    cmdString = cmdString & NColonna.ToString & " AS Colonna, "
                    cmdString = cmdString & "XBRLTassonomieRigheNI.Sezione, XBRLTassonomieRigheNI.Tipo AS TipoTassonomia, XBRLTassonomieRigheNI.Link, NULL AS Contenuto, TabelleTesta.CodInterno AS LinkTabella, XBRLTassonomieRigheNI.TipoProspetto, "
                    cmdString = cmdString & "NULL AS UsaValoriManuali, 0 AS TipoValore, XBRLTassonomieRigheNI.TipoPeriodo, XBRLTassonomieRigheNI.PeriodoRiferimento "
                    cmdString = cmdString & "FROM [" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.TabelleTesta INNER JOIN "
                    cmdString = cmdString & "[" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.TabelleTassonomieNI ON TabelleTesta.Codice = TabelleTassonomieNI.Codice RIGHT OUTER JOIN "
                    cmdString = cmdString & "[" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.XBRLTassonomieRigheNI ON TabelleTassonomieNI.CodTassonomia = XBRLTassonomieRigheNI.Codice AND "
                    cmdString = cmdString & "TabelleTassonomieNI.ID = XBRLTassonomieRigheNI.ID AND TabelleTassonomieNI.TassonomiaID = XBRLTassonomieRigheNI.TassonomiaID "
                    ' The column row keeps its source PeriodoRiferimento; only the cells and their
                    ' child rows below take this pass's Periodo.
                    cmdString = cmdString & "WHERE XBRLTassonomieRigheNI.Codice = " & CodiceTassonomia.ToString & " And XBRLTassonomieRigheNI.TassonomiaID = '" & TestoSql(TassonomieColonneRighe.Item("TassonomiaID")) & "'"

                    cmd.CommandText = cmdString
                    cmd.ExecuteNonQuery()

                    ' Inserisce anche la cella (self nell'asse); previene il caso in cui l'asse è senza celle
                    '(Devono rimanere solo quelli che agganciano l'asse stesso)
                    cmdString = "INSERT INTO XBRLNotaRighe "
                    cmdString = cmdString & "SELECT " & NotaID.ToString & " AS NotaID, XBRLTassonomieRigheNI.Codice AS CodTassonomia, XBRLTassonomieRigheNI.ID, XBRLTassonomieRigheNI.TassonomiaID, "
                    cmdString = cmdString & NColonna.ToString & " AS Colonna, "
                    cmdString = cmdString & "XBRLTassonomieRigheNI.Sezione, XBRLTassonomieRigheNI.Tipo AS TipoTassonomia, XBRLTassonomieRigheNI.Link, NULL AS Contenuto, TabelleTesta.CodInterno AS LinkTabella, XBRLTassonomieRigheNI.TipoProspetto, "
                    ' Cells linked to the column get Periodo as PeriodoRiferimento.
                    cmdString = cmdString & "NULL AS UsaValoriManuali, 0 AS TipoValore, XBRLTassonomieRigheNI.TipoPeriodo, " & Periodo & " AS PeriodoRiferimento "
                    cmdString = cmdString & "FROM [" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.TabelleTesta INNER JOIN "
                    cmdString = cmdString & "[" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.TabelleTassonomieNI ON TabelleTesta.Codice = TabelleTassonomieNI.Codice RIGHT OUTER JOIN "
                    cmdString = cmdString & "[" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.XBRLTassonomieRigheNI ON TabelleTassonomieNI.CodTassonomia = XBRLTassonomieRigheNI.Codice AND "
                    cmdString = cmdString & "TabelleTassonomieNI.ID = XBRLTassonomieRigheNI.ID AND TabelleTassonomieNI.TassonomiaID = XBRLTassonomieRigheNI.TassonomiaID "
                    cmdString = cmdString & "WHERE XBRLTassonomieRigheNI.Codice = " & CodiceTassonomia.ToString & " And XBRLTassonomieRigheNI.Link = '" & TestoSql(TassonomieColonneRighe.Item("TassonomiaID")) & "'"

                    cmd.CommandText = cmdString
                    cmd.ExecuteNonQuery()

                    ' Dinamicamente mette gli assi nelle righe qualora fosse specificata la sottostruttura
                    TassonomieTassonomie.WhereString = "Codice = " & CodiceTassonomia.ToString & " AND Link = '" & TestoSql(TassonomieColonneRighe.Item("TassonomiaID")) & "'"
                    ' Child rows replace their cell as in the first pass and carry this pass's
                    ' Periodo.
                    TassonomieTassonomie.GetTable()
                    While Not TassonomieTassonomie.NoMoreRows

                        cmdString = "INSERT INTO XBRLNotaRighe "
                        cmdString = cmdString & "SELECT " & NotaID.ToString & " AS NotaID, XBRLTassonomieRigheNI.Codice AS CodTassonomia, XBRLTassonomieRigheNI.ID, XBRLTassonomieRigheNI.TassonomiaID, "
                        cmdString = cmdString & NColonna.ToString & " AS Colonna, "
                        cmdString = cmdString & "XBRLTassonomieRigheNI.Sezione, XBRLTassonomieRigheNI.Tipo AS TipoTassonomia, '" & TestoSql(TassonomieTassonomie.Item("Link")) & "' AS Link, NULL AS Contenuto, TabelleTesta.CodInterno AS LinkTabella, XBRLTassonomieRigheNI.TipoProspetto, "
                        cmdString = cmdString & "NULL AS UsaValoriManuali, 0 AS TipoValore, XBRLTassonomieRigheNI.TipoPeriodo, " & Periodo & " AS PeriodoRiferimento "
                        cmdString = cmdString & "FROM [" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.TabelleTesta INNER JOIN "
                        cmdString = cmdString & "[" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.TabelleTassonomieNI ON TabelleTesta.Codice = TabelleTassonomieNI.Codice RIGHT OUTER JOIN "
                        cmdString = cmdString & "[" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.XBRLTassonomieRigheNI ON TabelleTassonomieNI.CodTassonomia = XBRLTassonomieRigheNI.Codice AND "
                        cmdString = cmdString & "TabelleTassonomieNI.ID = XBRLTassonomieRigheNI.ID AND TabelleTassonomieNI.TassonomiaID = XBRLTassonomieRigheNI.TassonomiaID "
                        cmdString = cmdString & "WHERE XBRLTassonomieRigheNI.Codice = " & CodiceTassonomia.ToString & " And XBRLTassonomieRigheNI.Link = '" & TestoSql(TassonomieTassonomie.Item("TassonomiaID")) & "'"

                        cmd.CommandText = cmdString
                        i = cmd.ExecuteNonQuery
                        If i > 0 Then
                            'Se ha inserito righe elimina anche la cella (self nell'asse)
                            CmdConn.CommandText = "DELETE FROM XBRLNotaRighe WHERE NotaID = " & NotaID.ToString & " AND CodTassonomia = " & CodiceTassonomia.ToString
                            CmdConn.CommandText = CmdConn.CommandText & " AND ID = " & (TassonomieTassonomie.Item("ID")).ToString & " AND TassonomiaID = '" & TestoSql(TassonomieTassonomie.Item("TassonomiaID")) & "'"
                            CmdConn.ExecuteNonQuery()
                        End If

                        TassonomieTassonomie.GetNextRow()
                    End While

                    ' Each column of each period takes the next number.
                    NColonna = NColonna + 1
                    TassonomieColonneRighe.GetNextRow()
                End While

            Next


            TassonomieTieniPerLink.GetNextRow()
        End While

    End Sub

    ''' <summary>
    ''' Copies into the local database, under owner CodEntitaColl, every table linked to taxonomy
    ''' CodiceTassonomia and structure CodStruttura in the global TabelleTassonomieNI, skipping
    ''' tables CheckTable already finds locally. Each copied header gets a new counter code, Tipo 1,
    ''' Natura 6 and TipoBilRif 2, and its seven detail tables follow under the same code. When
    ''' CopiaInfoTabelleCelleXBRL is True, the cell-to-taxonomy links are then copied for note
    ''' NotaID.
    ''' </summary>
    Public Shared Sub CopiaTabXBRL_DaStrutture(ByRef AppEnv As AppEnv, ByVal CodiceTassonomia As Integer, _
                                               ByVal NotaID As Integer, ByVal CodEntitaColl As Integer, _
                                               ByVal CopiaInfoTabelleCelleXBRL As Boolean, ByVal CodStruttura As Integer)
        Dim Tabella As String
        Dim cmd As AppDb.AppDbCommand

        Dim TassonomieTabellaNI As AppDBBaseClass.TabelleTassonomieNI = _
             New AppDBBaseClass.TabelleTassonomieNI(AppEnv.EnvConnGlobal.Conn, "TabelleTassonomieNI")

        'Copia i membri degli assi delle strutture associate selezionate (manuale e automatica)
        Dim j As Integer = 0
        ' Compone la lista delle tabelle e dei campi
        Dim TabellaArray() As String
        Dim FieldsNameListArray() As String

        ' Entry j of FieldsNameListArray belongs to entry j of TabellaArray.
        TabellaArray = New String() {"TabelleRigheCol", "TabelleCelleUnione", "TabelleCelleForm", _
                                         "TabelleCelleContTesto", "TabelleCelleContNum", "TabelleCelle", "TabelleCelleEtichette"}
        FieldsNameListArray = New String() {"Tipo,Posizione,CodStile,Dimensione,NumeroDecimali,Sezione,TipoVisibilita,TipoContenuto,IndiceOrdinamento,AppCambioRidDec,Bordo,Allineamento", _
                                         "PosRiga,PosCol,Larghezza,Lunghezza", _
                                         "PosRiga,PosCol,TipoFormula,Formula", _
                                         "PosRiga,PosCol,CodTraduzione,Contenuto", _
                                         "PosRiga,PosCol,Valore1,Valore2", _
                                         "PosRiga,PosCol,TipoContenuto,CodStile,NumeroDecimali,AppCambioRidDec,Bordo,Allineamento", _
                                         "PosRiga,PosCol,Etichetta"}

        Dim NuovoCodice As Integer
        Dim Contatore As AppDBBaseClass.Contatore
        Dim cmdStringa As String
        Dim CmdConn As AppDb.AppDbCommand
        Dim IDTabella As Object

        ' TabelleTesta
        Contatore = New AppDBBaseClass.Contatore(AppEnv.EnvConnGlobal.Conn, "TesteTab_Contatore")
        Contatore.GetCounter(11)

        cmd = New AppDb.AppDbCommand(AppEnv.EnvConnLocal.Conn.ProviderType)
        cmd.Connection = AppEnv.EnvConnLocal.Conn

        ' A command on the global connection that reads the CodInterno of each candidate table
        ' before deciding whether to copy it.
        CmdConn = New AppDb.AppDbCommand(AppEnv.EnvConnGlobal.Conn.ProviderType)
        CmdConn.Connection = AppEnv.EnvConnGlobal.Conn

        TassonomieTabellaNI.WhereString = "CodTassonomia = " & CodiceTassonomia.ToString & " AND CodStruttura = " & CodStruttura.ToString
        TassonomieTabellaNI.GetTable()
        While Not TassonomieTabellaNI.NoMoreRows

            'Controlla se la tabella è già presente
            CmdConn.CommandText = "SELECT CodInterno FROM TabelleTesta WHERE Codice = " & (TassonomieTabellaNI.Item("Codice")).ToString
            IDTabella = CmdConn.ExecuteScalar
            ' Presence is checked in the local database by CodInterno, owner CodEntitaColl and
            ' type NOTA rather than by Codice, since local copies carry the new codes drawn below.
            If AppDBBaseClass.TabelleTeste.CheckTable(AppEnv.EnvConnLocal.Conn, IDTabella.ToString, CodEntitaColl, AppDBBaseClass.TabelleTeste.TipoTabella.NOTA) = True Then
                ' Se è presente non la ricopia
                TassonomieTabellaNI.GetNextRow()
                ' GetNextRow must run before Continue While; without it the same row would be
                ' tested again forever.
                Continue While
            End If


            ' Prendi il nuovo contatore
            NuovoCodice = Contatore.GetCounterValue(1)

            cmdStringa = "INSERT INTO TabelleTesta (Codice,CodInterno,CodEntitaColl,Descrizione,Tipo,Natura,NumRighe,NumColonne,Larghezza,Stile,RiduzioneCifre,TraduzioneDefault,CodEsterno,TracciatoID,Sequenza,TipoVisibilita,TipoBilRif,AltezzaRighe,RuotaInStampa,EtichettaMax) SELECT "
            ' The header is re-keyed to NuovoCodice and CodEntitaColl, with literal Tipo 1, Natura
            ' 6 and TipoBilRif 2; the other columns are copied from the global header.
            cmdStringa = cmdStringa & NuovoCodice.ToString & " AS Codice,CodInterno," _
                                         & CodEntitaColl & " AS CodEntitaColl,Descrizione," _
                                         & 1 & " AS Tipo," & 6 & " AS Natura,NumRighe,NumColonne,Larghezza,Stile,RiduzioneCifre,TraduzioneDefault,CodEsterno,TracciatoID,Sequenza,TipoVisibilita,2 AS TipoBilRif,AltezzaRighe,RuotaInStampa,EtichettaMax "
            cmdStringa = cmdStringa & "FROM [" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.TabelleTesta WHERE Codice = " & (TassonomieTabellaNI.Item("Codice")).ToString

            cmd.CommandText = cmdStringa
            cmd.ExecuteNonQuery()

            ' j indexes FieldsNameListArray alongside the table name and must be reset for every
            ' header.
            j = 0
            For Each Tabella In TabellaArray

                ' Copia le tabelle che contengono solo filtro nella destinazione
                cmdStringa = "INSERT INTO " & Tabella & " (Codice," & FieldsNameListArray(j) & ") SELECT " & NuovoCodice.ToString & " AS Codice," & FieldsNameListArray(j)
                ' Detail rows are read from the global database under the table's original Codice
                ' and inserted locally under NuovoCodice.
                cmdStringa = cmdStringa & " FROM [" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo." & Tabella & " WHERE Codice = " & (TassonomieTabellaNI.Item("Codice")).ToString

                cmd.CommandText = cmdStringa
                cmd.ExecuteNonQuery()

                j += 1
            Next

            TassonomieTabellaNI.GetNextRow()
        End While

        ' Runs once after the loop, whether or not any table was copied in it.
        If CopiaInfoTabelleCelleXBRL = True Then

            'Inserimento info XBRL
            cmdStringa = "INSERT INTO XBRLTabelleCelle "
            ' CodInterno identifies the table here, not the new local Codice, so these rows do not
            ' depend on the codes drawn above; DISTINCT keeps one row per taxonomy element and
            ' cell position.
            cmdStringa = cmdStringa & "SELECT DISTINCT " & NotaID.ToString & " AS NotaID, TabelleCelleTassonomieNI.CodTassonomia, TabelleCelleTassonomieNI.ID, TabelleCelleTassonomieNI.TassonomiaID, "
            cmdStringa = cmdStringa & "TabelleTesta.CodInterno, TabelleCelleTassonomieNI.PosRiga, TabelleCelleTassonomieNI.PosCol "
            cmdStringa = cmdStringa & "FROM [" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.TabelleCelleTassonomieNI INNER JOIN "
            cmdStringa = cmdStringa & "[" & AppEnv.EnvConnGlobal.Conn.Database & "].dbo.TabelleTesta ON TabelleCelleTassonomieNI.Codice = TabelleTesta.Codice "
            ' Cells are chosen by taxonomy and by the global header's CodEntitaColl equal to
            ' CodStruttura, with no check against the loop, so tables the loop skipped as already
            ' present are included too.
            cmdStringa = cmdStringa & "WHERE TabelleCelleTassonomieNI.CodTassonomia = " & CodiceTassonomia.ToString & " AND TabelleTesta.CodEntitaColl = " & CodStruttura.ToString

            cmd.CommandText = cmdStringa
            cmd.ExecuteNonQuery()

        End If

    End Sub

    ' Testo da inserire fra apici in un comando SQL
    Private Shared Function TestoSql(ByVal Valore As Object) As String
        ' Doubles each single quote so the text can sit between quotes in SQL; for example l'asse
        ' becomes l''asse. A Nothing value raises NullReferenceException on ToString.
        Return Valore.ToString.Replace("'", "''")
    End Function


End Class
