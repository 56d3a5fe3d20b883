' Reads balance lines linked to parameter items, either from the ParametriBilancio table or from a
' join across two databases. The join version can take its amounts from the adjusted lines
' instead. The second constructor sets the source, fields, key and a two-parameter filter.
' GetDataTable and GetIntTable both return the same in-memory table.
Imports AppDb

Public Class ParametriVociContoBilancio
    Inherits AppDbLGTable

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)

        MyBase.New(DataAdapterConn, Name)

        ' Imposta parametri specifici della classe
        MyBase.FromString = "ParametriBilancio"
        Me.KeyFieldsList = "Codice,AziendaID"
    End Sub

    ' Costruttore per la conversione di uno o più parametri 
    Public Sub New(ByRef ConnGlobal As AppDbConnection, _
                   ByRef LocalConn As AppDbConnection, _
                   ByVal Name As String, _
                   ByVal BilancioId As Integer, _
                   ByVal CodTraduzione As Integer, _
                   ByVal Rettificato As Boolean)

        ' The adapter runs on LocalConn. ConnGlobal supplies only the database name that qualifies
        ' ParametriVociConto.
        MyBase.New(LocalConn, Name)

        ' When Rettificato is set, Importo and ImportoSD come from BilanciRigheRettificate through
        ' a left join. A line with no adjusted row is therefore still returned, but with null
        ' amounts.
        If Rettificato Then
            Dim sFrom As String

            sFrom = "[" & ConnGlobal.Database & "].dbo.ParametriVociConto AS PVC INNER JOIN BilanciRighe AS BR ON " & _
                    "PVC.CodiceDb = BR.Parametro LEFT OUTER JOIN BilanciRigheRettificate AS BRR ON " & _
                    "BR.BilancioID = BRR.BilancioID AND BR.Conto = BRR.Conto AND BR.Sottoconto = BRR.Sottoconto LEFT OUTER JOIN " & _
                    "BilanciTraduzioni AS BT ON BR.BilancioID = BT.BilancioID AND BR.Conto = BT.Conto AND BR.Sottoconto = BT.SottoConto"


            MyBase.FromString = sFrom
            Me.FieldsNameList = "BR.Conto, BR.Sottoconto, BT.Descrizione AS DescrizioneConto, BR.Sottoconto, BRR.Importo, BRR.ImportoSD, " & _
                                "PVC.CodiceDb, PVC.Categoria, PVC.Descrizione"
            Me.KeyFieldsList = "BR.Conto, BR.Sottoconto"
        Else
            MyBase.FromString = "[" & ConnGlobal.Database & "].dbo.ParametriVociConto PVC INNER JOIN " & _
                        "BilanciRighe BR ON PVC.CodiceDb = BR.Parametro LEFT OUTER JOIN " & _
                            "BilanciTraduzioni BT ON BR.BilancioId = BT.BilancioId AND BR.Conto = BT.Conto AND BR.Sottoconto = BT.SottoConto"

            Me.FieldsNameList = "BR.Conto, BR.Sottoconto, BT.Descrizione AS DescrizioneConto, BR.Sottoconto, BR.Importo, BR.ImportoSD, " & _
                                        "PVC.CodiceDb, PVC.Categoria, PVC.Descrizione"
            Me.KeyFieldsList = "BR.Conto, BR.Sottoconto"
        End If

        ' Param(0) matches BR.BilancioId and Param(1) matches BT.CodTraduzione. Because the filter
        ' tests a BT column, lines with no translation in that code drop out despite the left
        ' join. Lines with a null or zero Parametro also drop out, as do items whose Tipo is not
        ' 1.
        Me.Param(0) = BilancioId
        Me.Param(1) = CodTraduzione
        Me.WhereString = "(BR.BilancioId = ?) AND (BT.CodTraduzione = ?) AND " & _
                "NOT (Parametro IS NULL) AND (BR.Parametro <> 0) AND (PVC.Tipo = 1)"
    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

    Public Function GetDataTable() As DataTable

        Return Me.GetIntDataTable()

    End Function

    Public Sub GetTableSchema()

        MyBase.GetTableSchema()

    End Sub

    Public Function GetIntTable() As DataTable

        Return Me.GetIntDataTable()

    End Function

End Class
