' Loads structure header rows joined to their default translation and to their compatible
' structure. One constructor loads every structure; the other loads only the structures linked to
' a given user. Update saves changes with explicit parameterized commands, handling modified rows
' first, then deleted rows, then added rows. Before a header is deleted, DeleteAll removes its
' rows in four detail tables. Validating sets ErrorCode when a required field is missing.
Imports AppDb
Imports AppDBBaseClass
Namespace AppBase
Public Class DEStruttureTeste
    Inherits AppDb.AppDbTable

    Private wStruttureTeste As AppDBBaseClass.StruttureTeste
    Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name, True)
        ' ST1 is the same table joined again, so each header can show the description of its
        ' compatible structure.
        MyBase.FromString = "(StruttureTeste ST LEFT OUTER JOIN Traduzioni T ON ST.CodTradDef=T.Codice) LEFT OUTER JOIN StruttureTeste ST1 ON ST.StruttCompatibile=ST1.Codice"
        MyBase.KeyFieldsList = "Codice"
        MyBase.FieldsNameList = "ST.Codice AS Codice,ST.CodStruttura AS CodStruttura,ST.DescStruttura AS DescStruttura,ST.TipoCE AS TipoCE,ST.CodTradDef AS CodTradDef,Descrizione,(SELECT COUNT(Codice) FROM StruttureRighe WHERE Codice=ST.Codice) AS NumRighe,ST.StruttCompatibile AS StruttCompatibile,ST1.DescStruttura AS DescStruttComp,ST.TabellaGlobale,ST.EntitaLocale,ST.TipoStruttura,ST.CodTassonomia"
        wStruttureTeste = New AppDBBaseClass.StruttureTeste(DataAdapterConn, "StruttureTeste_DE")
    End Sub
    Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal UserID As Integer)
        MyBase.New(DataAdapterConn, Name, True)
        MyBase.FromString = "StruttureTeste ST INNER JOIN UtentiStrutture ON ST.Codice = UtentiStrutture.StrutturaID LEFT OUTER JOIN Traduzioni T ON ST.CodTradDef = T.Codice LEFT OUTER JOIN StruttureTeste ST1 ON ST.StruttCompatibile = ST1.Codice"
        MyBase.KeyFieldsList = "Codice"
        MyBase.FieldsNameList = "ST.Codice AS Codice,ST.CodStruttura AS CodStruttura,ST.DescStruttura AS DescStruttura,ST.TipoCE AS TipoCE,ST.CodTradDef AS CodTradDef,Descrizione,(SELECT COUNT(Codice) FROM StruttureRighe WHERE Codice=ST.Codice) AS NumRighe,ST.StruttCompatibile AS StruttCompatibile,ST1.DescStruttura AS DescStruttComp,ST.TabellaGlobale,ST.EntitaLocale,ST.TipoStruttura,ST.CodTassonomia"
        ' The ? placeholder is filled from Param(0) at query time, so only structures linked to
        ' UserID in UtentiStrutture are returned.
        MyBase.WhereString = "UtentiStrutture.UserID = ?"
        MyBase.Param(0) = UserID
        wStruttureTeste = New AppDBBaseClass.StruttureTeste(DataAdapterConn, "StruttureTeste_DE")
    End Sub
    ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

    Public Overrides Function GetTable() As Object
        MyBase.GetTable()
        ' Setting Unique makes the DataTable reject a duplicate structure code in memory before it
        ' reaches the database. The Contains check stops a missing column from throwing.
        Dim wUnique As Boolean = MyBase.GetIntDataTable.Columns.Contains("CodStruttura")
        If wUnique Then
            MyBase.GetIntDataTable.Columns("CodStruttura").Unique = True
        End If
        wUnique = MyBase.GetIntDataTable.Columns.Contains("NumRighe")
        If wUnique Then
            ' This clears the read-only flag so NumRighe, which comes from a subquery, can be
            ' assigned in memory.
            MyBase.GetIntDataTable.Columns("NumRighe").ReadOnly = False
        End If
    End Function
    Public Overrides Function Update() As Object
        wStruttureTeste.ParameterType = 1
        Dim wRows() As DataRow
        Dim i As Integer
        wRows = SelectRowChanged(DataRowState.Modified)
        For i = 0 To wRows.GetUpperBound(0)
            ' Parameters 0 to 9 carry the new values. Parameter 10 carries the original Codice, so
            ' a row whose key was edited is still found by its old key.
            wStruttureTeste.Param(0) = wRows(i)("Codice")
            wStruttureTeste.Param(1) = wRows(i)("CodStruttura")
            wStruttureTeste.Param(2) = wRows(i)("DescStruttura")
            wStruttureTeste.Param(3) = wRows(i)("TipoCE")
            wStruttureTeste.Param(4) = wRows(i)("CodTradDef")
            wStruttureTeste.Param(5) = wRows(i)("StruttCompatibile")
            wStruttureTeste.Param(6) = wRows(i)("TabellaGlobale")
            wStruttureTeste.Param(7) = wRows(i)("EntitaLocale")
            wStruttureTeste.Param(8) = wRows(i)("TipoStruttura")
            wStruttureTeste.Param(9) = wRows(i)("CodTassonomia")
            wStruttureTeste.Param(10) = wRows(i)("Codice", DataRowVersion.Original)
            wStruttureTeste.ExecDirectCommand(AvaiableOperationType.DB_UPDATE)
            ' AcceptChanges runs after each row's command, so a second Update does not send that
            ' row again. If a command throws partway through, the remaining rows stay pending.
            wRows(i).AcceptChanges()
        Next
        wRows = SelectRowChanged(DataRowState.Deleted)
        For i = 0 To wRows.GetUpperBound(0)
            ' Detail rows are removed before their header. Only the Original version can be read
            ' on a deleted row.
            DeleteAll(wRows(i)("Codice", DataRowVersion.Original))
            wStruttureTeste.Param(0) = wRows(i)("Codice", DataRowVersion.Original) 'Aggiunto il 04/11/2004
            wStruttureTeste.ExecDirectCommand(AvaiableOperationType.DB_DELETE)
            wRows(i).AcceptChanges()
        Next
        wRows = SelectRowChanged(DataRowState.Added)
        For i = 0 To wRows.GetUpperBound(0)
            wStruttureTeste.Param(0) = wRows(i)("Codice")
            wStruttureTeste.Param(1) = wRows(i)("CodStruttura")
            wStruttureTeste.Param(2) = wRows(i)("DescStruttura")
            wStruttureTeste.Param(3) = wRows(i)("TipoCE")
            wStruttureTeste.Param(4) = wRows(i)("CodTradDef")
            wStruttureTeste.Param(5) = wRows(i)("StruttCompatibile")
            wStruttureTeste.Param(6) = wRows(i)("TabellaGlobale")
            wStruttureTeste.Param(7) = wRows(i)("EntitaLocale")
            wStruttureTeste.Param(8) = wRows(i)("TipoStruttura")
            wStruttureTeste.Param(9) = wRows(i)("CodTassonomia")
            wStruttureTeste.ExecDirectCommand(AvaiableOperationType.DB_INSERT)
            wRows(i).AcceptChanges()
        Next
    End Function
    Public Sub DeleteAll()
        ' This uses the Codice of the current row.
        DeleteAll(Me("Codice"))
    End Sub
    Public Sub DeleteAll(ByVal Codice As Integer)
        ' The delete commands borrow the select command's connection, so they run against the same
        ' database as the loaded data.
        Dim wCommand As AppDb.AppDbCommand = MyBase.GetIntDataAdapter.SelectCommand
        Dim wTable As New AppDb.AppDbTable(wCommand.Connection, "Struttura_Gen")
        With wTable
          Try
            .UseIndexForUpdate = False
            ' One WHERE clause, Codice=?, is reused while FromString changes table by table, and
            ' Param(0) is set again before each command.
            .UseWhereForUpdate = True
            .ParameterType = 1
            .FromString = "StruttureRighe"
            .WhereString = "Codice=?"
            .Param(0) = Codice
            .ExecDirectCommand(AvaiableOperationType.DB_DELETE)
            .FromString = "StruttureRigheTrad"
            .Param(0) = Codice
            .ExecDirectCommand(AvaiableOperationType.DB_DELETE)
            .FromString = "StruttureRigheForm"
            .Param(0) = Codice
            .ExecDirectCommand(AvaiableOperationType.DB_DELETE)
            .FromString = "StruttureRigheTradEcc"
            .Param(0) = Codice
            .ExecDirectCommand(AvaiableOperationType.DB_DELETE)
          Finally
            ' The helper table is disposed even if one of the deletes fails.
            .Dispose()
          End Try
        End With
    End Sub
    Public Function GetDataTable() As DataTable
        Return MyBase.GetIntDataTable()
    End Function
    Public Overrides Function Validating() As Object
        ' ErrorCode 1 means the structure code is missing or empty. ErrorCode 2 means the default
        ' translation is missing. ErrorCode 0 means the row is valid.
        If Me("CodStruttura") Is DBNull.Value OrElse Me("CodStruttura") = "" Then
            ErrorCode = 1
            Return False
        ElseIf Me("CodTradDef") Is DBNull.Value Then
            ErrorCode = 2
            Return False
        Else
            ErrorCode = 0
            Return True
        End If
    End Function
End Class
End Namespace
