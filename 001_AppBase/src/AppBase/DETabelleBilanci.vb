Namespace AppBase
    ''' <summary>
    ''' Balance headers of one company (BilanciTeste of its database) for SelezionaTabelleNota, with
    ''' the company code added as column CodAzienda. The overloads restrict them to the balances
    ''' that hold tables of a nature, to those holding tables other than XBRL ones, or to one
    ''' structure and scope.
    ''' </summary>
    Public Class DETabelleBilanci
        Inherits AppDb.AppDbTable

        Private Const CAMPI As String = "Codice,DescBilancio,Periodo,CodStruttura,Tipo"
        Private prvCodAzienda As Integer

        Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal CodAzienda As Integer)
            MyBase.New(DataAdapterConn, Name)
            Prepara()
            AggiungiAzienda(CodAzienda)
        End Sub

        ''' <summary>Balances holding tables that are not XBRL tables.</summary>
        Public Sub New(ByVal Name As String, ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal CodAzienda As Integer)
            MyBase.New(DataAdapterConn, Name)
            Prepara()
            MyBase.WhereString = "Codice IN (SELECT CodEntitaColl FROM TabelleTesta WHERE Natura <> ?)"
            MyBase.Param(0) = CInt(AppDBBaseClass.TabelleTeste.NaturaTabella.XBRL)
            AggiungiAzienda(CodAzienda)
        End Sub

        ''' <summary>Balances holding tables of the given nature.</summary>
        Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal CodAzienda As Integer, ByVal Natura As AppDBBaseClass.TabelleTeste.NaturaTabella)
            MyBase.New(DataAdapterConn, Name)
            Prepara()
            MyBase.WhereString = "Codice IN (SELECT CodEntitaColl FROM TabelleTesta WHERE Natura = ?)"
            MyBase.Param(0) = CInt(Natura)
            AggiungiAzienda(CodAzienda)
        End Sub

        ''' <summary>Balances of one structure and scope.</summary>
        Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal CodAzienda As Integer, ByVal CodiceStruttura As Integer, ByVal Ambito As Integer)
            MyBase.New(DataAdapterConn, Name)
            Prepara()
            MyBase.WhereString = "CodStruttura = ? AND Ambito = ?"
            MyBase.Param(0) = CodiceStruttura
            MyBase.Param(1) = Ambito
            AggiungiAzienda(CodAzienda)
        End Sub

        ''' <summary>The source and the columns; set first, since setting the source drops the parameters.</summary>
        Private Sub Prepara()
            MyBase.FromString = "BilanciTeste"
            MyBase.KeyFieldsList = "Codice"
            MyBase.FieldsNameList = CAMPI
            MyBase.OrderFieldsList = "Periodo,Codice"
        End Sub

        Private Sub AggiungiAzienda(ByVal CodAzienda As Integer)
            Dim FieldAzienda As DataColumn
            prvCodAzienda = CodAzienda
            GetTableSchema()
            FieldAzienda = New DataColumn("CodAzienda", GetType(System.Int32))
            FieldAzienda.DefaultValue = prvCodAzienda
            GetIntDataTable.Columns.Add(FieldAzienda)
        End Sub

        ''' <summary>Appends the rows of another company's DETabelleBilanci (same columns).</summary>
        Public Overrides Sub ImportFrom(ByRef Source As AppDb.AppDbTable)
            Dim DREnd As DataRow

            Source.MoveToFirst()
            Do While Not Source.NoMoreRows
                DREnd = GetIntDataTable.NewRow
                DREnd.ItemArray = Source.GetCurrentRow.ItemArray
                GetIntDataTable.Rows.Add(DREnd)
                Source.GetNextRow()
            Loop
        End Sub

        Public Function GetDataTable() As DataTable
            Return MyBase.GetIntDataTable
        End Function

    End Class
End Namespace
