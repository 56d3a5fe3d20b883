' Manages balance-sheet headers in the BilanciTeste table through the AppDbTable base class. The
' table is keyed on Codice and ordered by DescBilancio, and new rows get default values. The
' constructor captures the internal DataTable so that column changes raise PredefinitoChanged.
' Validating checks the default-balance (Predefinito) rule and uses the scope value set through
' Ambito beforehand to choose which rows and filters apply. Other methods fill a balance's detail
' tables from a structure, refresh its translation descriptions, copy a balance with all its
' detail tables, delete detail rows for the current Codice, and build a unique suffix for a copy's
' description from the rows already loaded.
Option Explicit On
Imports AppDb
Public Class BilanciTeste
    Inherits AppDbTable
    Public Enum CapitoliBilancio
        STATOPATRIMONIALE = 1
        CONTOECONOMICO = 2
    End Enum
    Public Enum ColonneBilancio
        Prima = 1
        Seconda = 2
    End Enum
    ''' <summary>
    ''' Stored in Ambito: 0 is the company's own balance.
    ''' </summary>
    Public Enum TipoAmbito
        AmbitoIndividuale = 0
    End Enum
    ''' <summary>
    ''' Raised by the ColumnChanged handler whenever the Predefinito column of any row in the
    ''' captured internal table changes, including on rows not yet saved.
    ''' </summary>
    Public Event PredefinitoChanged()
    ''' <summary>
    ''' Captured once in the constructor from GetIntDataTable. WithEvents is what lets
    ''' CurrTable_ColumnChanged receive its column events.
    ''' </summary>
    Private WithEvents CurrTable As DataTable

    ''' <summary>
    ''' Kept from the constructor because the same-database CopyBilancio reads its ProviderType and
    ''' the copyName overload of CopyBilancio writes the copy through it.
    ''' </summary>
    Dim prvDataAdapterConn As AppDbConnection
    ''' <summary>
    ''' Starts at 0, which sends Validating down the branch that checks every loaded row. Any other
    ''' value checks only the current record against rows with Ambito = 1.
    ''' </summary>
    Dim _Ambito As Integer = 0
    ''' <summary>
    ''' Sets up table, key and order before anything reads the internal table. The defaults apply
    ''' because LoadDefaultValue is True, so a new balance starts not default ('F') and unlocked,
    ''' with Tipo and DivisaPercRif set to 1 and DecimaliPerc to 2.
    ''' </summary>
    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "BilanciTeste"
        KeyFieldsList = "Codice"
        OrderFieldsList = "DescBilancio"
        CurrTable = GetIntDataTable()
        prvDataAdapterConn = DataAdapterConn
        LoadDefaultValue = True
        Me.DefaultValues("Predefinito") = "F"
        Me.DefaultValues("Tipo") = CShort(1)
        Me.DefaultValues("DivisaPercRif") = CShort(1)
        Me.DefaultValues("DecimaliPerc") = 2
        Me.DefaultValues("BloccaBilancio") = "F"
        ' -1: a balance that no holding made.
        Me.DefaultValues("CodHolding") = -1
    End Sub
    ''' <summary>
    ''' Runs the base setup first, then restricts the table to one period. The PeriodoID is passed
    ''' as the first positional parameter matching the ? in the where clause.
    ''' </summary>
    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal PeriodoID As Integer)
        Me.New(DataAdapterConn, Name)
        WhereString = "Periodo = ?"
        Param(0) = PeriodoID
    End Sub
    ''' <summary>
    ''' Gives callers read-only access to the base FROM clause. Inside the class, assignments go
    ''' through MyBase.FromString.
    ''' </summary>
    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property
    ''' <summary>
    ''' Write-only, so it must be set before Validating runs if a scope other than 0 is wanted.
    ''' </summary>
    Public WriteOnly Property Ambito() As Integer
        Set(ByVal Value As Integer)
            _Ambito = Value
        End Set
    End Property
    Public Function GetDataTable() As DataTable
        Return Me.GetIntDataTable
    End Function
    Public Sub GetTableSchema()
        MyBase.GetTableSchema()
    End Sub
    ''' <summary>
    ''' Appends a new row to the internal table and copies into it, by column name, each value whose
    ''' column exists in both tables. Columns the source lacks keep the new row's initial values.
    ''' The row is added, not merged, so it counts as an insert on the next update.
    ''' </summary>
    Public Sub CopyRowData(ByRef Data As System.Data.DataRow)
        Dim ColDest As DataColumn
        Dim DestRow As DataRow
        Dim Columns As DataColumnCollection
        ' Loads the schema when the internal table has no columns yet; otherwise the loop below
        ' would find nothing to copy into.
        If GetIntDataTable.Columns.Count <= 0 Then MyBase.GetTableSchema()
        If Data.Table Is Nothing Then Exit Sub
        Columns = Data.Table.Columns
        DestRow = GetIntDataTable.NewRow
        For Each ColDest In GetIntDataTable.Columns
            If Columns.Contains(ColDest.ColumnName) Then
                DestRow(ColDest.ColumnName) = Data(ColDest.ColumnName)
            End If
        Next
        GetIntDataTable.Rows.Add(DestRow)
    End Sub
    ''' <summary>
    ''' Only the Predefinito column triggers the event; changes to any other column are ignored.
    ''' </summary>
    Private Sub CurrTable_ColumnChanged(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs) Handles CurrTable.ColumnChanged
        If e.Column.ColumnName = "Predefinito" Then
            RaiseEvent PredefinitoChanged()
        End If
    End Sub

    ''' <summary>
    ''' Returns False with ErrorCode 1 when a balance is not default and no other balance of the
    ''' same CodStruttura and Tipo (and, if consolidated, the same CodHolding) is default. Example:
    ''' two rows with CodStruttura 5, Tipo 1, both 'F': the first finds no other default and is not
    ''' 'T' itself, so validation fails. If one of them is 'T', the 'F' row finds it and the 'T' row
    ''' passes on its own flag.
    ''' </summary>
    Public Overrides Function Validating() As Object
        Dim correct As Object
        Dim Where As String
        Dim rows() As DataRow
        Dim Row As DataRow
        ErrorCode = 0
        correct = True
        If _Ambito = 0 Then
            ' Copies the rows into a separate list so that the unsaved current row can be added to
            ' the check without touching the DataTable.
            Dim Righe As New ArrayList(GetIntDataTable.Rows)
            ' A new statement joins the table only once it is saved, so it is checked as well.
            If Not GetCurrentRow() Is Nothing AndAlso GetCurrentRow.RowState = DataRowState.Detached AndAlso GetCurrentRow.HasVersion(DataRowVersion.Proposed) Then Righe.Add(GetCurrentRow)
            For Each Row In Righe
                ' A null PerConsolidare counts as 'F'. That branch also accepts a null Ambito as
                ' scope 0, while the consolidation branch requires Ambito = 0 exactly.
                If Row("PerConsolidare") Is System.DBNull.Value OrElse Row("PerConsolidare") = "F" Then
                    ' Codice, CodStruttura and Tipo are inlined without quotes, so they must hold
                    ' numbers for DataTable.Select to parse the filter. Codice <> excludes the row
                    ' itself from the search.
                    Where = "(Ambito = 0 OR Ambito IS NULL) AND (PerConsolidare = 'F' OR PerConsolidare IS NULL) AND Predefinito = 'T' AND Codice <> " & Row("Codice") & " AND CodStruttura = " & Row("CodStruttura") & " AND Tipo = " & Row("Tipo")
                    rows = GetIntDataTable.Select(Where)
                Else
                    ' For consolidation balances, only a default of the same holding counts, so
                    ' each CodHolding needs its own default per structure and type.
                    Where = "Ambito = 0 AND PerConsolidare = 'T' AND CodHolding = " & Row("CodHolding") & " AND Predefinito = 'T' AND Codice <> " & Row("Codice") & " AND CodStruttura = " & Row("CodStruttura") & " AND Tipo = " & Row("Tipo")
                    rows = GetIntDataTable.Select(Where)
                End If
                ' A row passes when another default exists or when it is the default itself; the
                ' loop stops at the first failing row.
                If rows.Length = 0 Then
                    If Row("Predefinito") <> "T" Then
                        ErrorCode = 1
                        correct = False
                        Exit For
                    End If
                End If
            Next
        Else
            ' Reads the current record through Me(...) instead of looping, and matches only rows
            ' whose Ambito is exactly 1.
            If Me("PerConsolidare") Is System.DBNull.Value OrElse Me("PerConsolidare") = "F" Then
                Where = "Ambito = 1 AND (PerConsolidare = 'F' OR PerConsolidare IS NULL) AND Predefinito = 'T' AND Codice <> " & Me("Codice") & " AND CodStruttura = " & Me("CodStruttura") & " AND Tipo = " & Me("Tipo")
                rows = GetIntDataTable.Select(Where)

            Else
                Where = "Ambito = 1 AND PerConsolidare = 'T' AND CodHolding = " & Me("CodHolding") & " AND Predefinito = 'T' AND Codice <> " & Me("Codice") & " AND CodStruttura = " & Me("CodStruttura") & " AND Tipo = " & Me("Tipo")
                rows = GetIntDataTable.Select(Where)
            End If
            If rows.Length = 0 Then
                If Me("Predefinito") <> "T" Then
                    ErrorCode = 1
                    correct = False
                End If
            End If
        End If
        ' Returns a boxed Boolean, because the overridden signature returns Object.
        Return (correct)
    End Function

    ''' <summary>
    ''' Replaces the Descrizione of this balance's BilanciTraduzioni rows with the exception
    ''' descriptions defined for its structure. The structure is read through GlobalConn and the
    ''' translations through LocalConn. It uses Codice and CodStruttura of the current record.
    ''' Translation rows with no matching exception keep their text.
    ''' </summary>
    Public Sub UpdateRigheBilancioTradEcc(ByRef GlobalConn As AppDbConnection, ByRef LocalConn As AppDbConnection)
        Dim StruttureRigheTradEcc As New AppDbLGTable(GlobalConn, "Sorgente")
        Dim BilanciTraduzioni As New BilanciTraduzioni(LocalConn, "BilanciTraduzioni")
        Dim rows() As DataRow
        BilanciTraduzioni.WhereString = "BilancioID = " & Me("Codice").ToString
        BilanciTraduzioni.GetTable()

        ' The inner join keeps only exceptions that also exist as ordinary structure translations
        ' with the same four key values.
        StruttureRigheTradEcc.FromString = "StruttureRigheTradEcc INNER JOIN StruttureRigheTrad ON StruttureRigheTradEcc.Codice = StruttureRigheTrad.Codice AND StruttureRigheTradEcc.Conto = StruttureRigheTrad.Conto AND StruttureRigheTradEcc.SottoConto = StruttureRigheTrad.SottoConto AND StruttureRigheTradEcc.CodTraduzione = StruttureRigheTrad.CodTraduzione"
        StruttureRigheTradEcc.FieldsNameList = "StruttureRigheTradEcc.Codice,StruttureRigheTradEcc.Conto,StruttureRigheTradEcc.SottoConto,StruttureRigheTradEcc.CodTraduzione,StruttureRigheTradEcc.Descrizione"
        StruttureRigheTradEcc.WhereString = "StruttureRigheTradEcc.Codice = " & Me("CodStruttura").ToString
        StruttureRigheTradEcc.GetTable()
        StruttureRigheTradEcc.MoveToFirst()

        While StruttureRigheTradEcc.NoMoreRows = False

            ' Matches on Conto, Sottoconto and CodTraduzione; Conto and Sottoconto are compared as
            ' text and CodTraduzione as a number. When several rows match, only the first is
            ' updated.
            rows = BilanciTraduzioni.GetDataTable.Select("Conto = '" & StruttureRigheTradEcc("Conto") & "' And Sottoconto = '" & StruttureRigheTradEcc("Sottoconto") & "' And CodTraduzione = " & StruttureRigheTradEcc("CodTraduzione"))
            If rows.Length > 0 Then
                rows(0)("Descrizione") = StruttureRigheTradEcc("Descrizione")
            End If


            StruttureRigheTradEcc.GetNextRow()
        End While

        ' A single Update after the loop writes every changed description at once.
        BilanciTraduzioni.Update()

    End Sub
    ''' <summary>
    ''' Builds the detail of balance BilancioID from structure CodStruttura in three AppendFrom
    ''' passes: lines into BilanciRighe, then translations into BilanciTraduzioni, then formulas
    ''' into BilanciFormule. One source and one destination object are reused by changing their
    ''' FROM, field list and where clause before each pass.
    ''' </summary>
    Public Sub InsertRigheBilancio(ByRef SorgenteConn As AppDbConnection, ByRef DestinazioneConn As AppDbConnection, ByVal VediInConsolidato As Boolean, ByVal BilancioID As Integer, ByVal CodStruttura As Integer)
        Dim Sorgente As New AppDbLGTable(SorgenteConn, "Sorgente")
        Dim Destinazione As AppDbLGTable

        Sorgente.FromString = "StruttureRighe"
        ' Adds the target BilancioID as a constant column and starts Importo, ImportoSD, Cambio
        ' and Percentuale at 0 for the new balance.
        Sorgente.FieldsNameList = "*, " & BilancioID.ToString & " AS BilancioID, 0 AS Importo, 0 AS ImportoSD, 0 AS Cambio, 0 AS Percentuale"
        ' When VediInConsolidato is False, only structure lines flagged VediInConsolid = 'F' are
        ' copied. Both IIf arguments are constant strings, so evaluating both costs nothing.
        Sorgente.WhereString = "Codice = " & CodStruttura.ToString & IIf(VediInConsolidato, "", " AND VediInConsolid = 'F'")

        Destinazione = New AppDbLGTable(DestinazioneConn, "Destinazione")
        Destinazione.FromString = "BilanciRighe"
        Destinazione.AppendFrom(Sorgente)

        ' Joining on Codice, Conto and Sottoconto restricts the translations to lines that exist
        ' in the structure, so the same VediInConsolid filter can apply to them.
        Sorgente.FromString = "StruttureRighe INNER JOIN StruttureRigheTrad ON StruttureRighe.Codice = StruttureRigheTrad.Codice AND StruttureRighe.Conto = StruttureRigheTrad.Conto AND StruttureRighe.Sottoconto = StruttureRigheTrad.Sottoconto"
        Sorgente.FieldsNameList = "*, " & BilancioID.ToString & " AS BilancioID"
        Sorgente.WhereString = "StruttureRigheTrad.Codice = " & CodStruttura.ToString & IIf(VediInConsolidato, "", " AND StruttureRighe.VediInConsolid = 'F'")

        Destinazione.FromString = "BilanciTraduzioni"
        Destinazione.AppendFrom(Sorgente)

        ' Formulas follow the same join and filter, so they cover the same set of lines as the
        ' translations.
        Sorgente.FromString = "StruttureRighe INNER JOIN StruttureRigheForm ON StruttureRighe.Codice = StruttureRigheForm.Codice AND StruttureRighe.Conto = StruttureRigheForm.Conto AND StruttureRighe.Sottoconto = StruttureRigheForm.Sottoconto"
        Sorgente.FieldsNameList = "*, " & BilancioID.ToString & " AS BilancioID"
        Sorgente.WhereString = "StruttureRigheForm.Codice = " & CodStruttura.ToString & IIf(VediInConsolidato, "", " AND StruttureRighe.VediInConsolid = 'F'")

        Destinazione.FromString = "BilanciFormule"
        Destinazione.AppendFrom(Sorgente)

        Sorgente.Dispose()
        Sorgente = Nothing
        Destinazione.Dispose()
        Destinazione = Nothing
    End Sub

    ''' <summary>
    ''' When both database codes match, it copies with four INSERT ... SELECT statements run through
    ''' DestinazioneConn. Otherwise it delegates to the overload that reads through SorgenteConn and
    ''' appends through DestinazioneConn. In both paths the copy gets Codice as its new key, the
    ''' given Periodo and the given Predefinito.
    ''' </summary>
    Public Sub CopyBilancio(ByVal CodDBSorgente As Integer, ByRef SorgenteConn As AppDbConnection, ByVal CodDBDestinazione As Integer, ByRef DestinazioneConn As AppDbConnection, ByVal BilancioID As Integer, ByVal Codice As Integer, ByVal Periodo As Integer, ByVal Predefinito As String)
        If CodDBSorgente = CodDBDestinazione Then
            Dim Comm As New AppDbCommand(prvDataAdapterConn.ProviderType)
            Comm.Connection = DestinazioneConn

            With Comm
                ' Each INSERT ... SELECT maps values by position: the header and row inserts
                ' name their columns, as the tables have more than the copy carries; the two
                ' below list them all in table order. The header is inserted first, then its
                ' detail rows under the new Codice.
                .CommandText = "INSERT INTO BilanciTeste (Codice, DescBilancio, CodStruttura, TipoCE, CodTradDef, Tipo, Periodo, CodPrimaDivisa, ArrotondaPD, DecimaliContoPD, DecimaliSottocontoPD, CodSecondaDivisa, ArrotondaSD, DecimaliContoSD, DecimaliSottocontoSD, DivisaPercRif, DecimaliPerc, Intercompany, SommaIntercompany, Predefinito, Origine, CodHolding, Ambito, PerConsolidare) SELECT " & Codice & " AS Codice, DescBilancio, CodStruttura, TipoCE, CodTradDef, Tipo, " _
                & Periodo & " AS Periodo, CodPrimaDivisa, ArrotondaPD, DecimaliContoPD, DecimaliSottocontoPD, CodSecondaDivisa, ArrotondaSD, DecimaliContoSD, DecimaliSottocontoSD, DivisaPercRif, DecimaliPerc, Intercompany, SommaIntercompany, '" & Replace(Predefinito, "'", "''") _
                & "' AS  Predefinito, Origine, CodHolding, Ambito, PerConsolidare FROM BilanciTeste WHERE Codice = " & BilancioID.ToString
                ' Codice and Periodo are inlined as numbers. Predefinito is inlined as a string
                ' literal with its apostrophes doubled, so a value such as T is stored unchanged.
                .ExecuteNonQuery()
                .CommandText = "INSERT INTO BilanciRighe (BilancioID,Conto,Sottoconto,NaturaConto,TipoConto,Parametro,Importo,ImportoSD,Cambio,Decimali,DecimaliSD,Percentuale,Escludi,Rettifiche,Somma,CodStile,ContoEsterno,ColonnaStampa,GruppoStampa,VediInConsolid) SELECT " & Codice.ToString & " AS BilancioID,Conto,Sottoconto,NaturaConto,TipoConto,Parametro,Importo,ImportoSD,Cambio,Decimali,DecimaliSD,Percentuale,Escludi,Rettifiche,Somma,CodStile,ContoEsterno,ColonnaStampa,GruppoStampa,VediInConsolid FROM BilanciRighe WHERE BilancioID = " & BilancioID.ToString
                .ExecuteNonQuery()
                .CommandText = "INSERT INTO BilanciFormule SELECT " & Codice.ToString & " AS BilancioID, Conto, SottoConto, Tipo, Formula FROM BilanciFormule WHERE BilancioID = " & BilancioID.ToString
                .ExecuteNonQuery()
                .CommandText = "INSERT INTO BilanciTraduzioni SELECT " & Codice.ToString & " AS BilancioID, Conto, SottoConto, CodTraduzione, Descrizione FROM BilanciTraduzioni WHERE BilancioID = " & BilancioID.ToString
                .ExecuteNonQuery()
            End With
        Else
            CopyBilancio(SorgenteConn, DestinazioneConn, BilancioID, Codice, Periodo, Predefinito)
        End If
    End Sub
    ''' <summary>
    ''' Copies header, lines, translations and formulas in that order. Each SELECT replaces the key
    ''' column with the constant Codice, so every copied detail row points at the new header; the
    ''' header also gets the new Periodo and Predefinito.
    ''' </summary>
    Public Sub CopyBilancio(ByRef SorgenteConn As AppDbConnection, ByRef DestinazioneConn As AppDbConnection, ByVal BilancioID As Integer, ByVal Codice As Integer, ByVal Periodo As Integer, ByVal Predefinito As String)
        Dim Sorgente As New AppDbLGTable(SorgenteConn, "Sorgente")
        Dim Destinazione As AppDbLGTable
        Sorgente.FromString = "BilanciTeste"
        Sorgente.FieldsNameList = Codice.ToString & " AS Codice,DescBilancio,CodStruttura,TipoCE,CodTradDef,Tipo," & Periodo.ToString & " AS Periodo,CodPrimaDivisa,ArrotondaPD,DecimaliContoPD,DecimaliSottocontoPD,CodSecondaDivisa,ArrotondaSD,DecimaliContoSD,DecimaliSottocontoSD,DivisaPercRif,DecimaliPerc,Intercompany,SommaIntercompany,'" & Replace(Predefinito, "'", "''") & "' AS Predefinito,Origine,CodHolding,Ambito,PerConsolidare"
        Sorgente.WhereString = "Codice = " & BilancioID.ToString

        Destinazione = New AppDbLGTable(DestinazioneConn, "Destinazione")
        Destinazione.FromString = "BilanciTeste"
        Destinazione.AppendFrom(Sorgente)

        Sorgente.FromString = "BilanciRighe"
        Sorgente.FieldsNameList = Codice.ToString & " AS BilancioID,Conto,Sottoconto,NaturaConto,TipoConto,Parametro,Importo,ImportoSD,Cambio,Decimali,DecimaliSD,Percentuale,Escludi,Rettifiche,Somma,CodStile,ContoEsterno,ColonnaStampa,GruppoStampa,VediInConsolid"
        Sorgente.WhereString = "BilancioID = " & BilancioID.ToString

        Destinazione.FromString = "BilanciRighe"
        Destinazione.AppendFrom(Sorgente)

        Sorgente.FromString = "BilanciTraduzioni"
        Sorgente.FieldsNameList = Codice.ToString & " AS BilancioID,Conto,SottoConto,CodTraduzione,Descrizione"
        Sorgente.WhereString = "BilancioID = " & BilancioID.ToString

        Destinazione.FromString = "BilanciTraduzioni"
        Destinazione.AppendFrom(Sorgente)

        Sorgente.FromString = "BilanciFormule"
        Sorgente.FieldsNameList = Codice.ToString & " AS BilancioID,Conto,SottoConto,Tipo,Formula"
        Sorgente.WhereString = "BilancioID = " & BilancioID.ToString

        Destinazione.FromString = "BilanciFormule"
        Destinazione.AppendFrom(Sorgente)

        Sorgente.Dispose()
        Sorgente = Nothing
        Destinazione.Dispose()
        Destinazione = Nothing
    End Sub
    ''' <summary>
    ''' Works like the two-connection copy, but always writes through the connection given to the
    ''' constructor and appends copyName to the description. Example: DescBilancio "Budget" with the
    ''' suffix " - Copia (0)" from GetAppendCopyName becomes "Budget - Copia (0)".
    ''' </summary>
    Public Sub CopyBilancio(ByRef SorgenteConn As AppDbConnection, ByVal BilancioID As Integer, ByVal Codice As Integer, ByVal Periodo As Integer, ByVal Predefinito As String, ByVal copyName As String)
        Dim Sorgente As New AppDbLGTable(SorgenteConn, "Sorgente")
        Dim Destinazione As AppDbLGTable
        Sorgente.FromString = "BilanciTeste"
        ' The suffix is joined to the source description with the SQL + operator, after its
        ' apostrophes are doubled.
        Sorgente.FieldsNameList = Codice.ToString & " AS Codice,DescBilancio + '" & Replace(copyName, "'", "''") & "' AS DescBilancio,CodStruttura,TipoCE,CodTradDef,Tipo," & Periodo.ToString & " AS Periodo,CodPrimaDivisa,ArrotondaPD,DecimaliContoPD,DecimaliSottocontoPD,CodSecondaDivisa,ArrotondaSD,DecimaliContoSD,DecimaliSottocontoSD,DivisaPercRif,DecimaliPerc,Intercompany,SommaIntercompany,'" & Replace(Predefinito, "'", "''") & "' AS Predefinito,Origine,CodHolding,Ambito,PerConsolidare"
        Sorgente.WhereString = "Codice = " & BilancioID.ToString

        Destinazione = New AppDbLGTable(prvDataAdapterConn, "Destinazione")
        Destinazione.FromString = "BilanciTeste"
        Destinazione.AppendFrom(Sorgente)

        Sorgente.FromString = "BilanciRighe"
        Sorgente.FieldsNameList = Codice.ToString & " AS BilancioID,Conto,Sottoconto,NaturaConto,TipoConto,Parametro,Importo,ImportoSD,Cambio,Decimali,DecimaliSD,Percentuale,Escludi,Rettifiche,Somma,CodStile,ContoEsterno,ColonnaStampa,GruppoStampa,VediInConsolid"
        Sorgente.WhereString = "BilancioID = " & BilancioID.ToString

        Destinazione.FromString = "BilanciRighe"
        Destinazione.AppendFrom(Sorgente)

        Sorgente.FromString = "BilanciTraduzioni"
        Sorgente.FieldsNameList = Codice.ToString & " AS BilancioID,Conto,SottoConto,CodTraduzione,Descrizione"
        Sorgente.WhereString = "BilancioID = " & BilancioID.ToString

        Destinazione.FromString = "BilanciTraduzioni"
        Destinazione.AppendFrom(Sorgente)

        Sorgente.FromString = "BilanciFormule"
        Sorgente.FieldsNameList = Codice.ToString & " AS BilancioID,Conto,SottoConto,Tipo,Formula"
        Sorgente.WhereString = "BilancioID = " & BilancioID.ToString

        Destinazione.FromString = "BilanciFormule"
        Destinazione.AppendFrom(Sorgente)

        Sorgente.Dispose()
        Sorgente = Nothing
        Destinazione.Dispose()
        Destinazione = Nothing
    End Sub

    ''' <summary>
    ''' Deletes from eight dependent tables every row whose BilancioID equals the current record's
    ''' Codice; the BilanciTeste header row itself is not removed here. A temporary table object
    ''' borrows the connection of this table's select command.
    ''' </summary>
    Public Sub DeleteRigheBilancio()
        Dim Comm As AppDb.AppDbCommand
        Dim Conn As AppDbConnection
        Dim TmpGlobalTb As AppDbTable
        Comm = GetIntDataAdapter().SelectCommand()
        Conn = Comm.Connection
        TmpGlobalTb = New AppDbTable(Conn, "DeleteDettaglioBilancio")
        Comm.Connection = Conn
        With TmpGlobalTb
            ' Deletes are driven by the where clause rather than by a key index. A single
            ' BilancioID=? clause is reused for every table, so each table needs a BilancioID
            ' column.
            .UseIndexForUpdate = False
            .UseWhereForUpdate = True
            .ParameterType = AppDbTable.ParameterTypeAvaiable.EXTERNAL
            .FromString = "BilanciFormule"
            .WhereString = "BilancioID=?"
            ' The parameter is reassigned before each ExecDirectCommand, always with the same
            ' Codice.
            .Param(0) = Me("Codice")
            .ExecDirectCommand(AppDbTable.AvaiableOperationType.DB_DELETE)
            .FromString = "BilanciTraduzioni"
            .Param(0) = Me("Codice")
            .ExecDirectCommand(AppDbTable.AvaiableOperationType.DB_DELETE)
            .FromString = "BilanciRighe"
            .Param(0) = Me("Codice")
            .ExecDirectCommand(AppDbTable.AvaiableOperationType.DB_DELETE)
            .FromString = "BilanciRigheRettificate"
            .Param(0) = Me("Codice")
            .ExecDirectCommand(AppDbTable.AvaiableOperationType.DB_DELETE)
            .FromString = "RettificheTeste"
            .Param(0) = Me("Codice")
            .ExecDirectCommand(AppDbTable.AvaiableOperationType.DB_DELETE)
            .FromString = "RettificheRighe"
            .Param(0) = Me("Codice")
            .ExecDirectCommand(AppDbTable.AvaiableOperationType.DB_DELETE)
            .FromString = "Intercompany"
            .Param(0) = Me("Codice")
            .ExecDirectCommand(AppDbTable.AvaiableOperationType.DB_DELETE)
            .FromString = "RegoleAggregazione"
            .Param(0) = Me("Codice")
            .ExecDirectCommand(AppDbTable.AvaiableOperationType.DB_DELETE)
            .Dispose()
        End With
    End Sub

    ''' <summary>
    ''' Reads RiclassificaBilSrc for one balance directly from the database and returns -1 when the
    ''' column is null.
    ''' </summary>
    Public Shared Function GetBilSrcRiclassifica(ByRef DataAdapterConn As AppDbConnection, ByVal BilancioID As Integer) As Integer

        Dim Result As Object

        Dim Comm As New AppDbCommand(DataAdapterConn.ProviderType)
        Comm.Connection = DataAdapterConn

        Comm.CommandText = "SELECT RiclassificaBilSrc FROM BilanciTeste WHERE Codice = " & BilancioID

        Result = Comm.ExecuteScalar()

        If Result Is System.DBNull.Value Then
            Return -1
        Else
            Return CInt(Result)
        End If

    End Function


    ''' <summary>
    ''' Returns the suffix that makes a copy's description unique among the loaded rows, or "" when
    ''' the description is null or not already present. Example: with "Budget" and "Budget - Copia
    ''' (0)" loaded, the counter stops at 1 and " - Copia (1)" is returned.
    ''' </summary>
    Public Function GetAppendCopyName(ByRef DataAdapterConn As AppDbConnection, ByVal BilancioID As Integer) As String

        Dim Result As Object
        Dim counter As Integer
        Dim Comm As New AppDbCommand(DataAdapterConn.ProviderType)


        Comm.Connection = DataAdapterConn

        Comm.CommandText = "SELECT DescBilancio FROM BilanciTeste WHERE Codice = " & BilancioID

        Result = Comm.ExecuteScalar()

        If Result Is System.DBNull.Value Then
            Return ""
        Else
            ' No suffix is needed when the original description is not among the loaded rows.
            If Not ExistsDescrBil(Result.ToString) Then
                Return ""
            End If

            counter = 0
            ' Counts up from 0 until the candidate description matches no loaded row.
            Do While ExistsDescrBil(Result.ToString & " - Copia" & " (" & counter.ToString & ")")

                counter = counter + 1
            Loop
            Return " - Copia" & " (" & counter.ToString & ")"
        End If

    End Function

    ''' <summary>
    ''' Linear scan of the internal table that stops at the first exact match. Trovato is never set,
    ''' so the result is False when no row matches, including when the table is empty.
    ''' </summary>
    Public Function ExistsDescrBil(ByVal DescBilancio As String) As Boolean
        Dim Trovato As Boolean
        For Each Row As DataRow In GetIntDataTable.Rows
            If Row("DescBilancio") = DescBilancio Then
                Return True
            End If
        Next
        Return Trovato
    End Function

End Class
