''' <summary>
''' Carries the codes found while importing a table to whoever handles the event, and reads the
''' table and extra data already linked to a bilancio. InfoTrovataTabellaEventArgs gets the internal
''' and external codes plus the structure header row in its constructor. Its connection, CodTabella
''' and CodDefinizione stay empty or zero until set afterwards. DatiTabellaEsistenti and
''' DatiExtraEsistenti share one pattern: a join fixed in the constructor, then a filtered read per
''' bilancio. The two exception classes add no members, so only their type tells them apart.
''' </summary>
Public Class InfoTrovataTabellaEventArgs
    Inherits EventArgs

    Private prvCodDBLocEst As String
    Private prvCodIntTabella As String
    Private prvCodTabellaEst As String
    Private prvDBLocConn As AppDb.AppDbConnection
    Private prvCodTabella, prvCodDBLoc As Integer
    Private prvCodDefinizione As Integer
    Private prvTestaStrutturaTabella As DataRow
    ''' <summary>
    ''' Starts as False; it is public and writable, so whoever receives the arguments can set it
    ''' after the event is raised.
    ''' </summary>
    Public SaltaImportazione As Boolean = False
    ''' <summary>
    ''' Connection, CodTabella and CodDefinizione are not taken here, so they read as Nothing and 0
    ''' until assigned through their setters.
    ''' </summary>
    Public Sub New(ByVal CodDBLoc As Integer, ByVal CodIntTabella As String, _
                    ByVal CodDBLocEst As String, ByVal CodTabellaEst As String, _
                    ByVal TestaStrutturaTabella As DataRow)
        prvCodDBLoc = CodDBLoc
        prvCodIntTabella = CodIntTabella
        prvCodTabellaEst = CodTabellaEst
        prvCodDBLocEst = CodDBLocEst
        prvTestaStrutturaTabella = TestaStrutturaTabella
    End Sub
    ReadOnly Property CodDBLocEst() As String
        Get
            CodDBLocEst = prvCodDBLocEst
        End Get
    End Property
    ReadOnly Property CodTabellaEst() As String
        Get
            CodTabellaEst = prvCodTabellaEst
        End Get
    End Property
    ReadOnly Property CodDBLoc() As Integer
        Get
            CodDBLoc = prvCodDBLoc
        End Get
    End Property
    ReadOnly Property CodIntTabella() As String
        Get
            CodIntTabella = prvCodIntTabella
        End Get
    End Property
    ReadOnly Property TestaStrutturaTabella() As DataRow
        Get
            TestaStrutturaTabella = prvTestaStrutturaTabella
        End Get
    End Property
    Property ConnessioneDBLoc() As AppDb.AppDbConnection
        Get
            ConnessioneDBLoc = prvDBLocConn
        End Get
        Set(ByVal Value As AppDb.AppDbConnection)
            prvDBLocConn = Value
        End Set
    End Property
    Property CodTabella() As Integer
        Get
            CodTabella = prvCodTabella
        End Get
        Set(ByVal Value As Integer)
            prvCodTabella = Value
        End Set
    End Property
    Property CodDefinizione() As Integer
        Get
            CodDefinizione = prvCodDefinizione
        End Get
        Set(ByVal Value As Integer)
            prvCodDefinizione = Value
        End Set
    End Property
End Class

Public Class DatiTabellaEsistenti
    Inherits AppDb.AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        ' The inner join keeps only definitions that have a row in BilanciDatiTabella, linked by
        ' CodDefinizione equal to DatiTabellaID.
        Me.FromString = "DatiTabella DT INNER JOIN BilanciDatiTabella BDT ON DT.CodDefinizione=BDT.DatiTabellaID"
        Me.FieldsNameList = "CodDefinizione,CodInterno,Codice"
    End Sub
    Public Sub LeggiDatiBilancio(ByVal CodiceBilancio As Integer)
        ' Reset empties the internal DataTable, schema included, so a second call does not mix in
        ' rows from the previous bilancio.
        Me.GetIntDataTable.Reset()
        Me.ParameterType = AppDb.AppDbTable.ParameterTypeAvaiable.EXTERNAL
        ' The single placeholder is bound positionally by Param(0); with CodiceBilancio 5 the
        ' filter becomes BilancioID=5.
        Me.WhereString = "BilancioID=?"
        Me.Param(0) = CodiceBilancio
        Me.GetTable()
    End Sub
    Public Function GetDataTable() As DataTable
        GetDataTable = Me.GetIntDataTable()
    End Function
End Class

Public Class DatiExtraEsistenti
    Inherits AppDb.AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        ' Same pattern as DatiTabellaEsistenti, joining DatiExtra to BilanciDatiExtra on
        ' CodDefinizione equal to DatiExtraID.
        Me.FromString = "DatiExtra DE INNER JOIN BilanciDatiExtra BDE ON DE.CodDefinizione=BDE.DatiExtraID"
        Me.FieldsNameList = "CodDefinizione,CodInterno,Codice"
    End Sub
    Public Sub LeggiDatiBilancio(ByVal CodiceBilancio As Integer)
        Me.GetIntDataTable.Reset()
        Me.ParameterType = AppDb.AppDbTable.ParameterTypeAvaiable.EXTERNAL
        Me.WhereString = "BilancioID=?"
        Me.Param(0) = CodiceBilancio
        Me.GetTable()
    End Sub
    Public Function GetDataTable() As DataTable
        GetDataTable = Me.GetIntDataTable()
    End Function
End Class
Public Class DefaultValueNotDefinedException
    Inherits System.Exception
End Class
Public Class IncorrectFieldTypeException
    Inherits System.Exception
End Class
