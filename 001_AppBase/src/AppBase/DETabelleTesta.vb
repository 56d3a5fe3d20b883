' Brings a local table's cells, formulas and row/column definitions into line with the matching
' reference table read through the global connection. It also copies cell values between two local
' tables by matching labels. AggiornaTabelle picks the local tables of one entity and type and
' passes each to AggiornaTabellaBilancio. That method finds the consolidation balance structure
' from the entity's period and holding, then the global table with the same internal code under
' it. AggiornaCelleTabella walks the reference cells: it updates or copies each cell, replaces its
' formulas, applies holding overrides through AggiornaFormule and SostituisciCelle, and finally
' replaces rows and columns with AggiornaRC. The update methods read their connections from myEnv,
' so they need an instance built with the Env constructor.
Imports AppDb
Imports AppDBBaseClass

Namespace AppBase
''' <summary>
''' Table header object that also keeps tables in line with reference tables; the inherited
''' TabelleTeste members supply the filtering, loading and saving used throughout.
''' </summary>
Public Class DETabelleTesta
    Inherits TabelleTeste

    ''' <summary>
    ''' Source of the local and global connections; it is set only by the Env constructor, so with
    ''' the other constructor it stays Nothing and any update method fails when reading connections
    ''' from it.
    ''' </summary>
    Private myEnv As AppObject.AppEnv

    ''' <summary>
    ''' Builds the object on an explicit connection without an environment, leaving only the
    ''' inherited members usable.
    ''' </summary>
    Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
    End Sub

    ''' <summary>
    ''' The base table uses the environment's local connection, and the environment is kept for the
    ''' update methods, which open further objects on both its local and global connections.
    ''' </summary>
    Sub New(ByRef Env As AppObject.AppEnv, ByVal Name As String)
        MyBase.New(Env.EnvConnLocal.Conn, Name)
        myEnv = Env
    End Sub

    ''' <summary>
    ''' With no matching local table nothing happens; InfoEntitaColl must carry Periodo, CodHolding
    ''' and CodStruttura, which the later steps read.
    ''' </summary>
    Sub AggiornaTabelle(ByVal CodiceEntitaColl As Integer, ByVal TipoTabelle As TabelleTeste.TipoTabella, ByVal InfoEntitaColl As DataRow)
        'aggiorna celle e formule nella tabella coll. In base ai dati struttura della struttura bil. associata all'entita'
        Dim TabellaBil As New TabelleTeste(myEnv.EnvConnLocal.Conn, "TabellaDest")
        Dim Tab As DataRow

        ' Parameters are bound by position, in the order of the ? markers.
        TabellaBil.WhereString = "CodEntitaColl=? And Tipo=?"
        TabellaBil.Param(0) = CodiceEntitaColl
        TabellaBil.Param(1) = TipoTabelle
        TabellaBil.GetTable()

        ' Each row passes its own Codice as the destination table and its CodInterno as the key
        ' for finding the reference table.
        For Each Tab In TabellaBil.GetDataTable.Rows
            AggiornaTabellaBilancio(Tab("Codice"), Tab("CodInterno"), InfoEntitaColl)
        Next
    End Sub
    ''' <summary>
    ''' Finds the reference table for one local table and, when found, starts the cell update; if
    ''' either the structure or the reference table is missing, the local table is left untouched.
    ''' </summary>
    Sub AggiornaTabellaBilancio(ByVal CodiceTabella As Integer, ByVal CodiceInterno As String, ByVal InfoEntitaColl As DataRow)
        Dim CodiceStruttura As Integer
        Dim StrDest As AppDBBaseClass.StruttureTeste
        Dim StrHolding As New StruttureHolding(myEnv.EnvConnGlobal.Conn, "StrHolding")
        Dim TabellaOrig As TabelleTeste
        ' The structure code chosen here is both the key of the structure header and the
        ' CodEntitaColl under which the reference tables are stored.
        CodiceStruttura = StrHolding.CodiceStrutturaBilConsolidamento(InfoEntitaColl("Periodo"), InfoEntitaColl("CodHolding"))

        StrDest = New AppDBBaseClass.StruttureTeste(myEnv.EnvConnGlobal.Conn, "StrDest")
        StrDest.WhereString = "Codice=" & CodiceStruttura
        StrDest.GetTable()
        ' Zero rows means no structure header has that code on the global connection, and the
        ' method ends without changes.
        If StrDest.GetDataTable.Rows.Count > 0 Then
            'ho trovato la struttura di bilancio
            'cerco se esiste una tabella uguale all'origine del bilancio coll. equivalente
            TabellaOrig = New TabelleTeste(myEnv.EnvConnGlobal.Conn, "StrTabellaSrc")
            TabellaOrig.WhereString = "CodInterno = ? AND CodEntitaColl = ? AND Tipo = ?"
            TabellaOrig.Param(0) = CodiceInterno
            ' Reference tables are stored with the structure code in CodEntitaColl. The type is
            ' always the balance structure, whatever type the caller asked for.
            TabellaOrig.Param(1) = CodiceStruttura
            TabellaOrig.Param(2) = TabelleTeste.TipoTabella.STRUTTURA_BILANCIO
            TabellaOrig.GetTable()
            ' Only the first matching reference table is used; the structure code passed on is
            ' InfoEntitaColl's CodStruttura, which later selects the holding overrides.
            If TabellaOrig.GetDataTable.Rows.Count > 0 Then
                'Ho trovato la tabella che posso togliere da bilancio di verifica. Cerco le formule che fanno riferimento a quella tabella
                AggiornaCelleTabella(CodiceTabella, TabellaOrig.GetDataTable.Rows(0)("Codice"), InfoEntitaColl("CodStruttura"))

            End If

        Else

        End If
    End Sub

    ''' <summary>
    ''' Aligns local table CodiceTabella with reference table CodiceStrTabella cell by cell,
    ''' matching on PosRiga and PosCol; local cells absent from the reference stay as they are.
    ''' </summary>
    Private Sub AggiornaCelleTabella(ByVal CodiceTabella As Integer, ByVal CodiceStrTabella As Integer, ByVal CodiceStrBilancio As Integer)
        ' Layout fields copied onto cells that already exist; cell contents and formulas are
        ' handled separately.
        Dim CelleTestoStr As String = "CodStile,NumeroDecimali,AppCambioRidDec,Bordo,Allineamento"
        Dim CelleTesto() As String = CelleTestoStr.Split(",")
        Dim Campo As String
        Dim CellaStr As AppDBBaseClass.TabelleCelle
        Dim Cella As AppDBBaseClass.TabelleCelle
        Dim RigaCellaOrig As DataRow
        Dim RigaCella As DataRow
        Dim CellaSel() As DataRow

        CellaStr = New AppDBBaseClass.TabelleCelle(myEnv.EnvConnLocal.Conn, "TabelleCelle")
        CellaStr.WhereString = "Codice=" & CodiceTabella.ToString
        CellaStr.GetTable()

        ' Reference cells come from the global connection and drive the loop, while local cells
        ' are held in CellaStr so edits can be saved through it.
        Cella = New AppDBBaseClass.TabelleCelle(myEnv.EnvConnGlobal.Conn, "StrTabelleCelle")
        Cella.WhereString = "Codice=" & CodiceStrTabella.ToString
        Cella.GetTable()

        For Each RigaCellaOrig In Cella.GetDataTable.Rows
            'controllo se esiste gia la cella
            CellaSel = CellaStr.SelectRow("PosRiga=" & RigaCellaOrig("PosRiga") & " AND PosCol=" & RigaCellaOrig("PosCol"))

            If CellaSel.Length > 0 Then
                RigaCella = CellaSel(0)
                For Each Campo In CelleTesto
                    ' A field is copied when both values are set and differ, or when exactly one
                    ' is DBNull; two DBNulls leave it alone. For example reference NumeroDecimali
                    ' 2 against local 3 becomes 2, and a local 3 against a reference DBNull
                    ' becomes DBNull.
                    If ((Not IsDBNull(RigaCellaOrig(Campo)) And Not IsDBNull(RigaCella(Campo))) AndAlso RigaCellaOrig(Campo) <> RigaCella(Campo)) _
                        Or (IsDBNull(RigaCellaOrig(Campo)) And Not IsDBNull(RigaCella(Campo))) _
                        Or (Not IsDBNull(RigaCellaOrig(Campo)) And IsDBNull(RigaCella(Campo))) Then
                        RigaCella(Campo) = RigaCellaOrig(Campo)
                    End If
                Next
            Else
                ' A missing cell is inserted straight into the database with its content, so it
                ' never enters CellaStr's loaded rows and the following Update does not touch it.
                CopiaCella(CodiceTabella, CodiceStrTabella, RigaCellaOrig("PosRiga"), RigaCellaOrig("PosCol"), RigaCellaOrig("TipoContenuto"))
            End If
            ' The layout is saved before AggiornaFormule, whose holding overrides read the cells
            ' anew and save them, so these rows never write over the overrides afterwards.
            CellaStr.Update()
            ' Runs for every reference cell, new copies included, so each position gets the
            ' reference formulas and the holding overrides.
            AggiornaFormule(CodiceTabella, CodiceStrTabella, RigaCellaOrig("PosRiga"), RigaCellaOrig("PosCol"), CodiceStrBilancio)
        Next

        ' Rows and columns are replaced once, after all cells, and even when the reference table
        ' has no cells.
        AggiornaRC(CodiceTabella, CodiceStrTabella)

    End Sub

    ''' <summary>
    ''' Replaces one local cell's formulas with the matching reference cell's, then reloads the
    ''' whole local table's cells and formulas to apply holding overrides to them.
    ''' </summary>
    Private Sub AggiornaFormule(ByVal CodiceTabella As Integer, ByVal CodiceStrTabella As Integer, ByVal Riga As Integer, ByVal Colonna As Integer, ByVal CodiceStrBilancio As Integer)
        Dim TabellaFormuleStr As TabelleCelleForm
        Dim TabellaCellaStr As AppDBBaseClass.TabelleCelle
        Dim cmd As New AppDbCommand(myEnv.EnvConnLocal.Conn.ProviderType)
        cmd.Connection = myEnv.EnvConnLocal.Conn

        ' Deleting first stops the copy below from duplicating formulas already present; a
        ' reference cell without formulas leaves the local cell with none.
        cmd.CommandText = "DELETE FROM TabelleCelleForm WHERE Codice=" & CodiceTabella.ToString & " AND POsRiga=" & Riga.ToString & " AND PosCol=" & Colonna.ToString
        cmd.ExecuteNonQuery()

        ' The copy runs on the local connection and reads the global database through a three-part
        ' name, so that database must be reachable by its name from the local server.
        cmd.CommandText = "INSERT INTO TabelleCelleForm SELECT " & CodiceTabella.ToString & ",PosRiga,PosCol,TipoFormula,Formula FROM " & _
            myEnv.EnvConnGlobal.Conn.Database & ".dbo.TabelleCelleForm WHERE Codice=" & CodiceStrTabella.ToString & " AND PosRiga=" & Riga.ToString & " AND PosCol=" & Colonna.ToString
        cmd.ExecuteNonQuery()

        ' Loaded after the SQL statements, so these objects see the formulas just copied and any
        ' cells CopiaCella inserted.
        TabellaFormuleStr = New TabelleCelleForm(myEnv.EnvConnLocal.Conn, "TabelleCelleForm")
        TabellaCellaStr = New AppDBBaseClass.TabelleCelle(myEnv.EnvConnLocal.Conn, "TabelleCelle")
        TabellaFormuleStr.Param(0) = CodiceTabella
        TabellaFormuleStr.WhereString = "Codice = ?"
        TabellaFormuleStr.GetTable()

        TabellaCellaStr.Param(0) = CodiceTabella
        TabellaCellaStr.WhereString = "Codice = ?"
        TabellaCellaStr.GetTable()

        ' Because this runs once per cell, the overrides for the whole table are applied again on
        ' every call; they assign the same values each time.
        SostituisciCelle(CodiceStrBilancio, CodiceStrTabella, TabellaFormuleStr, TabellaCellaStr)
    End Sub
    ''' <summary>
    ''' Here CodiceTabella is the reference table code, used only to find the overrides; the edits
    ''' land in the loaded local objects, which are saved at the end.
    ''' </summary>
    Private Sub SostituisciCelle(ByVal CodiceStruttura As Integer, ByVal CodiceTabella As Integer, ByRef TabellaFormule As TabelleCelleForm, ByRef TabellaCelle As AppDBBaseClass.TabelleCelle)
        Dim CelleHolding As New TabelleCelleHolding(myEnv.EnvConnGlobal.Conn, "CelleHolding")
        Dim FormuleHolding As New TabelleCelleFormHolding(myEnv.EnvConnGlobal.Conn, "FormuleHolding")
        Dim RigaCellaH As DataRow
        Dim RigheCella() As DataRow
        Dim RigaFormulaH As DataRow
        Dim RigheFormula() As DataRow
        Dim RigheFormulaLoc() As DataRow
        Dim NRiga As DataRow

        ' Only override rows with TipoEntitaRif 2 whose CodEntitaRif equals the structure code are
        ' read, for cells and formulas alike.
        CelleHolding.WhereString = "Codice=" & CodiceTabella.ToString & " AND TipoEntitaRif=2 AND CodEntitaRif=" & CodiceStruttura.ToString
        CelleHolding.GetTable()

        FormuleHolding.WhereString = "Codice=" & CodiceTabella.ToString & " AND TipoEntitaRif=2 AND CodEntitaRif=" & CodiceStruttura.ToString
        FormuleHolding.GetTable()

        ' Override cells with no local cell at the same position are skipped together with their
        ' formulas.
        For Each RigaCellaH In CelleHolding.GetDataTable.Rows
            RigheCella = TabellaCelle.SelectRow("PosRiga=" & RigaCellaH("PosRiga") & " AND PosCol=" & RigaCellaH("PosCol"))
            ' A negative NumeroDecimali or a DBNull AppCambioRidDec in the override leaves the
            ' local value unchanged.
            If RigheCella.Length > 0 Then

                'copia dei parametri di tabella
                If RigaCellaH("NumeroDecimali") >= 0 Then
                    RigheCella(0)("NumeroDecimali") = RigaCellaH("NumeroDecimali")
                End If
                If Not IsDBNull(RigaCellaH("AppCambioRidDec")) Then
                    RigheCella(0)("AppCambioRidDec") = RigaCellaH("AppCambioRidDec")
                End If

                ' Override formulas whose Formula is null are ignored, so they cannot clear a
                ' local formula.
                RigheFormula = FormuleHolding.SelectRow("PosRiga=" & RigaCellaH("PosRiga") & " AND PosCol=" & RigaCellaH("PosCol") & " AND Formula Not Is Null")
                For Each RigaFormulaH In RigheFormula
                    ' Local formulas are keyed by position and TipoFormula: a match has its text
                    ' overwritten, otherwise a row is added; an override of TipoFormula 2 at row
                    ' 3, column 4 with no local counterpart becomes a new formula row.
                    RigheFormulaLoc = TabellaFormule.SelectRow("PosRiga=" & RigaFormulaH("PosRiga") & " AND PosCol=" & RigaFormulaH("PosCol") & " AND TipoFormula=" & RigaFormulaH("TipoFormula"))
                    If RigheFormulaLoc.Length = 0 Then
                        NRiga = TabellaFormule.GetDataTable.NewRow
                        NRiga("Codice") = TabellaFormule("Codice")
                        NRiga("PosRiga") = RigaFormulaH("PosRiga")
                        NRiga("PosCol") = RigaFormulaH("PosCol")
                        NRiga("TipoFormula") = RigaFormulaH("TipoFormula")
                        NRiga("Formula") = RigaFormulaH("Formula")
                        TabellaFormule.GetDataTable.Rows.Add(NRiga)
                    Else
                        RigheFormulaLoc(0)("Formula") = RigaFormulaH("Formula")
                    End If
                Next
            End If
        Next
        ' Both saves happen once, after every override is applied; cells are saved before
        ' formulas.
        TabellaCelle.Update()
        TabellaFormule.Update()
    End Sub
    ''' <summary>
    ''' Replaces all row and column definitions of the local table with the reference table's; the
    ''' delete comes first so no old entries remain, and the local code fills the first column of
    ''' each copied row.
    ''' </summary>
    Private Sub AggiornaRC(ByVal CodiceTabella As Integer, ByVal CodiceStrTabella As Integer)
        Dim cmd As New AppDbCommand(myEnv.EnvConnLocal.Conn.ProviderType)
        cmd.Connection = myEnv.EnvConnLocal.Conn
        cmd.CommandText = "DELETE FROM TabelleRigheCol WHERE Codice=" & CodiceTabella.ToString

        cmd.ExecuteNonQuery()
        cmd.CommandText = "INSERT INTO TabelleRigheCol SELECT " & CodiceTabella.ToString & ", Tipo, Posizione, CodStile, Dimensione, NumeroDecimali, Sezione, TipoVisibilita, TipoContenuto, IndiceOrdinamento, AppCambioRidDec, Bordo, Allineamento FROM " & _
            myEnv.EnvConnGlobal.Conn.Database & ".dbo.TabelleRigheCol WHERE Codice=" & CodiceStrTabella.ToString
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Inserts one reference cell and its content into the local table under CodiceTabella, reading
    ''' both from the global database.
    ''' </summary>
    Private Sub CopiaCella(ByVal CodiceTabella As Integer, ByVal CodiceStrTabella As Integer, ByVal Riga As Integer, ByVal Colonna As Integer, ByVal TipoCella As Integer)
        Dim cmd As New AppDbCommand(myEnv.EnvConnLocal.Conn.ProviderType)
        cmd.Connection = myEnv.EnvConnLocal.Conn

        cmd.CommandText = "INSERT INTO TabelleCelle SELECT " & CodiceTabella.ToString & ",PosRiga,PosCol,TipoContenuto,CodStile,NumeroDecimali,AppCambioRidDec,Bordo,Allineamento FROM " & _
                    myEnv.EnvConnGlobal.Conn.Database & ".dbo.TabelleCelle WHERE Codice=" & CodiceStrTabella.ToString & " AND PosRiga=" & Riga.ToString & " AND PosCol=" & Colonna.ToString
        cmd.ExecuteNonQuery()
        ' Type 1 copies text content; every other type, formula cells included, copies numeric
        ' content.
        If TipoCella = 1 Then
            cmd.CommandText = "INSERT INTO TabelleCelleContTesto SELECT " & CodiceTabella.ToString & ",PosRiga,PosCol,CodTraduzione,Contenuto FROM " & myEnv.EnvConnGlobal.Conn.Database & ".dbo.TabelleCelleContTesto WHERE Codice=" & CodiceStrTabella.ToString & " AND PosRiga=" & Riga.ToString & " AND PosCol=" & Colonna.ToString
            cmd.ExecuteNonQuery()
        Else
            cmd.CommandText = "INSERT INTO TabelleCelleContNum SELECT " & CodiceTabella.ToString & ",PosRiga,PosCol,Valore1,Valore2 FROM " & myEnv.EnvConnGlobal.Conn.Database & ".dbo.TabelleCelleContNum WHERE Codice=" & CodiceStrTabella.ToString & " AND PosRiga=" & Riga.ToString & " AND PosCol=" & Colonna.ToString
            cmd.ExecuteNonQuery()
        End If

    End Sub

    ''' <summary>
    ''' Copies values from local table OldCodiceTabella to local table CodiceTabella by matching
    ''' cell labels rather than positions, so a value follows its label even if it sits elsewhere.
    ''' All writes go through direct SQL statements; the loaded objects are never saved.
    ''' </summary>
    Public Sub AggiornaCelleTabellaByEtichette(ByVal OldCodiceTabella As Integer, ByVal CodiceTabella As Integer)
        ' "Tabella origine" e "Tabella Destinazione" sono i nomi con cui in seguito si farà riferimento al
        ' punto da cui copiare e al punto su cui incollare le celle (e/o Etichette) rispettivamente.
        Dim CmdSql As New AppDbCommand(myEnv.EnvConnLocal.Conn.ProviderType)
        CmdSql.Connection = myEnv.EnvConnLocal.Conn
        ' Istanzio e carico oggetto contenente etichetta e posizione delle varie celle presenti nel PC 
        ' in Tabella origine.
        Dim EtichetteTabOrigine As New TabelleCelleEtichette(myEnv.EnvConnLocal.Conn, "TabelleCelle", OldCodiceTabella)
        EtichetteTabOrigine.GetTable()

        ' Istanzio e carico oggette contentente tutte le celle (non solo quelle con etichette) di Tabella 
        ' origine.
        Dim CelleTabOrigine As New AppDBBaseClass.TabelleCelle(myEnv.EnvConnLocal.Conn, "OldTabelleCelle")
        CelleTabOrigine.WhereString = "Codice=" & OldCodiceTabella
        CelleTabOrigine.GetTable()

        ' Istanzio e carico oggetto numerico con celle (solo) numeriche di Tabella origine.
        Dim CNumOld As New TabelleCelleContNum(myEnv.EnvConnLocal.Conn, "OldTabelleCelleContNum")
        CNumOld.WhereString = "Codice=" & OldCodiceTabella
        CNumOld.GetTable()

        ' Istanzio e carico oggetto testuale con celle (solo) testuali di Tabella origine.
        Dim CTextOld As New TabelleCelleContTesto(myEnv.EnvConnLocal.Conn, "OldTabelleCelleContTesto")
        CTextOld.WhereString = "Codice=" & OldCodiceTabella
        CTextOld.GetTable()

        ' Istanzio e carico oggetto con etichette e informazioni di posizione di Tabella destinazione.
        Dim EtichetteTabDest As New TabelleCelleEtichette(myEnv.EnvConnLocal.Conn, "OldTabelleCelle", CodiceTabella)
        EtichetteTabDest.GetTable()

        Dim Cella As New AppDBBaseClass.TabelleCelle(myEnv.EnvConnLocal.Conn, "TabelleCelle")
        Cella.WhereString = "Codice=" & CodiceTabella
        Cella.GetTable()

        Dim Etichette As DataRow
        Dim EtichetteArray() As DataRow
        Dim CelleArray() As DataRow
        Dim CellaArray() As DataRow
        ' Source labels drive the loop; a label found only in the destination is left unchanged.
        For Each Etichette In EtichetteTabOrigine.GetDataTable.Rows
            ' Single quotes are doubled so a label such as L'utile stays a valid filter literal;
            ' only the first destination label with that text is used.
            EtichetteArray = EtichetteTabDest.SelectRow("Etichetta = '" & Replace(Etichette.Item("Etichetta"), "'", "''") & "'")
            If EtichetteArray.Length > 0 Then
                ' The source label's position must hold a cell, otherwise the label is skipped.
                CelleArray = CelleTabOrigine.SelectRow("PosRiga=" & Etichette.Item("PosRiga") & " AND PosCol=" & Etichette.Item("PosCol"))
                If CelleArray.Length > 0 Then
                    CellaArray = Cella.SelectRow("PosRiga=" & EtichetteArray(0).Item("PosRiga") & " AND PosCol=" & EtichetteArray(0).Item("PosCol"))
                    If CellaArray.Length > 0 Then
                        ' An existing destination cell is updated only when its content type
                        ' equals the source's; with differing types nothing is copied.
                        If CellaArray(0).Item("TipoContenuto") = CelleArray(0).Item("TipoContenuto") Then
                            ' Only numeric and formula cells get their values copied, so an
                            ' existing text cell keeps its text.
                            If CellaArray(0).Item("TipoContenuto") = DETabellaCelle.TipiContenuto.Formula Or CellaArray(0).Item("TipoContenuto") = DETabellaCelle.TipiContenuto.Numero Then
                                Dim NumAdo() As DataRow = CNumOld.SelectRow("PosRiga=" & Etichette.Item("PosRiga") & " AND PosCol=" & Etichette.Item("PosCol"))
                                If NumAdo.Length > 0 Then
                                    ' DBNull or empty values become the SQL literal null, and
                                    ' decimal commas become dots, so a Valore1 shown as 1234,5 is
                                    ' written as 1234.5.
                                    Dim Valore1Str As String = IIf(NumAdo(0).Item("Valore1") & "" = "", "null", NumAdo(0).Item("Valore1").ToString.Replace(",", "."))
                                    Dim Valore2Str As String = IIf(NumAdo(0).Item("Valore2") & "" = "", "null", NumAdo(0).Item("Valore2").ToString.Replace(",", "."))
                                    CmdSql.CommandText = "UPDATE TabelleCelleContNum SET Valore1 = " & Valore1Str & _
                                                         ", Valore2 = " & Valore2Str & " WHERE Codice = " & CodiceTabella & _
                                                         " AND PosRiga=" & EtichetteArray(0).Item("PosRiga") & " AND PosCol=" & EtichetteArray(0).Item("PosCol")
                                    CmdSql.ExecuteNonQuery()
                                End If
                            Else

                            End If
                        End If
                    Else
                        ' A missing destination cell is created at the destination label's
                        ' position with the source's content type, decimals and AppCambioRidDec;
                        ' style, border and alignment are not copied.
                        CmdSql.CommandText = "INSERT INTO TabelleCelle (Codice, PosRiga, PosCol, TipoContenuto, NumeroDecimali, AppCambioRidDec) " & _
                                                    "VALUES (" & CodiceTabella & "," & EtichetteArray(0).Item("PosRiga") & "," & EtichetteArray(0).Item("PosCol") & _
                                                    "," & CelleArray(0).Item("TipoContenuto") & "," & CelleArray(0).Item("NumeroDecimali") & ",'" & CelleArray(0).Item("AppCambioRidDec") & "')"
                        CmdSql.ExecuteNonQuery()
                        ' Text cells copy their text content and any other type copies numeric
                        ' content, both read from the source position in the same database.
                        If CelleArray(0).Item("TipoContenuto") = DETabellaCelle.TipiContenuto.Testo Then
                            CmdSql.CommandText = "INSERT INTO TabelleCelleContTesto " & _
                                                 "SELECT " & CodiceTabella & "," & EtichetteArray(0).Item("PosRiga") & "," & EtichetteArray(0).Item("PosCol") & ", " & _
                                                 "CodTraduzione, " & "Contenuto " & _
                                                 "FROM TabelleCelleContTesto WHERE Codice= " & OldCodiceTabella & " AND PosRiga=" & Etichette.Item("PosRiga") & " AND PosCol=" & Etichette.Item("PosCol")
                            CmdSql.ExecuteNonQuery()
                        Else
                            CmdSql.CommandText = "INSERT INTO TabelleCelleContNum " & _
                                                 "SELECT " & CodiceTabella & "," & EtichetteArray(0).Item("PosRiga") & "," & EtichetteArray(0).Item("PosCol") & _
                                                 ", Valore1, Valore2 " & _
                                                 "FROM TabelleCelleContNum WHERE Codice=" & OldCodiceTabella.ToString & " AND PosRiga=" & Etichette.Item("PosRiga") & " AND PosCol=" & Etichette.Item("PosCol")
                            CmdSql.ExecuteNonQuery()
                        End If
                    End If
                End If
            End If
        Next
    End Sub


End Class
End Namespace
