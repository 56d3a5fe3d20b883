' Defines data-access tables over balance-sheet rows, application users and the companies and
' structures linked to a user, each built by setting the FROM, field, key and WHERE strings plus
' positional Param values on an AppDb table base. TrasRigheBilancio loads balance rows with their
' translations and flags rows whose mapped data is absent, and lets callers set, clear and count
' that flag in memory. DEUtenti edits the user and ACL join and writes changes through three
' helper tables in the order modified, deleted, added. The Aziende and Strutture pairs list linked
' and unlinked items and add or remove links with direct SQL.
Namespace AppBase
''' <summary>
''' Joins balance rows to their translation text and formula rows on BilancioID, Conto and
''' SottoConto, so a row appears even when no translation or formula exists.
''' </summary>
Public Class TrasRigheBilancio
    Inherits AppDb.AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "((BilanciRighe BR LEFT OUTER JOIN BilanciTraduzioni BT ON (BR.BilancioID=BT.BilancioID AND BR.Conto=BT.Conto AND BR.SottoConto=BT.SottoConto)) LEFT OUTER JOIN BilanciFormule BF ON (BR.BilancioID=BF.BilancioID AND BR.Conto=BF.Conto AND BR.SottoConto=BF.SottoConto))"
        Me.KeyFieldsList = "BilancioID,Conto,Sottoconto,CodTraduzione"
        Me.FieldsNameList = "BR.BilancioID ,BR.Conto AS Conto,BR.Sottoconto AS Sottoconto,BT.Descrizione AS Descrizione,CodTraduzione"

    End Sub
    ''' <summary>
    ''' Builds on the two-argument constructor and then swaps the query for one that adds the
    ''' DatiAssenti column. Select Case True takes the first true flag, so Conti wins when both are
    ''' set. If both are False, the join set by the other constructor stays in effect.
    ''' </summary>
    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal Conti As Boolean, ByVal SottoConti As Boolean, ByVal CodiceBilancio As Integer, ByVal CodTraduzione As Integer)
        Me.New(DataAdapterConn, Name)
        Select Case True
            Case Conti = True
                ' DA gathers the Conto values of two sets: 'F' Trascodifica rows whose
                ' ContoDatiBil has no matching DatiBilancio code for this balance, and 'T' rows
                ' matched by prefix (ContoDatiBil followed by '%') against codes not already
                ' mapped by 'F' rows. A non-null DA.Conto in the result marks the row.
                MyBase.FromString = "(((BilanciRighe BR LEFT OUTER JOIN (SELECT * FROM BilanciTraduzioni WHERE CodTraduzione=?) BT ON (BR.BilancioID=BT.BilancioID AND BR.Conto=BT.Conto AND BR.SottoConto=BT.SottoConto)))) LEFT OUTER JOIN ((SELECT DISTINCT CodiceBilancio,Conto FROM (Trascodifica T LEFT OUTER JOIN (DatiBilancio DB INNER JOIN BilanciDatiBilancio BDB ON (BDB.DatiBilancioID=DB.CodDefinizione)) ON (T.ContoDatiBil=DB.CodConto AND T.CodiceBilancio=BDB.BilancioID)) Where T.CodiceBilancio=? AND T.CapoConto='F' And CodConto IS NULL) UNION (SELECT T.CodiceBilancio,T.Conto FROM (SELECT DISTINCT DB.CodConto,Descrizione FROM DatiBilancio DB INNER JOIN BilanciDatiBilancio BDB ON (DB.CodDefinizione=BDB.DatiBilancioID) WHERE BDB.BilancioID=?) PC1,(SELECT ContoDatiBil+'%' AS ContoDatiBil1,Conto,SottoConto,CodiceBilancio FROM Trascodifica WHERE CapoConto='T' And CodiceBilancio=?) T WHERE PC1.CodConto LIKE T.ContoDatiBil1 AND PC1.CodConto NOT IN (SELECT ContoDatiBil FROM Trascodifica WHERE CodiceBilancio=? And CapoConto='F') GROUP BY T.CodiceBilancio,T.Conto,T.SottoConto HAVING COUNT(*)=0)) DA ON (BR.BilancioID=DA.CodiceBilancio AND BR.Conto=DA.Conto)"
                Me.KeyFieldsList = "BilancioID,Conto,Sottoconto,CodTraduzione"
                Me.FieldsNameList = "BR.BilancioID ,BR.Conto AS Conto,BR.Sottoconto AS Sottoconto,BT.Descrizione AS Descrizione,CodTraduzione,DA.Conto AS DatiAssenti,TipoConto"
                ' Account-level rows are the ones whose Sottoconto is '000'. The SottoConti branch
                ' selects the opposite set.
                Me.WhereString = "BR.Sottoconto='000' AND BR.BilancioID=?"
            Case SottoConti = True
                ' Same as the Conti query, but DA also carries SottoConto and joins on it, so each
                ' sub-account is flagged individually rather than by account.
                MyBase.FromString = "(((BilanciRighe BR LEFT OUTER JOIN (SELECT * FROM BilanciTraduzioni WHERE CodTraduzione=?) BT ON (BR.BilancioID=BT.BilancioID AND BR.Conto=BT.Conto AND BR.SottoConto=BT.SottoConto)))) LEFT OUTER JOIN ((SELECT DISTINCT CodiceBilancio,Conto,SottoConto FROM (Trascodifica T LEFT OUTER JOIN (DatiBilancio DB INNER JOIN BilanciDatiBilancio BDB ON (BDB.DatiBilancioID=DB.CodDefinizione)) ON (T.ContoDatiBil=DB.CodConto AND T.CodiceBilancio=BDB.BilancioID)) Where T.CodiceBilancio=? AND T.CapoConto='F' And CodConto IS NULL) UNION (SELECT T.CodiceBilancio,T.Conto,T.SottoConto FROM (SELECT DISTINCT DB.CodConto,Descrizione FROM DatiBilancio DB INNER JOIN BilanciDatiBilancio BDB ON (DB.CodDefinizione=BDB.DatiBilancioID) WHERE BDB.BilancioID=?) PC1,(SELECT ContoDatiBil+'%' AS ContoDatiBil1,Conto,SottoConto,CodiceBilancio FROM Trascodifica WHERE CapoConto='T' And CodiceBilancio=?) T WHERE PC1.CodConto LIKE T.ContoDatiBil1 AND PC1.CodConto NOT IN (SELECT ContoDatiBil FROM Trascodifica WHERE CodiceBilancio=? And CapoConto='F') GROUP BY T.CodiceBilancio,T.Conto,T.SottoConto HAVING COUNT(*)=0)) DA ON (BR.BilancioID=DA.CodiceBilancio AND BR.Conto=DA.Conto AND BR.SottoConto=DA.SottoConto)"
                Me.KeyFieldsList = "BilancioID,Conto,Sottoconto,CodTraduzione"
                Me.FieldsNameList = "BR.BilancioID ,BR.Conto AS Conto,BR.Sottoconto AS Sottoconto,BT.Descrizione AS Descrizione,CodTraduzione,DA.Conto AS DatiAssenti"
                Me.WhereString = "BR.Sottoconto<>'000' AND BR.BilancioID=?"
        End Select
        ' Slots follow the textual order of the '?' markers: CodTraduzione in the BT subquery,
        ' then four CodiceBilancio markers inside DA, then the one in WhereString. For example,
        ' with CodTraduzione 2 and CodiceBilancio 7, the values are 2,7,7,7,7,7.
        Me.Param(0) = CodTraduzione
        Me.Param(1) = CodiceBilancio
        Me.Param(2) = CodiceBilancio
        Me.Param(3) = CodiceBilancio
        Me.Param(4) = CodiceBilancio
        Me.Param(5) = CodiceBilancio
    End Sub
    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property
    ''' <summary>
    ''' Makes DatiAssenti writable after loading, so ImpostaDatoAssente and AnnullaDatoAssente can
    ''' assign to it. The column is only touched when present, because the two-argument constructor
    ''' does not select it.
    ''' </summary>
    Public Overrides Function GetTable() As Object
        Dim Result As Object = MyBase.GetTable()
        If GetIntDataTable.Columns.Contains("DatiAssenti") Then
            GetIntDataTable.Columns("DatiAssenti").ReadOnly = False
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Marks only the first row that matches Conto and SottoConto by writing Conto into
    ''' DatiAssenti. When nothing matches, the table is left untouched.
    ''' </summary>
    Public Sub ImpostaDatoAssente(ByRef Conto As String, ByRef SottoConto As String)

        Dim Rows() As DataRow
        Rows = GetIntDataTable.Select("Conto='" & Conto & "' And SottoConto='" & SottoConto & "'")

        If Rows.Length > 0 Then
            Rows(0)("DatiAssenti") = Conto
            ' AcceptChanges keeps the row Unchanged, so this in-memory flag is not picked up later
            ' as a pending change to save.
            Rows(0).AcceptChanges()
        End If

    End Sub
    ''' <summary>
    ''' Targets the account-level row, which has the sottoconto '000'.
    ''' </summary>
    Public Sub ImpostaDatoAssente(ByRef Conto As String)

        ImpostaDatoAssente(Conto, "000")

    End Sub
    ''' <summary>
    ''' Reverses ImpostaDatoAssente by storing DBNull in the first matching row, again accepting the
    ''' change so it stays local.
    ''' </summary>
    Public Sub AnnullaDatoAssente(ByRef Conto As String, ByRef SottoConto As String)

        Dim Rows() As DataRow
        Rows = GetIntDataTable.Select("Conto='" & Conto & "' And SottoConto='" & SottoConto & "'")

        If Rows.Length > 0 Then
            Rows(0)("DatiAssenti") = System.DBNull.Value
            Rows(0).AcceptChanges()
        End If

    End Sub
    Public Sub AnnullaDatoAssente(ByRef Conto As String)

        AnnullaDatoAssente(Conto, "000")

    End Sub

    ''' <summary>
    ''' Counts matching rows whose DatiAssenti is not null. With the SottoConti layout, each Conto
    ''' and SottoConto pair usually identifies a single row, so the result is 0 or 1.
    ''' </summary>
    Public Function ContaDatiAssenti(ByRef Conto As String, ByRef SottoConto As String) As Integer

        Return GetIntDataTable.Compute("COUNT(DatiAssenti)", "Conto='" & Conto & "' And SottoConto='" & SottoConto & "' And Not DatiAssenti Is Null")

    End Function
    ''' <summary>
    ''' Omits the SottoConto filter, so it counts flagged rows across every sub-account of the
    ''' Conto. For example, rows 000, 001 and 002 with only 001 flagged give 1.
    ''' </summary>
    Public Function ContaDatiAssenti(ByRef Conto As String)

        Return GetIntDataTable.Compute("COUNT(DatiAssenti)", "Conto='" & Conto & "' And Not DatiAssenti Is Null")

    End Function

    Public Function GetDataTable() As System.Data.DataTable
        Return GetIntDataTable()
    End Function

End Class
''' <summary>
''' Edits users joined to their access rows for one application code. The three helper tables, which
''' share this connection, perform the actual writes in Update.
''' </summary>
Public Class DEUtenti
    Inherits AppDb.AppDbTable

    Private _Users As AppDBBaseClass.Users
    Private _UtentiACL As AppDBBaseClass.UtentiACL
    Private _UtentiCfg As AppDBBaseClass.UtentiConfigurazioni
    Private _CodApp As Integer
    ''' <summary>
    ''' When True, Update stores the value returned by AppObject.AppEnv.HashPwd instead of the typed
    ''' password.
    ''' </summary>
    Public HashPwd As Boolean = False

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal CodApp As Integer)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "Utenti INNER JOIN Utenti_ACL ON Utenti.UserID = Utenti_ACL.UserID"
        Me.FieldsNameList = "Utenti.UserID,Utenti.UserName,Utenti.Password,Utenti.EntitaLocale,Utenti_ACL.GruppoID,Utenti_ACL.Area"
        Me.KeyFieldsList = "Utenti.UserID"
        ' Lists every user of the given application except UserID 1.
        Me.WhereString = "Utenti.UserID <> 1 AND Utenti_ACL.CodApp = " & CodApp.ToString
        ' New rows start with UserID 0, Area "F" and EntitaLocale "T".
        Me.LoadDefaultValue = True
        Me.DefaultValues("UserID") = 0
        Me.DefaultValues("Area") = "F"
        Me.DefaultValues("EntitaLocale") = "T"

        _Users = New AppDBBaseClass.Users(DataAdapterConn, "Utenti")
        _UtentiACL = New AppDBBaseClass.UtentiACL(DataAdapterConn, "UtentiACL")
        _UtentiCfg = New AppDBBaseClass.UtentiConfigurazioni(DataAdapterConn, "UtentiConfigurazioni")
        _CodApp = CodApp
    End Sub

    ''' <summary>
    ''' Same setup as the other constructor, but the filter keeps only the given user's access row
    ''' for this application.
    ''' </summary>
    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal CodApp As Integer, ByVal UserID As Integer)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "Utenti INNER JOIN Utenti_ACL ON Utenti.UserID = Utenti_ACL.UserID"
        Me.FieldsNameList = "Utenti.UserID,Utenti.UserName,Utenti.Password,Utenti.EntitaLocale,Utenti_ACL.GruppoID,Utenti_ACL.Area"
        Me.KeyFieldsList = "Utenti.UserID"
        Me.WhereString = "Utenti_ACL.UserID = " & UserID.ToString & " AND Utenti_ACL.CodApp = " & CodApp.ToString
        Me.LoadDefaultValue = True
        Me.DefaultValues("UserID") = 0
        Me.DefaultValues("Area") = "F"
        Me.DefaultValues("EntitaLocale") = "T"

        _Users = New AppDBBaseClass.Users(DataAdapterConn, "Utenti")
        _UtentiACL = New AppDBBaseClass.UtentiACL(DataAdapterConn, "UtentiACL")
        _UtentiCfg = New AppDBBaseClass.UtentiConfigurazioni(DataAdapterConn, "UtentiConfigurazioni")
        _CodApp = CodApp
    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property
    Public Function GetDataTable() As System.Data.DataTable
        Return GetIntDataTable()
    End Function
    ''' <summary>
    ''' Stops before any write if Validating fails. Otherwise it processes modified rows, then
    ''' deleted rows, then added rows. After each row is written, AcceptChanges removes it from
    ''' later SelectRowChanged results.
    ''' </summary>
    Public Overrides Function Update()
        Dim Rows() As DataRow
        Dim y As Integer

        If Not Validating() Then
            Exit Function
        End If


        ' Puts each helper table into external-parameter mode before its Param slots are filled
        ' below.
        _Users.ParameterType = ParameterTypeAvaiable.EXTERNAL
        _UtentiACL.ParameterType = ParameterTypeAvaiable.EXTERNAL
        _UtentiCfg.ParameterType = ParameterTypeAvaiable.EXTERNAL

        Rows = SelectRowChanged(System.Data.DataRowState.Modified)
        For y = 0 To Rows.GetUpperBound(0)
            If HashPwd Then
                ' Appending "" turns DBNull into an empty string for the comparison. The password
                ' is hashed only when it differs from the loaded value, so an unchanged stored
                ' hash is not hashed a second time.
                If (Rows(y)("Password", DataRowVersion.Original) & "") <> (Rows(y)("Password") & "") Then
                    Rows(y)("Password") = AppObject.AppEnv.HashPwd(Rows(y)("Password"))
                End If
            End If
            _Users.Param(0) = Rows(y)("UserID")
            _Users.Param(1) = Rows(y)("UserName")
            _Users.Param(2) = Rows(y)("Password")
            _Users.Param(3) = Rows(y)("EntitaLocale")
            ' The last slot carries the original UserID, so the target row is still found when the
            ' key itself was edited.
            _Users.Param(4) = Rows(y)("UserID", DataRowVersion.Original)
            _Users.ExecDirectCommand(AvaiableOperationType.DB_UPDATE)

            ' For the ACL table, slot 0 holds the new application code and slots 4 and 5 hold the
            ' application code and original UserID that locate the row.
            _UtentiACL.Param(0) = _CodApp
            _UtentiACL.Param(1) = Rows(y)("UserID")
            _UtentiACL.Param(2) = Rows(y)("GruppoID")
            _UtentiACL.Param(3) = Rows(y)("Area")
            _UtentiACL.Param(4) = _CodApp
            _UtentiACL.Param(5) = Rows(y)("UserID", DataRowVersion.Original)
            _UtentiACL.ExecDirectCommand(AvaiableOperationType.DB_UPDATE)


            Rows(y).AcceptChanges()
        Next

        ' A deleted row has no Current version, so every value here is read from the Original
        ' version. The user, its ACL row and its configuration row for this application are all
        ' removed.
        Rows = SelectRowChanged(System.Data.DataRowState.Deleted)
        For y = 0 To Rows.GetUpperBound(0)

            _Users.Param(0) = Rows(y)("UserID", DataRowVersion.Original)
            _Users.ExecDirectCommand(AvaiableOperationType.DB_DELETE)

            _UtentiACL.Param(0) = _CodApp
            _UtentiACL.Param(1) = Rows(y)("UserID", DataRowVersion.Original)
            _UtentiACL.ExecDirectCommand(AvaiableOperationType.DB_DELETE)

            _UtentiCfg.Param(0) = _CodApp
            _UtentiCfg.Param(1) = Rows(y)("UserID", DataRowVersion.Original)
            _UtentiCfg.ExecDirectCommand(AvaiableOperationType.DB_DELETE)

            Rows(y).AcceptChanges()
        Next

        Rows = SelectRowChanged(System.Data.DataRowState.Added)
        For y = 0 To Rows.GetUpperBound(0)

            ' Added rows have no previous value to compare against, so the password is always
            ' hashed when HashPwd is set.
            If HashPwd Then
                Rows(y)("Password") = AppObject.AppEnv.HashPwd(Rows(y)("Password"))
            End If

            _Users.Param(0) = Rows(y)("UserID")
            _Users.Param(1) = Rows(y)("UserName")
            _Users.Param(2) = Rows(y)("Password")
            _Users.Param(3) = Rows(y)("EntitaLocale")
            _Users.ExecDirectCommand(AvaiableOperationType.DB_INSERT)

            _UtentiACL.Param(0) = _CodApp
            _UtentiACL.Param(1) = Rows(y)("UserID")
            _UtentiACL.Param(2) = Rows(y)("GruppoID")
            _UtentiACL.Param(3) = Rows(y)("Area")
            _UtentiACL.ExecDirectCommand(AvaiableOperationType.DB_INSERT)

            ' Seeds the new user's configuration for this application. Slots 6, 9 and 12 take
            ' three consecutive years ending with the current one, and the remaining slots take
            ' fixed values.
            _UtentiCfg.Param(0) = _CodApp
            _UtentiCfg.Param(1) = Rows(y)("UserID")
            _UtentiCfg.Param(2) = -1
            _UtentiCfg.Param(3) = -1
            _UtentiCfg.Param(4) = -1
            _UtentiCfg.Param(5) = 1
            _UtentiCfg.Param(6) = Date.Today.Year
            _UtentiCfg.Param(7) = -1
            _UtentiCfg.Param(8) = 1
            _UtentiCfg.Param(9) = Date.Today.Year - 1
            _UtentiCfg.Param(10) = -1
            _UtentiCfg.Param(11) = 1
            _UtentiCfg.Param(12) = Date.Today.Year - 2
            _UtentiCfg.Param(13) = -1
            _UtentiCfg.Param(14) = -1
            _UtentiCfg.ExecDirectCommand(AvaiableOperationType.DB_INSERT)


            Rows(y).AcceptChanges()
        Next


    End Function

    ''' <summary>
    ''' Sets ErrorCode to 1 for an empty UserName, 2 for an empty Password or 3 for a null GruppoID,
    ''' and stops at the first failure. When there is no current row it returns True, and only the
    ''' current row is checked.
    ''' </summary>
    Public Overrides Function Validating()

        ErrorCode = 0

        If GetCurrentRow() Is Nothing Then
            Validating = True
            Exit Function
        End If


        If Item("UserName") & "" = "" Then
            ErrorCode = 1
            Validating = False
            Exit Function
        End If
        If Item("Password") & "" = "" Then
            ErrorCode = 2
            Validating = False
            Exit Function
        End If
        ' Only DBNull fails this check. Appending "" is not used here, so any non-null group value
        ' passes.
        If Item("GruppoID") Is DBNull.Value Then
            ErrorCode = 3
            Validating = False
            Exit Function
        End If


        Return True

    End Function

End Class
''' <summary>
''' Lists the companies not yet linked to the user. The left join runs against that user's links
''' only, and the WHERE keeps rows with no match.
''' </summary>
Public Class DEAziendeUtente
    Inherits AppDb.AppDbLGTable

    Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal UserID As Integer)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "Aziende LEFT OUTER JOIN (SELECT * FROM UtentiAziende WHERE UserID = ?) UtentiAziende ON Aziende.Codice = UtentiAziende.AziendaID"
        Me.FieldsNameList = "Aziende.Codice,UtentiAziende.UserID,Aziende.CodAzienda,Aziende.RagioneSociale"
        Me.WhereString = "UtentiAziende.UserID Is Null"
        Me.KeyFieldsList = "Aziende.Codice"
        ' Fills the '?' inside the FROM subquery.
        Me.Param(0) = UserID
    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property
    Public Function GetDataTable() As System.Data.DataTable
        Return GetIntDataTable()
    End Function

End Class
''' <summary>
''' Lists the companies already linked to the user through UtentiAziende.
''' </summary>
Public Class DEUtentiAziende
    Inherits AppDb.AppDbLGTable

    Private _UserID As Integer
    Private _Conn As AppDb.AppDbConnection

    Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal UserID As Integer)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "Aziende INNER JOIN UtentiAziende ON Aziende.Codice = UtentiAziende.AziendaID"
        Me.FieldsNameList = "Aziende.Codice,UtentiAziende.UserID,Aziende.CodAzienda,Aziende.RagioneSociale"
        Me.WhereString = "UserID = ?"
        Me.KeyFieldsList = "Aziende.Codice"
        Me.Param(0) = UserID
        _UserID = UserID
        _Conn = DataAdapterConn
    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property
    Public Function GetDataTable() As System.Data.DataTable
        Return GetIntDataTable()
    End Function

    ''' <summary>
    ''' Inserts the link immediately on the stored connection, outside the adapter. The loaded
    ''' DataTable does not show the new link until it is reloaded.
    ''' </summary>
    Function AddAzienda(ByVal AziendaID As Integer)
        ' Creates the command with the same provider type as the select command's connection, so
        ' the SQL runs through the matching provider.
        Dim Cmd As New AppDb.AppDbCommand(GetIntDataAdapter.SelectCommand.Connection.ProviderType)
        Cmd.Connection = _Conn
        Cmd.CommandText = "INSERT INTO UtentiAziende (UserID, AziendaID) VALUES (" & _UserID.ToString & "," & AziendaID.ToString & ")"
        Cmd.ExecuteNonQuery()
    End Function

    ''' <summary>
    ''' Deletes the link directly. The link table is keyed by the UserID given at construction and
    ''' this AziendaID.
    ''' </summary>
    Function RemoveAzienda(ByVal AziendaID As Integer)
        Dim Cmd As New AppDb.AppDbCommand(GetIntDataAdapter.SelectCommand.Connection.ProviderType)
        Cmd.Connection = _Conn
        Cmd.CommandText = "DELETE FROM UtentiAziende WHERE UserID = " & _UserID.ToString & " AND AziendaID = " & AziendaID.ToString
        Cmd.ExecuteNonQuery()
    End Function

