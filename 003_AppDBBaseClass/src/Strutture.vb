''' <summary>
''' Wraps five account-structure tables, each as a thin subclass of AppDb.AppDbTable. Each
''' constructor names the source table in FromString and the key columns in KeyFieldsList. Each
''' class then passes the base's internal DataTable, adapter, build flag or schema loading through
''' public members. StruttureRigheTrad and StruttureRigheTradEcc also keep the connection they
''' receive. This lets DeleteTrad and DeleteTradEcc send a DELETE straight to the database instead
''' of going through the loaded DataTable.
''' </summary>
Public Class StruttureRiclassifiche
    Inherits AppDb.AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "StruttureRiclassifiche"
        ' The key spans Codice plus both source and destination Conto/Sottoconto pairs, so one
        ' source pair under a Codice may appear in several rows as long as the destinations
        ' differ.
        MyBase.KeyFieldsList = "Codice,ContoSrc,SottocontoSrc,ContoDest,SottocontoDest"
    End Sub
    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property
    Public Function GetDataTable() As DataTable
        Return MyBase.GetIntDataTable()
    End Function

End Class
Public Class StruttureRighe
    Inherits AppDb.AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "StruttureRighe"
        ' Rows are identified by Codice, Conto and Sottoconto. The translation and form tables
        ' below extend this same key by one column.
        MyBase.KeyFieldsList = "Codice,Conto,Sottoconto"
    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

    Public Property TableBuildState() As Boolean
        Get
            Return MyBase.TableBuildState

        End Get

        Set(ByVal Value As Boolean)
            MyBase.TableBuildState = Value
        End Set
    End Property
    Public Function GetDataTable() As DataTable
        Return MyBase.GetIntDataTable()
    End Function


    Public Property DataAdapter() As IDbDataAdapter
        Get
            Return MyBase.GetIntDataAdapter()
        End Get
        Set(ByVal Value As IDbDataAdapter)

        End Set
    End Property
End Class
Public Class StruttureRigheForm
    Inherits AppDb.AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "StruttureRigheForm"
        ' Adding Tipo to the key lets one Codice/Conto/Sottoconto line carry one row for each Tipo
        ' value.
        MyBase.KeyFieldsList = "Codice,Conto,Sottoconto,Tipo"
    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

    Public Property TableBuildState() As Boolean
        Get
            Return MyBase.TableBuildState

        End Get

        Set(ByVal Value As Boolean)
            MyBase.TableBuildState = Value
        End Set
    End Property
    Public Function GetDataTable() As DataTable
        Return MyBase.GetIntDataTable()
    End Function

    Public Sub GetTableSchema()
        MyBase.GetTableSchema()
    End Sub

End Class

Public Class StruttureRigheTrad
    Inherits AppDb.AppDbTable

    ''' <summary>
    ''' Stored so DeleteTrad can build its own command on the same connection the base adapter was
    ''' given.
    ''' </summary>
    Private Conn As AppDb.AppDbConnection

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "StruttureRigheTrad"
        ' CodTraduzione completes the key, giving one row per translation of the same structure
        ' line.
        MyBase.KeyFieldsList = "Codice,Conto,Sottoconto,CodTraduzione"
        Conn = DataAdapterConn
    End Sub
    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

    Public Property TableBuildState() As Boolean
        Get
            Return MyBase.TableBuildState

        End Get

        Set(ByVal Value As Boolean)
            MyBase.TableBuildState = Value
        End Set
    End Property
    Public Function GetDataTable() As DataTable
        Return MyBase.GetIntDataTable()
    End Function


    Public Property DataAdapter() As IDbDataAdapter
        Get
            Return MyBase.GetIntDataAdapter()
        End Get
        Set(ByVal Value As IDbDataAdapter)

        End Set
    End Property

    ''' <summary>
    ''' Removes every translation row for one structure line in a single statement, whatever its
    ''' CodTraduzione. Rows already loaded into this object's DataTable are not changed by this
    ''' call.
    ''' </summary>
    Public Sub DeleteTrad(ByVal Codice As Integer, ByVal Conto As String, ByVal Sottoconto As String)
        Dim strSQL As String = ""
        Dim Cmd As New AppDb.AppDbCommand(Conn.ProviderType)
        Cmd.Connection = Conn
        ' Codice is an Integer and goes in unquoted. Conto and Sottoconto are quoted with each
        ' embedded apostrophe doubled, so a value such as A'B is sent as 'A''B'.
        strSQL = "DELETE FROM StruttureRigheTrad WHERE Codice = " & Codice & " AND Conto = '" & Replace(Conto, "'", "''") & "' AND SottoConto = '" & Replace(Sottoconto, "'", "''") & "'"
        Cmd.CommandText = strSQL
        Cmd.ExecuteNonQuery()
    End Sub

End Class

Public Class StruttureRigheTradEcc
    Inherits AppDb.AppDbTable

    Private Conn As AppDb.AppDbConnection

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "StruttureRigheTradEcc"
        MyBase.KeyFieldsList = "Codice,Conto,Sottoconto,CodTraduzione"
        Conn = DataAdapterConn
    End Sub
    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property
    Public Function GetDataTable() As DataTable
        Return MyBase.GetIntDataTable()
    End Function

    ''' <summary>
    ''' Same pattern as DeleteTrad, against StruttureRigheTradEcc: one DELETE covering all
    ''' CodTraduzione rows of the given Codice, Conto and Sottoconto.
    ''' </summary>
    Public Sub DeleteTradEcc(ByVal Codice As Integer, ByVal Conto As String, ByVal Sottoconto As String)
        Dim strSQL As String = ""
        Dim Cmd As New AppDb.AppDbCommand(Conn.ProviderType)
        Cmd.Connection = Conn
        strSQL = "DELETE FROM StruttureRigheTradEcc WHERE Codice = " & Codice & " AND Conto = '" & Replace(Conto, "'", "''") & "' AND SottoConto = '" & Replace(Sottoconto, "'", "''") & "'"
        Cmd.CommandText = strSQL
        Cmd.ExecuteNonQuery()
    End Sub

End Class
