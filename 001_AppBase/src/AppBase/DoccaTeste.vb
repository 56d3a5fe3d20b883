' Loads adjustment headers (RettificheTeste) and their lines (RettificheRighe) for one BilancioID
' and one adjustment group into in-memory tables, and writes edits back row by row. Each class
' sets the base table's FROM, field, key and WHERE strings in its constructor. Its Update then
' takes the changed rows, copies their values into the Param array of a separate AppDBBaseClass
' writer and runs one direct command per row. DERettificheTeste is linked to a DERettificheRighe
' through its public RettificheRighe field, so that Validating can check that a header's lines
' balance before anything is saved. DESelezionaRettifiche is a selection view of the headers with
' an extra Selezione flag and writes back only modified rows.
Namespace AppBase

''' <summary>
''' Line-level view of adjustments: each line is joined to its account translation for Descrizione,
''' to its header, and to the header type's group, so one instance shows the lines of a single
''' balance, translation and group.
''' </summary>
Public Class DERettificheRighe
    Inherits AppDB.AppDbTable

    ''' <summary>
    ''' Writer for RettificheRighe rows; Update fills its Param array and calls ExecDirectCommand
    ''' once per changed row.
    ''' </summary>
    Private wRettificheRighe As AppDBBaseClass.RettificheRighe

    Sub New(ByRef DataAdapterConn As AppDB.AppDbConnection, ByVal Name As String, _
                    ByVal BilancioID As Integer, ByVal CodTraduzione As Integer, _
                    ByVal GrupppoRettifiche As DERettificheTeste.GruppiRettifiche)
        MyBase.New(DataAdapterConn, Name)

        ' The join to BilanciTraduzioni matches on BilancioID, Conto and Sottoconto together. A
        ' line with no translation row for the chosen CodTraduzione is dropped by the inner join
        ' and is never loaded.
        MyBase.FromString = "RettificheRighe INNER JOIN BilanciTraduzioni ON RettificheRighe.BilancioID = BilanciTraduzioni.BilancioID " & _
                    "AND RettificheRighe.Conto = BilanciTraduzioni.Conto AND RettificheRighe.Sottoconto = BilanciTraduzioni.SottoConto" & _
                    " INNER JOIN RettificheTeste ON RettificheRighe.BilancioID = RettificheTeste.BilancioID AND " & _
                    "RettificheRighe.Numero = RettificheTeste.Numero INNER JOIN RettificheGruppi ON RettificheTeste.Tipo = RettificheGruppi.Tipo"

        KeyFieldsList = "Codice"
        ' Saldo is computed by the query as Dare minus Avere, so Dare 150 and Avere 40 give 110;
        ' it is not among the values Update sends back.
        FieldsNameList = "RettificheRighe.Codice, RettificheRighe.BilancioID, RettificheRighe.Numero, RettificheRighe.Conto, " & _
                        "RettificheRighe.Sottoconto, RettificheRighe.TipoConto, BilanciTraduzioni.Descrizione, " & _
                        "RettificheRighe.Dare, RettificheRighe.Avere, RettificheRighe.Escludi," & _
                        "RettificheRighe.CodAziendaDa,RettificheRighe.CodAziendaA," & _
                        " RettificheRighe.Dare - RettificheRighe.Avere AS Saldo, RettificheRighe.Note"

        ' The group is written into the text as its integer value through CInt, so Consolidato
        ' gives "RettificheGruppi.Gruppo =1". BilancioID and CodTraduzione fill the two ?
        ' placeholders in order through Param(0) and Param(1).
        WhereString = "RettificheRighe.BilancioID = ? AND BilanciTraduzioni.CodTraduzione = ? AND " & _
                        "RettificheGruppi.Gruppo =" & CInt(GrupppoRettifiche)

        Param(0) = BilancioID
        Param(1) = CodTraduzione

        wRettificheRighe = New AppDBBaseClass.RettificheRighe(DataAdapterConn, "DERettificheRighe", BilancioID)

    End Sub

    ''' <summary>
    ''' Read-only view of the join string set in the constructor.
    ''' </summary>
    Public ReadOnly Property FromString() As String
        Get
            FromString = MyBase.FromString
        End Get
    End Property

    Public Function GetDataTable() As DataTable
        GetDataTable = MyBase.GetIntDataTable
    End Function

    ''' <summary>
    ''' Sends pending changes in a fixed order: modified rows, then deleted rows, then added rows.
    ''' The writer's ParameterType is set to EXTERNAL before the loops fill its Param array.
    ''' </summary>
    Public Overrides Function Update()
        Dim Riga As Integer
        Dim RowToUpdate() As DataRow
        Dim UBoundValue As Integer


        wRettificheRighe.ParameterType = ParameterTypeAvaiable.EXTERNAL

        'Aggiornamento RigheRettifiche modifcate
        RowToUpdate = MyBase.SelectRowChanged(DataRowState.Modified)
        ' When no rows are in the selected state the array is empty, its upper bound is -1 and the
        ' loop body does not run.
        UBoundValue = RowToUpdate.GetUpperBound(0)
        For Riga = 0 To UBoundValue
            wRettificheRighe.Param(0) = RowToUpdate(Riga).Item("Codice")
            wRettificheRighe.Param(1) = RowToUpdate(Riga).Item("BilancioID")
            wRettificheRighe.Param(2) = RowToUpdate(Riga).Item("Numero")
            wRettificheRighe.Param(3) = RowToUpdate(Riga).Item("Conto")
            wRettificheRighe.Param(4) = RowToUpdate(Riga).Item("SottoConto")
            wRettificheRighe.Param(5) = RowToUpdate(Riga).Item("TipoConto")
            wRettificheRighe.Param(6) = RowToUpdate(Riga).Item("Dare")
            wRettificheRighe.Param(7) = RowToUpdate(Riga).Item("Avere")
            wRettificheRighe.Param(8) = RowToUpdate(Riga).Item("Escludi")
            wRettificheRighe.Param(9) = RowToUpdate(Riga).Item("CodAziendaDa")
            wRettificheRighe.Param(10) = RowToUpdate(Riga).Item("CodAziendaA")
            wRettificheRighe.Param(11) = RowToUpdate(Riga).Item("Note")
            ' Param(12) carries the Codice as loaded, so the update can find the stored row even
            ' when Codice itself was edited; Param(0) carries the new value.
            wRettificheRighe.Param(12) = RowToUpdate(Riga).Item("Codice", DataRowVersion.Original)
            wRettificheRighe.ExecDirectCommand(AppDb.AppDbTable.AvaiableOperationType.DB_UPDATE)
            ' Accepting each row right after its command clears its Modified state, so a second
            ' Update call does not send it again.
            RowToUpdate(Riga).AcceptChanges()
        Next

        RowToUpdate = MyBase.SelectRowChanged(DataRowState.Deleted)
        UBoundValue = RowToUpdate.GetUpperBound(0)
        'Cancellazione RigheRettifiche modifcate
        For Riga = 0 To UBoundValue
            ' Only the Original version of a deleted DataRow can be read, because reading its
            ' current values raises an exception. The key alone is enough for the delete.
            wRettificheRighe.Param(0) = RowToUpdate(Riga).Item("Codice", DataRowVersion.Original)
            wRettificheRighe.ExecDirectCommand(AppDb.AppDbTable.AvaiableOperationType.DB_DELETE)
            ' AcceptChanges on a Deleted row removes it from the table for good.
            RowToUpdate(Riga).AcceptChanges()
        Next

        RowToUpdate = MyBase.SelectRowChanged(DataRowState.Added)
        UBoundValue = RowToUpdate.GetUpperBound(0)
        'Inserimento RigheRettifiche Modificate
        For Riga = 0 To UBoundValue
            ' Added rows have no original version, so all twelve values come from the current
            ' version and there is no thirteenth key parameter.
            wRettificheRighe.Param(0) = RowToUpdate(Riga).Item("Codice")
            wRettificheRighe.Param(1) = RowToUpdate(Riga).Item("BilancioID")
            wRettificheRighe.Param(2) = RowToUpdate(Riga).Item("Numero")
            wRettificheRighe.Param(3) = RowToUpdate(Riga).Item("Conto")
            wRettificheRighe.Param(4) = RowToUpdate(Riga).Item("SottoConto")
            wRettificheRighe.Param(5) = RowToUpdate(Riga).Item("TipoConto")
            wRettificheRighe.Param(6) = RowToUpdate(Riga).Item("Dare")
            wRettificheRighe.Param(7) = RowToUpdate(Riga).Item("Avere")
            wRettificheRighe.Param(8) = RowToUpdate(Riga).Item("Escludi")
            wRettificheRighe.Param(9) = RowToUpdate(Riga).Item("CodAziendaDa")
            wRettificheRighe.Param(10) = RowToUpdate(Riga).Item("CodAziendaA")
            wRettificheRighe.Param(11) = RowToUpdate(Riga).Item("Note")
            wRettificheRighe.ExecDirectCommand(AppDb.AppDbTable.AvaiableOperationType.DB_INSERT)
            RowToUpdate(Riga).AcceptChanges()
        Next

    End Function

    ''' <summary>
    ''' Sums Dare over the loaded lines that match Filtro, a DataTable.Compute filter expression
    ''' such as "Numero = 3". When no line matches, Compute returns DBNull and the function returns
    ''' 0 instead.
    ''' </summary>
    Function GetTotaleDare(ByVal Filtro As String) As Decimal
        Dim TotaleDare As Object = Me.GetIntDataTable.Compute("Sum(Dare)", Filtro)
        Return IIf(TotaleDare Is DBNull.Value, 0, TotaleDare)
    End Function

    ''' <summary>
    ''' Works like GetTotaleDare for Avere. With lines of Dare 100 and 50 and a single Avere of 150,
    ''' both totals are 150.
    ''' </summary>
    Function GetTotaleAvere(ByVal Filtro As String) As Decimal
        Dim TotaleAvere As Object = Me.GetIntDataTable.Compute("Sum(Avere)", Filtro)
        Return IIf(TotaleAvere Is DBNull.Value, 0, TotaleAvere)
    End Function

    ''' <summary>
    ''' Loads the table through the base class and then makes Codice the primary key. Rows can then
    ''' be found by Codice with Rows.Find, and a second row with the same Codice is rejected. The
    ''' base load must come first so that the Codice column exists.
    ''' </summary>
    Function GetTable()
        Dim DataTable As DataTable

        MyBase.GetTable()
        DataTable = Me.GetIntDataTable
        Dim PrimaryKey(0) As DataColumn
        PrimaryKey(0) = Me.GetIntDataTable.Columns("Codice")
        DataTable.PrimaryKey = PrimaryKey
    End Function

