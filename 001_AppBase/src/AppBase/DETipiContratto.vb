' Editable views over XBRL taxonomy rows and taxonomy heads, each joining a base table to
' descriptive text held in another table. The two row classes load base rows left-joined to
' XBRLTassonomieRigheTrad for one taxonomy code and one translation code, so ThereIsTrad is null
' wherever that translation has no text yet. Their Update first saves the base columns through a
' companion table object. It then walks the Modified, Deleted and Added rows in that order,
' inserting, updating or deleting the matching translation row and calling AcceptChanges on each
' row. The translation code given to the constructor is kept and used for every one of those
' writes, while the head class saves only updates of head columns and offers a delete by code.
Namespace AppBase
Public Class DETassonomieRighe
    Inherits AppDb.AppDbTable
    ''' <summary>
    ''' Companion object on the same connection; Update uses it to write only the base-table columns
    ''' of this view.
    ''' </summary>
    Private TassonomieRighe As AppDBBaseClass.XBRLTassonomieRighe
    ''' <summary>
    ''' Companion object that runs the translation insert, update and delete commands, with its
    ''' Params filled by hand before each command.
    ''' </summary>
    Private TassonomieTraduzioni As AppDBBaseClass.XBRLTassonomieRigheTrad

    ''' <summary>
    ''' Fixed at construction and bound into every translation command that Update issues.
    ''' </summary>
    Private prvCodTraduzione As Integer

    ''' <summary>
    ''' Codice and TipoDati filter the base rows, and CodTraduzione picks which translation is
    ''' joined and later written.
    ''' </summary>
    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal Codice As Integer, ByVal TipoDati As Integer, ByVal CodTraduzione As Integer)
        MyBase.New(DataAdapterConn, Name)

        ' Assigned through MyBase because this class's own FromString is read-only. The ?
        ' placeholders bind by position in text order: the two in this subquery take Param 0 and
        ' 1, and the two in WhereString take Param 2 and 3. Filtering translations inside the
        ' subquery, not in WHERE, keeps base rows that have no translation.
        MyBase.FromString = "XBRLTassonomieRighe TR LEFT OUTER JOIN (SELECT * FROM XBRLTassonomieRigheTrad WHERE Codice = ? AND CodTraduzione = ?) TRT ON TR.Codice = TRT.Codice AND TR.TassonomiaID = TRT.TassonomiaID"
        KeyFieldsList = "Codice,TassonomiaID"
        ' ThereIsTrad is the joined translation's CodTraduzione, and it is null when none exists;
        ' Update branches on it. ID here comes from the translation, not from the base row.
        FieldsNameList = "TR.Codice,TR.TassonomiaID,TR.TipoDati,TRT.Descrizione,TR.Ordine,TR.TipoConto,TR.TipoContenuto,TR.TipoPeriodo,TRT.CodTraduzione AS ThereIsTrad,TRT.ID"
        TassonomieRighe = New AppDBBaseClass.XBRLTassonomieRighe(DataAdapterConn, "TassonomieRighe")
        TassonomieTraduzioni = New AppDBBaseClass.XBRLTassonomieRigheTrad(DataAdapterConn, "TassonomieRigheTrad")
        WhereString = "TR.Codice = ? AND TR.TipoDati = ?"
        OrderFieldsList = "Ordine"

        Param(0) = Codice
        Param(1) = CodTraduzione
        Param(2) = Codice
        Param(3) = TipoDati

        prvCodTraduzione = CodTraduzione
        LoadDefaultValue = True
    End Sub

    ''' <summary>
    ''' Read-only shadow of the base property, exposing the composed FROM clause to callers.
    ''' </summary>
    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString()
        End Get
    End Property

    ''' <summary>
    ''' Returns the in-memory table that Update hands to the companion and then scans for changed
    ''' rows.
    ''' </summary>
    Public Function GetDataTable() As DataTable
        Return MyBase.GetIntDataTable()
    End Function

    ''' <summary>
    ''' Declared without a return type and never returns a value, so callers get Nothing. Base rows
    ''' are saved before translations.
    ''' </summary>
    Public Overrides Function Update()
        Dim nCount As Integer

        'Salva le tracce
        TassonomieRighe.ParameterType() = AppDb.AppDbTable.ParameterTypeAvaiable.INTERNAL
        ' Restricts the write to the base table's own columns, so the joined Descrizione,
        ' ThereIsTrad and ID are never sent to XBRLTassonomieRighe.
        TassonomieRighe.FieldsNameList = "Codice,TassonomiaID,TipoDati,TipoContenuto,TipoPeriodo,Ordine,TipoConto"
        TassonomieRighe.Update(GetIntDataTable(), False, AppDb.AppDbTable.AvaiableOperationType.DB_INSERT Or AppDb.AppDbTable.AvaiableOperationType.DB_UPDATE Or AppDb.AppDbTable.AvaiableOperationType.DB_DELETE)

        TassonomieTraduzioni.ParameterType() = AppDb.AppDbTable.ParameterTypeAvaiable.EXTERNAL
        Dim RowsSelected As DataRow() = SelectRowChanged(System.Data.DataRowState.Modified)
        For nCount = 0 To RowsSelected.GetUpperBound(0)
            TassonomieTraduzioni.Param(0) = RowsSelected(nCount)("Codice")
            TassonomieTraduzioni.Param(1) = RowsSelected(nCount)("TassonomiaID")
            TassonomieTraduzioni.Param(2) = prvCodTraduzione
            TassonomieTraduzioni.Param(3) = RowsSelected(nCount)("Descrizione")

            ' Params 4 to 8 take DataRowVersion.Original values, so the update and delete commands
            ' match what was loaded from the database, not the edited values in Param 0 and 1.
            TassonomieTraduzioni.Param(4) = RowsSelected(nCount)("ID", DataRowVersion.Original) 'Codice Originale
            TassonomieTraduzioni.Param(5) = RowsSelected(nCount)("Codice", DataRowVersion.Original) 'Codice Originale
            TassonomieTraduzioni.Param(6) = RowsSelected(nCount)("TassonomiaID", DataRowVersion.Original) 'Codice Originale
            TassonomieTraduzioni.Param(7) = prvCodTraduzione
            TassonomieTraduzioni.Param(8) = RowsSelected(nCount)("ID", DataRowVersion.Original) 'Codice Originale

            ' Example: with ThereIsTrad null and Descrizione " Ricavi ", the trimmed text is not
            ' blank, so a translation row is inserted. If Descrizione is DBNull, ToString yields
            ' an empty string and nothing is inserted.
            If RowsSelected(nCount)("ThereIsTrad") Is DBNull.Value Then
                If RowsSelected(nCount)("Descrizione").ToString.Trim(" ") <> "" Then
                    ' A line without a translation has no ID yet: its translation takes 0, as an
                    ' added line's does.
                    TassonomieTraduzioni.Param(4) = 0
                    TassonomieTraduzioni.ExecDirectCommand(AppDb.AppDbTable.AvaiableOperationType.DB_INSERT)
                    ' This keeps ThereIsTrad and ID in step with the database, so a later save of
                    ' the same row updates the translation instead of inserting it again.
                    RowsSelected(nCount)("ThereIsTrad") = prvCodTraduzione
                    RowsSelected(nCount)("ID") = 0
                End If
            Else
                ' Example: with ThereIsTrad set and Descrizione of only spaces, Trim(" ") empties
                ' it, so the stored translation is deleted. ThereIsTrad is reset to null, so a
                ' later non-blank edit takes the insert path. Only spaces are trimmed, so a tab
                ' counts as text.
                If RowsSelected(nCount)("Descrizione").ToString.Trim(" ") = "" Then
                    TassonomieTraduzioni.ExecDirectCommand(AppDb.AppDbTable.AvaiableOperationType.DB_DELETE)
                    RowsSelected(nCount)("ThereIsTrad") = System.DBNull.Value
                Else
                    TassonomieTraduzioni.ExecDirectCommand(AppDb.AppDbTable.AvaiableOperationType.DB_UPDATE)
                End If
            End If
            ' Marks the row Unchanged so a later Update does not send the same translation command
            ' again.
            RowsSelected(nCount).AcceptChanges()
        Next

        ' Deleted rows allow only their Original version to be read in ADO.NET, so every key comes
        ' from it. AcceptChanges then removes the row from the in-memory table.
        RowsSelected = SelectRowChanged(System.Data.DataRowState.Deleted)
        For nCount = 0 To RowsSelected.GetUpperBound(0)
            TassonomieTraduzioni.Param(0) = RowsSelected(nCount)("Codice", DataRowVersion.Original) 'Codice Originale
            TassonomieTraduzioni.Param(1) = RowsSelected(nCount)("TassonomiaID", DataRowVersion.Original) 'Codice Originale
            TassonomieTraduzioni.Param(2) = prvCodTraduzione
            TassonomieTraduzioni.Param(3) = RowsSelected(nCount)("ID", DataRowVersion.Original) 'Codice Originale
            TassonomieTraduzioni.ExecDirectCommand(AppDb.AppDbTable.AvaiableOperationType.DB_DELETE)
            RowsSelected(nCount).AcceptChanges()
        Next

        ' Added rows with a blank Descrizione get no translation and keep ThereIsTrad null. A
        ' later edit of such a row therefore inserts rather than updates.
        RowsSelected = SelectRowChanged(System.Data.DataRowState.Added)
        For nCount = 0 To RowsSelected.GetUpperBound(0)
            If RowsSelected(nCount)("Descrizione").ToString.Trim(" ") <> "" Then
                TassonomieTraduzioni.Param(0) = RowsSelected(nCount)("Codice")
                TassonomieTraduzioni.Param(1) = RowsSelected(nCount)("TassonomiaID")
                TassonomieTraduzioni.Param(2) = prvCodTraduzione
                TassonomieTraduzioni.Param(3) = RowsSelected(nCount)("Descrizione")
                TassonomieTraduzioni.Param(4) = 0 'Ordine Default
                TassonomieTraduzioni.ExecDirectCommand(AppDb.AppDbTable.AvaiableOperationType.DB_INSERT)

                RowsSelected(nCount)("ThereIsTrad") = prvCodTraduzione
                RowsSelected(nCount)("ID") = 0
            End If

            RowsSelected(nCount).AcceptChanges()
        Next
    End Function