End Class
''' <summary>
''' Structure counterpart of DEAziendeUtente: it lists structures with no UtentiStrutture row for
''' the user.
''' </summary>
Public Class DEStruttureUtente
    Inherits AppDb.AppDbLGTable

    Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal UserID As Integer)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "StruttureTeste LEFT OUTER JOIN (SELECT * FROM UtentiStrutture WHERE UserID = ?) UtentiStrutture ON StruttureTeste.Codice = UtentiStrutture.StrutturaID"
        Me.FieldsNameList = "UtentiStrutture.UserID,StruttureTeste.Codice,StruttureTeste.CodStruttura,StruttureTeste.DescStruttura"
        Me.WhereString = "UserID = ?"
        ' This second assignment replaces the previous one, so the filter in effect keeps only the
        ' unmatched structures.
        Me.WhereString = "UtentiStrutture.UserID Is Null"
        Me.KeyFieldsList = "StruttureTeste.Codice"
        Me.Param(0) = UserID
    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property
    Public Function GetDataTable() As System.Data.DataTable
        Return GetIntDataTable()
    End Function

End Class
''' <summary>
''' Lists the structures linked to the user, and adds or removes links with direct SQL in the same
''' way as DEUtentiAziende.
''' </summary>
Public Class DEUtentiStrutture
    Inherits AppDb.AppDbLGTable

    Private _UserID As Integer
    Private _Conn As AppDb.AppDbConnection

    Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal UserID As Integer)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "StruttureTeste INNER JOIN UtentiStrutture ON StruttureTeste.Codice = UtentiStrutture.StrutturaID"
        Me.FieldsNameList = "UtentiStrutture.UserID,StruttureTeste.Codice,StruttureTeste.CodStruttura,StruttureTeste.DescStruttura"
        Me.WhereString = "UserID = ?"
        Me.KeyFieldsList = "StruttureTeste.Codice"
        Me.Param(0) = UserID
        _UserID = UserID
        _Conn = DataAdapterConn
    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property
    Public Function GetDataTable() As System.Data.DataTable
        Return GetIntDataTable()
    End Function

    ''' <summary>
    ''' Runs the insert at once on the stored connection. Any loaded table must be refreshed to show
    ''' the change.
    ''' </summary>
    Function AddStruttura(ByVal StrutturaID As Integer)
        Dim Cmd As New AppDb.AppDbCommand(GetIntDataAdapter.SelectCommand.Connection.ProviderType)
        Cmd.Connection = _Conn
        Cmd.CommandText = "INSERT INTO UtentiStrutture (UserID, StrutturaID) VALUES (" & _UserID.ToString & "," & StrutturaID.ToString & ")"
        Cmd.ExecuteNonQuery()
    End Function

    ''' <summary>
    ''' Removes the user and structure link directly, without touching the loaded rows.
    ''' </summary>
    Function RemoveStruttura(ByVal StrutturaID As Integer)
        Dim Cmd As New AppDb.AppDbCommand(GetIntDataAdapter.SelectCommand.Connection.ProviderType)
        Cmd.Connection = _Conn
        Cmd.CommandText = "DELETE FROM UtentiStrutture WHERE UserID = " & _UserID.ToString & " AND StrutturaID = " & StrutturaID.ToString
        Cmd.ExecuteNonQuery()
    End Function

End Class
End Namespace
