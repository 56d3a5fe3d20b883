Namespace AppBase
    ''' <summary>
    ''' Balance headers of one company (DEBilanciTeste: BilanciTeste of its database with the
    ''' company code as column CodAzienda) for SelezionaTabelleNota. The overloads restrict them to
    ''' the balances that hold tables of a nature, to those holding tables other than XBRL ones, or
    ''' to one structure and scope.
    ''' </summary>
    Public Class DETabelleBilanci
        Inherits DEBilanciTeste

        Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal CodAzienda As Integer)
            MyBase.New(DataAdapterConn, Name, CodAzienda)
            MyBase.OrderFieldsList = "Periodo,Codice"
        End Sub

        ''' <summary>Balances holding tables that are not XBRL tables.</summary>
        Public Sub New(ByVal Name As String, ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal CodAzienda As Integer)
            Me.New(DataAdapterConn, Name, CodAzienda)
            MyBase.WhereString = "Codice IN (SELECT CodEntitaColl FROM TabelleTesta WHERE Natura <> ?)"
            MyBase.Param(0) = CInt(AppDBBaseClass.TabelleTeste.NaturaTabella.XBRL)
        End Sub

        ''' <summary>Balances holding tables of the given nature.</summary>
        Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal CodAzienda As Integer, ByVal Natura As AppDBBaseClass.TabelleTeste.NaturaTabella)
            Me.New(DataAdapterConn, Name, CodAzienda)
            MyBase.WhereString = "Codice IN (SELECT CodEntitaColl FROM TabelleTesta WHERE Natura = ?)"
            MyBase.Param(0) = CInt(Natura)
        End Sub

        ''' <summary>Balances of one structure and scope.</summary>
        Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal CodAzienda As Integer, ByVal CodiceStruttura As Integer, ByVal Ambito As Integer)
            Me.New(DataAdapterConn, Name, CodAzienda)
            MyBase.WhereString = "CodStruttura = ? AND Ambito = ?"
            MyBase.Param(0) = CodiceStruttura
            MyBase.Param(1) = Ambito
        End Sub

    End Class
End Namespace