End Class

''' <summary>
''' Same save pattern for XBRLTassonomieRigheNI, where ID belongs to the base row and is part of its
''' key. Translations are therefore joined and written per ID as well as per Codice and
''' TassonomiaID.
''' </summary>
Public Class DETassonomieRighe_NI
    Inherits AppDb.AppDbTable
    Private TassonomieRigheNI As AppDBBaseClass.XBRLTassonomieRigheNI
    Private TassonomieTraduzioni As AppDBBaseClass.XBRLTassonomieRigheTrad

    Private prvCodTraduzione As Integer

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal Codice As Integer, ByVal CodTraduzione As Integer)
        MyBase.New(DataAdapterConn, Name)

        ' Only the subquery and WhereString hold placeholders, three in all, bound by position as
        ' Param 0, 1 and 2.
        MyBase.FromString = "XBRLTassonomieRigheNI TR LEFT OUTER JOIN (SELECT * FROM XBRLTassonomieRigheTrad WHERE Codice = ? AND CodTraduzione = ?) TRT ON TR.ID = TRT.ID AND TR.Codice = TRT.Codice AND TR.TassonomiaID = TRT.TassonomiaID"
        KeyFieldsList = "TR.Codice,TR.ID,TR.TassonomiaID"
        FieldsNameList = "TR.Codice,TR.ID,TR.TassonomiaID,TR.Sezione,TR.Tipo,TRT.Descrizione,TR.TipoContenuto,TR.TipoPeriodo,TRT.CodTraduzione AS ThereIsTrad"
        TassonomieRigheNI = New AppDBBaseClass.XBRLTassonomieRigheNI(DataAdapterConn, "TassonomieRigheNI")
        TassonomieTraduzioni = New AppDBBaseClass.XBRLTassonomieRigheTrad(DataAdapterConn, "TassonomieRigheTrad")
        WhereString = "TR.Codice = ?"
        OrderFieldsList = "TR.ID"

        ' Param 0 and 1 feed the translation subquery and Param 2 feeds the WHERE filter, matching
        ' their order in the SQL text.
        Param(0) = Codice
        Param(1) = CodTraduzione
        Param(2) = Codice
        prvCodTraduzione = CodTraduzione
        LoadDefaultValue = True
    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString()
        End Get
    End Property

    Public Function GetDataTable() As DataTable
        Return MyBase.GetIntDataTable()
    End Function

    Public Overrides Function Update()
        Dim nCount As Integer

        'Salva le tracce
        TassonomieRigheNI.ParameterType() = AppDb.AppDbTable.ParameterTypeAvaiable.INTERNAL
        ' Base columns only, including ID, which here is a real column of XBRLTassonomieRigheNI.
        TassonomieRigheNI.FieldsNameList = "Codice,ID,TassonomiaID,TipoContenuto,TipoPeriodo"
        TassonomieRigheNI.Update(GetIntDataTable(), False, AppDb.AppDbTable.AvaiableOperationType.DB_INSERT Or AppDb.AppDbTable.AvaiableOperationType.DB_UPDATE Or AppDb.AppDbTable.AvaiableOperationType.DB_DELETE)

        TassonomieTraduzioni.ParameterType() = AppDb.AppDbTable.ParameterTypeAvaiable.EXTERNAL
        Dim RowsSelected As DataRow() = SelectRowChanged(System.Data.DataRowState.Modified)
        For nCount = 0 To RowsSelected.GetUpperBound(0)
            TassonomieTraduzioni.Param(0) = RowsSelected(nCount)("Codice")
            TassonomieTraduzioni.Param(1) = RowsSelected(nCount)("TassonomiaID")
            TassonomieTraduzioni.Param(2) = prvCodTraduzione
            TassonomieTraduzioni.Param(3) = RowsSelected(nCount)("Descrizione")

            ' The original keys are bound after the new values and ID (Param 5 to 8), so the
            ' translation row is found even when its key was edited.
            TassonomieTraduzioni.Param(4) = RowsSelected(nCount)("ID", DataRowVersion.Original) 'Codice Originale
            TassonomieTraduzioni.Param(5) = RowsSelected(nCount)("Codice", DataRowVersion.Original) 'Codice Originale
            TassonomieTraduzioni.Param(6) = RowsSelected(nCount)("TassonomiaID", DataRowVersion.Original) 'Codice Originale
            TassonomieTraduzioni.Param(7) = prvCodTraduzione
            TassonomieTraduzioni.Param(8) = RowsSelected(nCount)("ID", DataRowVersion.Original) 'Codice Originale

            ' Unlike the other row class, the insert path keeps Param 4 as set above, so the new
            ' translation takes the row's original ID.
            If RowsSelected(nCount)("ThereIsTrad") Is DBNull.Value Then
                If RowsSelected(nCount)("Descrizione").ToString.Trim(" ") <> "" Then
                    TassonomieTraduzioni.ExecDirectCommand(AppDb.AppDbTable.AvaiableOperationType.DB_INSERT)
                    RowsSelected(nCount)("ThereIsTrad") = prvCodTraduzione
                End If
            Else
                If RowsSelected(nCount)("Descrizione").ToString.Trim(" ") = "" Then
                    ' The delete matches Codice, TassonomiaID, CodTraduzione and ID, so ID takes Param 3.
                    TassonomieTraduzioni.Param(3) = RowsSelected(nCount)("ID", DataRowVersion.Original) 'Codice Originale
                    TassonomieTraduzioni.ExecDirectCommand(AppDb.AppDbTable.AvaiableOperationType.DB_DELETE)
                    RowsSelected(nCount)("ThereIsTrad") = System.DBNull.Value
                Else
                    TassonomieTraduzioni.ExecDirectCommand(AppDb.AppDbTable.AvaiableOperationType.DB_UPDATE)
                End If
            End If
            RowsSelected(nCount).AcceptChanges()
        Next

        RowsSelected = SelectRowChanged(System.Data.DataRowState.Deleted)
        ' As in the other class, deleted rows are read only through their Original version, with
        ' ID as the fourth key.
        For nCount = 0 To RowsSelected.GetUpperBound(0)
            TassonomieTraduzioni.Param(0) = RowsSelected(nCount)("Codice", DataRowVersion.Original) 'Codice Originale
            TassonomieTraduzioni.Param(1) = RowsSelected(nCount)("TassonomiaID", DataRowVersion.Original) 'Codice Originale
            TassonomieTraduzioni.Param(2) = prvCodTraduzione
            TassonomieTraduzioni.Param(3) = RowsSelected(nCount)("ID", DataRowVersion.Original) 'Codice Originale
            TassonomieTraduzioni.ExecDirectCommand(AppDb.AppDbTable.AvaiableOperationType.DB_DELETE)
            RowsSelected(nCount).AcceptChanges()
        Next

        RowsSelected = SelectRowChanged(System.Data.DataRowState.Added)
        For nCount = 0 To RowsSelected.GetUpperBound(0)
            If RowsSelected(nCount)("Descrizione").ToString.Trim(" ") <> "" Then
                TassonomieTraduzioni.Param(0) = RowsSelected(nCount)("Codice")
                TassonomieTraduzioni.Param(1) = RowsSelected(nCount)("TassonomiaID")
                TassonomieTraduzioni.Param(2) = prvCodTraduzione
                TassonomieTraduzioni.Param(3) = RowsSelected(nCount)("Descrizione")
                ' Uses the row's own ID as the translation ID, so the new translation lines up
                ' with the join on TR.ID when the data is next loaded.
                TassonomieTraduzioni.Param(4) = RowsSelected(nCount)("ID")
                TassonomieTraduzioni.ExecDirectCommand(AppDb.AppDbTable.AvaiableOperationType.DB_INSERT)

                RowsSelected(nCount)("ThereIsTrad") = prvCodTraduzione
            End If

            RowsSelected(nCount).AcceptChanges()
        Next
    End Function

End Class


''' <summary>
''' Taxonomy heads shown with the description of their default translation, read from Traduzioni.
''' </summary>
Public Class DETassonomieTeste
    Inherits AppDb.AppDbTable
    Private _XBRLTassonomieTeste As AppDBBaseClass.XBRLTassonomieTeste

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name, True)

        ' The left join keeps heads whose CodTradDef matches no Traduzioni row; for those,
        ' Descrizione is null.
        MyBase.FromString = "(XBRLTassonomieTeste XBRL_TT LEFT OUTER JOIN Traduzioni T ON XBRL_TT.CodTradDef = T.Codice)"
        KeyFieldsList = "Codice"
        ' Descrizione is the language of the taxonomy: the taxonomy table has a Descrizione of its own.
        FieldsNameList = "XBRL_TT.Codice AS Codice,XBRL_TT.DescTassonomia AS DescTassonomia,XBRL_TT.Versione AS Versione,XBRL_TT.Tipo AS Tipo,XBRL_TT.CodTradDef AS CodTradDef,T.Descrizione AS Descrizione"
        ' Companion that writes the head columns back to XBRLTassonomieTeste.
        _XBRLTassonomieTeste = New AppDBBaseClass.XBRLTassonomieTeste(DataAdapterConn, "XBRLTassonomieTeste_DE")
    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString()
        End Get
    End Property

    ''' <summary>
    ''' Passes on whatever Item returns for the Codice column.
    ''' </summary>
    Public Sub DeleteAll()
        DeleteAll(Item("Codice"))
    End Sub


    ''' <summary>
    ''' Deletes every Struttura_Gen row whose Codice equals the argument, using a short-lived table
    ''' object on the same connection as this table's select command. The rows loaded in this object
    ''' are not touched or reloaded.
    ''' </summary>
    Public Sub DeleteAll(ByVal Codice As Integer)
        Dim DeletingTable As AppDb.AppDbTable
        DeletingTable = New AppDb.AppDbTable(GetIntDataAdapter.SelectCommand.Connection, "Struttura_Gen")

        SyncLock DeletingTable
          Try
            With DeletingTable
                ' With index matching off and WHERE matching on, the delete is built from
                ' WhereString, so Param 0 is its only bound value.
                .UseIndexForUpdate = False
                .UseWhereForUpdate = True
                .ParameterType() = AppDb.AppDbTable.ParameterTypeAvaiable.EXTERNAL
                .FromString() = ""
                .WhereString = "Codice=?"
                .Param(0) = Codice
                .ExecDirectCommand(AppDb.AppDbTable.AvaiableOperationType.DB_DELETE)

            End With
          Finally
            ' Runs in Finally so the helper is disposed even when the delete throws.
            DeletingTable.Dispose()
          End Try
        End SyncLock
    End Sub

    Public Function GetDataTable() As DataTable
        Return MyBase.GetIntDataTable()
    End Function

    ''' <summary>
    ''' Only DB_UPDATE is allowed, so rows added or removed in the in-memory table are not inserted
    ''' into or deleted from XBRLTassonomieTeste here. Descrizione is left out of the field list
    ''' because it belongs to Traduzioni, and the method returns Nothing.
    ''' </summary>
    Public Overrides Function Update()
        _XBRLTassonomieTeste.ParameterType() = AppDb.AppDbTable.ParameterTypeAvaiable.INTERNAL
        _XBRLTassonomieTeste.FieldsNameList = "Codice,DescTassonomia,Versione,Tipo,CodTradDef"
        _XBRLTassonomieTeste.Update(GetIntDataTable(), False, AppDb.AppDbTable.AvaiableOperationType.DB_UPDATE)

    End Function

End Class
End Namespace
