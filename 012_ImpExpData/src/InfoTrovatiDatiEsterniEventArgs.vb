''' <summary>
''' Event data built from a table code, a local database code and an external code, all fixed at
''' construction. A handler can fill in a connection and a definition code, and can set
''' SaltaImportazione.
''' </summary>
Public Class InfoTrovatiDatiEsterniEventArgs
    Inherits EventArgs
    ''' <summary>
    ''' Defaults to False, so nothing is skipped unless a handler sets it.
    ''' </summary>
    Public SaltaImportazione As Boolean = False
    Private prvCodDBLocEst As String
    Private prvDBLocConn As AppDb.AppDbConnection
    Private prvCodDBLoc As Integer
    Private prvCodTabella As String
    Private prvCodDefinizione As Integer

    Sub New(ByVal CodiceTabella As String, ByVal CodDBLoc As Integer, ByVal CodDBLocEst As String)
        prvCodDBLoc = CodDBLoc
        prvCodDBLocEst = CodDBLocEst
        prvCodTabella = CodiceTabella
    End Sub
    Public ReadOnly Property CodDBLocEst() As String
        Get
            Return prvCodDBLocEst
        End Get
    End Property
    Public ReadOnly Property CodDBLoc() As Integer
        Get
            Return prvCodDBLoc
        End Get
    End Property
    Public ReadOnly Property CodiceTabella() As String
        Get
            Return prvCodTabella
        End Get
    End Property

    ''' <summary>
    ''' Stays Nothing until a handler assigns it.
    ''' </summary>
    Public Property ConnessioneDBLoc() As AppDb.AppDbConnection
        Get
            Return prvDBLocConn
        End Get
        Set(ByVal Value As AppDb.AppDbConnection)
            prvDBLocConn = Value
        End Set
    End Property
    Public Property CodDefinizione() As Integer
        Get
            Return prvCodDefinizione
        End Get
        Set(ByVal Value As Integer)
            prvCodDefinizione = Value
        End Set
    End Property


End Class
