Namespace AppBase
    ''' <summary>
    ''' Tables (TabelleTesta) of the balances of one company for SelezionaTabelleNota: each row has
    ''' the table's columns plus BilancioID and Periodo of its balance and the company code
    ''' CodAzienda, which relate it to the balance rows of DETabelleBilanci.
    ''' </summary>
    Public Class DETabelleNota
        Inherits AppDb.AppDbTable

        Private Const CAMPI As String = "TT.Codice AS Codice,TT.CodInterno AS CodInterno,TT.Descrizione AS Descrizione,TT.CodEntitaColl AS CodEntitaColl,TT.Tipo AS Tipo,TT.Natura AS Natura," & _
            "TT.NumRighe AS NumRighe,TT.NumColonne AS NumColonne,TT.Larghezza AS Larghezza,TT.Stile AS Stile,TT.RiduzioneCifre AS RiduzioneCifre,TT.TraduzioneDefault AS TraduzioneDefault," & _
            "TT.CodEsterno AS CodEsterno,TT.TracciatoID AS TracciatoID,TT.Sequenza AS Sequenza,TT.TipoVisibilita AS TipoVisibilita,TT.TipoBilRif AS TipoBilRif,TT.AltezzaRighe AS AltezzaRighe," & _
            "TT.RuotaInStampa AS RuotaInStampa,TT.EtichettaMax AS EtichettaMax,BT.Periodo AS Periodo,BT.Codice AS BilancioID"
        Private prvCodAzienda As Integer

        ''' <summary>Tables of one balance.</summary>
        Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal CodAzienda As Integer, ByVal BilancioID As Integer)
            MyBase.New(DataAdapterConn, Name)
            Prepara()
            MyBase.WhereString = "BT.Codice = ?"
            MyBase.Param(0) = BilancioID
            AggiungiAzienda(CodAzienda)
        End Sub

        ''' <summary>Tables of one nature of one balance.</summary>
        Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal CodAzienda As Integer, ByVal BilancioID As Integer, ByVal Natura As AppDBBaseClass.TabelleTeste.NaturaTabella)
            MyBase.New(DataAdapterConn, Name)
            Prepara()
            MyBase.WhereString = "BT.Codice = ? AND TT.Natura = ?"
            MyBase.Param(0) = BilancioID
            MyBase.Param(1) = CInt(Natura)
            AggiungiAzienda(CodAzienda)
        End Sub

        ''' <summary>Tables of one balance when that balance has the given structure.</summary>
        Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal CodAzienda As Integer, ByVal CodiceStruttura As Integer, ByVal BilancioID As Integer)
            MyBase.New(DataAdapterConn, Name)
            Prepara()
            MyBase.WhereString = "BT.CodStruttura = ? AND BT.Codice = ?"
            MyBase.Param(0) = CodiceStruttura
            MyBase.Param(1) = BilancioID
            AggiungiAzienda(CodAzienda)
        End Sub

        ''' <summary>The source and the columns; set first, since setting the source drops the parameters.</summary>
        Private Sub Prepara()
            MyBase.FromString = "TabelleTesta TT INNER JOIN BilanciTeste BT ON TT.CodEntitaColl = BT.Codice"
            MyBase.KeyFieldsList = "Codice"
            MyBase.FieldsNameList = CAMPI
            MyBase.OrderFieldsList = "TT.Sequenza,TT.Codice"
        End Sub

        Private Sub AggiungiAzienda(ByVal CodAzienda As Integer)
            Dim FieldAzienda As DataColumn
            prvCodAzienda = CodAzienda
            GetTableSchema()
            FieldAzienda = New DataColumn("CodAzienda", GetType(System.Int32))
            FieldAzienda.DefaultValue = prvCodAzienda
            GetIntDataTable.Columns.Add(FieldAzienda)
        End Sub

        ''' <summary>Appends the rows of another company's DETabelleNota (same columns).</summary>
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