End Class

''' <summary>
''' Header-level view of adjustments for one balance and group; the left join to RettificheTipi
''' keeps group rows whose type has no entry there.
''' </summary>
Public Class DERettificheTeste
    Inherits AppDB.AppDbTable

    Private wRettificheTeste As AppDBBaseClass.RettificheTeste
    ''' <summary>
    ''' Command bound to the same connection, used by GetNewNumero for its MAX query.
    ''' </summary>
    Private prvCmdSQL As AppDb.AppDbCommand
    Private prvBilancioID As Integer
    ''' <summary>
    ''' Same internal table that GetIntDataTable returns, captured in the constructor so that
    ''' AddColumns can extend it.
    ''' </summary>
    Private wDataTable As DataTable
    ''' <summary>
    ''' wDare and wAvere hold the latest sums computed by Validating; they are Object because
    ''' Compute can return DBNull.
    ''' </summary>
    Private wDare As Object
    Private wAvere As Object
    ''' <summary>
    ''' When False, Validating skips the balance check; it defaults to True and is changed through
    ''' SetQuadratura.
    ''' </summary>
    Private prvQuadratura As Boolean = True

    ''' <summary>
    ''' Must be set by the caller for Validating to check anything. While it is Nothing, Validating
    ''' returns True without any checks.
    ''' </summary>
    Public RettificheRighe As DERettificheRighe

    ''' <summary>
    ''' Group codes matched against RettificheGruppi.Gruppo. The members take the implicit values 0
    ''' to 7 in order, so Società is 0 and Intercompany_ContiOrdine is 7.
    ''' </summary>
    Enum GruppiRettifiche
        Società
        Consolidato
        Storno_Intercompany 'Aggiunto per eliminare I/C su bilancio consolidato
        Storno_Partecipazioni
        ContiOrdine
        Genera_RettificatoSocietà
        Intercompany            'Generazione nuovo tipo di rettifica di storno intercompany
        Intercompany_ContiOrdine    'Generazione nuovo tipo di rettifica di storno intercompany
    End Enum

    Sub New(ByRef DataAdapterConn As AppDB.AppDbConnection, ByVal Name As String, ByVal BilancioID As Integer, _
            ByVal GruppoRettifiche As GruppiRettifiche)

        MyBase.New(DataAdapterConn, Name)

        MyBase.FromString = "RettificheTeste INNER JOIN RettificheGruppi ON RettificheTeste.Tipo = RettificheGruppi.Tipo " & _
                        "LEFT OUTER JOIN RettificheTipi ON RettificheGruppi.Tipo = RettificheTipi.Tipo"

        KeyFieldsList = "BilancioID,Numero"
        FieldsNameList = "BilancioID,Numero,RettificheTeste.Tipo,RettificheTeste.Descrizione," & _
            "TotaleDare,TotaleAvere,EffettoSuPN,EffettoSuU,EffettoSuPNTotale,EffettoSuUTotale,Abilita,Note,StileID"

        ' Concatenating the enum appends its numeric value, so ContiOrdine gives
        ' "RettificheGruppi.Gruppo = 4"; only BilancioID goes through Param.
        WhereString = "RettificheTeste.BilancioID = ? AND RettificheGruppi.Gruppo = " & GruppoRettifiche
        prvBilancioID = BilancioID

        Param(0) = BilancioID

        prvCmdSQL = New AppDb.AppDbCommand(DataAdapterConn.ProviderType)
        prvCmdSQL.Connection = DataAdapterConn

        wDataTable = MyBase.GetIntDataTable
        wRettificheTeste = New AppDBBaseClass.RettificheTeste(DataAdapterConn, "RettificheTeste", BilancioID)

    End Sub

    ''' <summary>
    ''' Adds a Boolean Selezione column defaulting to False to the internal table. A second call on
    ''' the same table fails, because DataColumnCollection.Add rejects a duplicate column name.
    ''' </summary>
    Function AddColumns()

        Dim DataColumn As New DataColumn("Selezione", GetType(Boolean))
        DataColumn.DefaultValue = False
        wDataTable.Columns.Add(DataColumn)

    End Function
    ''' <summary>
    ''' Always adds Selezione through the other overload, and adds AzzeraImporti only when the
    ''' argument is True; the same one-call rule applies.
    ''' </summary>
    Function AddColumns(ByRef AzzeraImporti As Boolean)
        AddColumns()
        If AzzeraImporti Then
            Dim DataColumn As New DataColumn("AzzeraImporti", GetType(Boolean))
            DataColumn.DefaultValue = False
            wDataTable.Columns.Add(DataColumn)
        End If
    End Function

    Function GetDataTable() As DataTable
        GetDataTable = MyBase.GetIntDataTable
    End Function

    Public ReadOnly Property FromString() As String
        Get
            FromString = MyBase.FromString
        End Get
    End Property

    Public WriteOnly Property SetQuadratura() As Boolean
        Set(ByVal Value As Boolean)
            prvQuadratura = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the next free adjustment number for this balance, read from the database rather than
    ''' from the loaded rows. With no headers MAX returns DBNull and the result is 1; with a highest
    ''' Numero of 7 the result is 8. Headers added in memory but not yet saved are not counted.
    ''' </summary>
    Function GetNewNumero() As Integer
        Dim MaxNum As Object
        prvCmdSQL.CommandText = "SELECT MAX(Numero) AS MaxNum FROM RettificheTeste WHERE BilancioID = " & prvBilancioID.ToString
        MaxNum = prvCmdSQL.ExecuteScalar()
        If MaxNum Is DBNull.Value Then
            MaxNum = 1
        Else
            MaxNum = MaxNum + 1
        End If
        Return MaxNum
    End Function

    ''' <summary>
    ''' Checks only the current row. With the balance check on, the lines in RettificheRighe that
    ''' have the same BilancioID and Numero must have equal Dare and Avere totals, so Dare 100
    ''' against Avere 80 returns False with ErrorCode 0. A missing Tipo is checked afterwards and
    ''' takes precedence, returning False with ErrorCode 1 even when the lines balance.
    ''' </summary>
    Public Overrides Function Validating()

        If Not GetCurrentRow() Is Nothing And Not RettificheRighe Is Nothing Then
            'Controllo sbilanciamento
            If prvQuadratura Then
                wDare = RettificheRighe.Compute("SUM(Dare)", "BilancioID = " & Item("BilancioID") & " And Numero = " & Item("Numero"))
                wAvere = RettificheRighe.Compute("SUM(Avere)", "BilancioID = " & Item("BilancioID") & " And Numero = " & Item("Numero"))

                ' A header with no matching lines yields DBNull for both sums; turning both into 0
                ' lets it pass as balanced.
                If wDare Is DBNull.Value Then wDare = 0
                If wAvere Is DBNull.Value Then wAvere = 0
                If wDare <> wAvere Then
                    Validating = False
                    ErrorCode = 0
                Else
                    Validating = True
                End If
            Else
                Validating = True
            End If
            'Controllo obbligatorietà del tipo di rettifica
            If Item("Tipo") Is DBNull.Value Then
                Validating = False
                ErrorCode = 1
            End If
        Else
            Validating = True
        End If
    End Function

    ''' <summary>
    ''' Writes nothing unless Validating passes for the current row, and in that case every pending
    ''' change stays in the table for a later call. Otherwise it follows the same modified, deleted,
    ''' added order as the lines.
    ''' </summary>
    Overrides Function Update()
        Dim Riga As Integer
        Dim RowToUpdate() As DataRow
        Dim UBoundValue As Integer


        If Validating() Then
            wRettificheTeste.ParameterType = ParameterTypeAvaiable.EXTERNAL

            'Aggiornamento Testateb rettificate modifcate
            RowToUpdate = MyBase.SelectRowChanged(DataRowState.Modified)
            UBoundValue = RowToUpdate.GetUpperBound(0)
            For Riga = 0 To UBoundValue
                wRettificheTeste.Param(0) = RowToUpdate(Riga).Item("BilancioID")
                wRettificheTeste.Param(1) = RowToUpdate(Riga).Item("Numero")
                wRettificheTeste.Param(2) = RowToUpdate(Riga).Item("Tipo")
                wRettificheTeste.Param(3) = RowToUpdate(Riga).Item("Descrizione")
                wRettificheTeste.Param(4) = RowToUpdate(Riga).Item("TotaleDare")
                wRettificheTeste.Param(5) = RowToUpdate(Riga).Item("TotaleAvere")
                wRettificheTeste.Param(6) = RowToUpdate(Riga).Item("EffettoSuPN")
                wRettificheTeste.Param(7) = RowToUpdate(Riga).Item("EffettoSuU")
                wRettificheTeste.Param(8) = RowToUpdate(Riga).Item("EffettoSuPNTotale")
                wRettificheTeste.Param(9) = RowToUpdate(Riga).Item("EffettoSuUTotale")
                wRettificheTeste.Param(10) = RowToUpdate(Riga).Item("Abilita")
                wRettificheTeste.Param(11) = RowToUpdate(Riga).Item("Note")
                ' Param(12) and Param(13) carry the original key pair, so a header whose
                ' BilancioID or Numero was edited is still found in storage.
                wRettificheTeste.Param(12) = RowToUpdate(Riga).Item("BilancioID", DataRowVersion.Original)
                wRettificheTeste.Param(13) = RowToUpdate(Riga).Item("Numero", DataRowVersion.Original)
                wRettificheTeste.ExecDirectCommand(AppDb.AppDbTable.AvaiableOperationType.DB_UPDATE)
                RowToUpdate(Riga).AcceptChanges()
            Next

            RowToUpdate = MyBase.SelectRowChanged(DataRowState.Deleted)
            UBoundValue = RowToUpdate.GetUpperBound(0)
            'Cancellazione Testate rettificate modifcate
            For Riga = 0 To UBoundValue
                ' A deleted header is identified only by its original BilancioID and Numero.
                wRettificheTeste.Param(0) = RowToUpdate(Riga).Item("BilancioID", DataRowVersion.Original)
                wRettificheTeste.Param(1) = RowToUpdate(Riga).Item("Numero", DataRowVersion.Original)
                wRettificheTeste.ExecDirectCommand(AppDb.AppDbTable.AvaiableOperationType.DB_DELETE)
                RowToUpdate(Riga).AcceptChanges()
            Next

            RowToUpdate = MyBase.SelectRowChanged(DataRowState.Added)
            UBoundValue = RowToUpdate.GetUpperBound(0)
            'Inserimento Testate Rettificate Modificate
            For Riga = 0 To UBoundValue
                wRettificheTeste.Param(0) = RowToUpdate(Riga).Item("BilancioID")
                wRettificheTeste.Param(1) = RowToUpdate(Riga).Item("Numero")
                wRettificheTeste.Param(2) = RowToUpdate(Riga).Item("Tipo")
                wRettificheTeste.Param(3) = RowToUpdate(Riga).Item("Descrizione")
                wRettificheTeste.Param(4) = RowToUpdate(Riga).Item("TotaleDare")
                wRettificheTeste.Param(5) = RowToUpdate(Riga).Item("TotaleAvere")
                wRettificheTeste.Param(6) = RowToUpdate(Riga).Item("EffettoSuPN")
                wRettificheTeste.Param(7) = RowToUpdate(Riga).Item("EffettoSuU")
                wRettificheTeste.Param(8) = RowToUpdate(Riga).Item("EffettoSuPNTotale")
                wRettificheTeste.Param(9) = RowToUpdate(Riga).Item("EffettoSuUTotale")
                wRettificheTeste.Param(10) = RowToUpdate(Riga).Item("Abilita")
                wRettificheTeste.Param(11) = RowToUpdate(Riga).Item("Note")
                wRettificheTeste.ExecDirectCommand(AppDb.AppDbTable.AvaiableOperationType.DB_INSERT)
                RowToUpdate(Riga).AcceptChanges()
            Next
        End If
    End Function
End Class

''' <summary>
''' Selection list of headers for one balance and group. Here the group is passed through Param(1)
''' into a ? placeholder rather than written into the text.
''' </summary>
Public Class DESelezionaRettifiche
    Inherits AppDB.AppDbTable

    Private wRettificheTeste As AppDBBaseClass.RettificheTeste

    Sub New(ByRef DataAdapterConn As AppDB.AppDbConnection, ByVal Name As String, ByVal BilancioID As Integer, _
        ByVal GruppoRettifiche As DERettificheTeste.GruppiRettifiche)

        MyBase.New(DataAdapterConn, Name)

        MyBase.FromString = "RettificheTeste INNER JOIN RettificheGruppi ON RettificheTeste.Tipo = RettificheGruppi.Tipo"

        KeyFieldsList = "BilancioID,Numero"
        FieldsNameList = "BilancioID,Numero,RettificheTeste.Tipo,Descrizione,TotaleDare,TotaleAvere,EffettoSuPN," & _
                        "EffettoSuU,EffettoSuPNTotale,EffettoSuUTotale,Abilita,Note"

        WhereString = "BilancioID = ? AND RettificheGruppi.Gruppo = ?"

        Param(0) = BilancioID
        Param(1) = GruppoRettifiche
        wRettificheTeste = New AppDBBaseClass.RettificheTeste(DataAdapterConn, "BilanciRigheRettificate", BilancioID)
        ' The schema is loaded before AddColumns, so Selezione is added to a table that already
        ' holds the queried columns.
        MyBase.GetTableSchema()
        AddColumns()

    End Sub

    ''' <summary>
    ''' Adds Selezione defaulting to False; the constructor calls it once.
    ''' </summary>
    Private Function AddColumns()

        Dim DataColumn As New DataColumn("Selezione", GetType(Boolean))
        Dim DataTable As DataTable
        DataColumn.DefaultValue = False
        DataTable = MyBase.GetIntDataTable
        DataTable.Columns.Add(DataColumn)

    End Function

    Public ReadOnly Property IntDataTable() As DataTable
        Get
            IntDataTable = MyBase.GetIntDataTable
        End Get
    End Property

    Public ReadOnly Property FromString() As String
        Get
            FromString = MyBase.FromString
        End Get
    End Property

    ''' <summary>
    ''' Only Modified rows are written back, with the original BilancioID and Numero in Param(12)
    ''' and Param(13). Added or deleted rows are not sent.
    ''' </summary>
    Public Overrides Function Update()
        Dim Riga As Integer
        Dim RowToUpdate() As DataRow
        Dim UBoundValue As Integer


        wRettificheTeste.ParameterType = ParameterTypeAvaiable.EXTERNAL

        'Aggiornamento Testateb rettificate modifcate
        RowToUpdate = MyBase.SelectRowChanged(DataRowState.Modified)
        UBoundValue = RowToUpdate.GetUpperBound(0)
        For Riga = 0 To UBoundValue
            wRettificheTeste.Param(0) = RowToUpdate(Riga).Item("BilancioID")
            wRettificheTeste.Param(1) = RowToUpdate(Riga).Item("Numero")
            wRettificheTeste.Param(2) = RowToUpdate(Riga).Item("Tipo")
            wRettificheTeste.Param(3) = RowToUpdate(Riga).Item("Descrizione")
            wRettificheTeste.Param(4) = RowToUpdate(Riga).Item("TotaleDare")
            wRettificheTeste.Param(5) = RowToUpdate(Riga).Item("TotaleAvere")
            wRettificheTeste.Param(6) = RowToUpdate(Riga).Item("EffettoSuPN")
            wRettificheTeste.Param(7) = RowToUpdate(Riga).Item("EffettoSuU")
            wRettificheTeste.Param(8) = RowToUpdate(Riga).Item("EffettoSuPNTotale")
            wRettificheTeste.Param(9) = RowToUpdate(Riga).Item("EffettoSuUTotale")
            wRettificheTeste.Param(10) = RowToUpdate(Riga).Item("Abilita")
            wRettificheTeste.Param(11) = RowToUpdate(Riga).Item("Note")
            wRettificheTeste.Param(12) = RowToUpdate(Riga).Item("BilancioID", DataRowVersion.Original)
            wRettificheTeste.Param(13) = RowToUpdate(Riga).Item("Numero", DataRowVersion.Original)
            wRettificheTeste.ExecDirectCommand(AppDb.AppDbTable.AvaiableOperationType.DB_UPDATE)
            RowToUpdate(Riga).AcceptChanges()
        Next

    End Function
End Class

End Namespace
