' Three table classes each join a temporary balance table with its permanent counterpart. The
' permanent values are exposed as Chk-prefixed columns, so each temporary row can be compared with
' what is already stored. Each class keeps its own private table object over the bare temporary
' table. Update sends the joined in-memory rows through that object, writing back only a chosen
' list of columns. Rows are matched by each class's key fields.
Imports AppDb.AppDbTable
Imports AppDBBaseClass

Namespace AppBase
Public Class ChkBilanciRigheTemp
    Inherits AppDb.AppDbTable

    Private _BilanciRigheTemp As BilanciRigheTemp

    Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal BilancioID As Integer)
        MyBase.New(DataAdapterConn, Name)

        ' The inner join keeps only temporary lines whose Conto and SottoConto also exist among
        ' the permanent lines of the given balance; the temporary side is filtered by state, not
        ' by BilancioID.
        MyBase.FromString = "BilanciRigheTemp BRT INNER JOIN (SELECT * FROM BilanciRighe WHERE BilancioID = " & BilancioID.ToString & ") BR ON BRT.Conto = BR.Conto AND BRT.SottoConto = BR.SottoConto"
        Me.KeyFieldsList = "Conto,Sottoconto"
        Me.FieldsNameList = "BRT.BilancioID,BRT.Conto,BRT.Sottoconto,BRT.NaturaConto,BRT.TipoConto,BRT.Parametro,BRT.Importo,BRT.ImportoSD,BRT.Cambio,BRT.Decimali,BRT.DecimaliSD,BRT.Percentuale,BRT.Escludi,BRT.Rettifiche, BRT.Somma, BRT.CodStile, BRT.ContoEsterno, BRT.ColonnaStampa, BRT.GruppoStampa, BRT.VediInConsolid,BRT.StatoAggiornamento,BR.BilancioID AS ChkBilancioID, BR.Conto AS ChkConto, BR.Sottoconto AS ChkSottoconto, BR.NaturaConto AS ChkNaturaConto, BR.TipoConto AS ChkTipoConto,BR.Parametro AS ChkParametro,BR.Importo AS ChkImporto,BR.ImportoSD AS ChkImportoSD,BR.Cambio AS ChkCambio,BR.Decimali AS ChkDecimali,BR.DecimaliSD AS ChkDecimaliSD,BR.Percentuale AS ChkPercentualeD,BR.Escludi AS ChkEscludi,BR.Rettifiche AS ChkRettifiche,BR.Somma AS ChkSomma,BR.CodStile AS ChkCodStile,BR.ContoEsterno AS ChkContoEsterno,BR.ColonnaStampa AS ChkColonnaStampa,BR.GruppoStampa AS ChkGruppoStampa,BR.VediInConsolid AS ChkVediInConsolid"
        ' Only temp lines still marked Invariato are loaded, so a line whose state has been
        ' changed drops out on the next read.
        Me.WhereString = "(BRT.StatoAggiornamento = " & AggiornaBilancio.StatoAggiornamento.Invariato & ")"
        ' The inner table writes updates against the bare BilanciRigheTemp table, since the joined
        ' view cannot itself be updated.
        _BilanciRigheTemp = New BilanciRigheTemp(DataAdapterConn, "BilanciRigheTemp")
    End Sub

    ''' <summary>
    ''' Exposes the join read-only; the base setter stays reachable only inside the class.
    ''' </summary>
    Public ReadOnly Property FromString() As String
        Get
            FromString = MyBase.FromString
        End Get
    End Property

    Public Function GetDataTable() As DataTable
        GetDataTable = Me.GetIntDataTable
    End Function

    ''' <summary>
    ''' Writes back amounts, exchange rate and update state for the loaded lines.
    ''' </summary>
    Public Overrides Function Update()
        UpdateFieldsList("Importo,ImportoSD,Cambio,StatoAggiornamento")
    End Function

    ''' <summary>
    ''' The field list of the private table is replaced on every call, so only the columns named
    ''' here are written; the joined DataTable supplies the rows and their key values.
    ''' </summary>
    Public Function UpdateFieldsList(ByVal FieldsList As String)
        _BilanciRigheTemp.ParameterType = AppDb.AppDbTable.ParameterTypeAvaiable.INTERNAL
        _BilanciRigheTemp.FieldsNameList = FieldsList
        _BilanciRigheTemp.Update(Me.GetIntDataTable, False, AppDb.AppDbTable.AvaiableOperationType.DB_UPDATE)
    End Function

End Class
Public Class ChkBilanciFormuleTemp
    Inherits AppDb.AppDbTable

    Private _BilanciFormuleTemp As BilanciFormuleTemp

    Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal BilancioID As Integer)
        MyBase.New(DataAdapterConn, Name)

        ' The left outer join also keeps new temporary formulas, whose Chk columns then come back
        ' null; matching includes BilancioID and Tipo.
        MyBase.FromString = "BilanciFormuleTemp LEFT OUTER JOIN BilanciFormule ON BilanciFormuleTemp.BilancioID = BilanciFormule.BilancioID AND BilanciFormuleTemp.Conto = BilanciFormule.Conto AND BilanciFormuleTemp.SottoConto = BilanciFormule.SottoConto And BilanciFormuleTemp.Tipo = BilanciFormule.Tipo"
        Me.KeyFieldsList = "Conto,Sottoconto,Tipo"
        Me.FieldsNameList = "BilanciFormuleTemp.BilancioID,BilanciFormuleTemp.Conto,BilanciFormuleTemp.SottoConto,BilanciFormuleTemp.Tipo,BilanciFormuleTemp.Formula,BilanciFormuleTemp.StatoAggiornamento,BilanciFormule.BilancioID AS ChkBilancioID,BilanciFormule.Conto AS ChkConto,BilanciFormule.SottoConto AS ChkSottoConto,BilanciFormule.Tipo AS ChkTipo,BilanciFormule.Formula AS ChkFormula"
        _BilanciFormuleTemp = New BilanciFormuleTemp(DataAdapterConn, "BilanciFormuleTemp")
    End Sub

    Public ReadOnly Property FromString() As String
        Get
            FromString = MyBase.FromString
        End Get
    End Property

    Public Function GetDataTable() As DataTable
        GetDataTable = Me.GetIntDataTable
    End Function

    ''' <summary>
    ''' Only the update state is written back for formulas.
    ''' </summary>
    Public Overrides Function Update()
        UpdateFieldsList("StatoAggiornamento")
    End Function

    Public Function UpdateFieldsList(ByVal FieldsList As String)
        ' The private table is switched to internal parameters before the update, as in the other
        ' classes.
        _BilanciFormuleTemp.ParameterType = AppDb.AppDbTable.ParameterTypeAvaiable.INTERNAL
        _BilanciFormuleTemp.FieldsNameList = FieldsList
        _BilanciFormuleTemp.Update(Me.GetIntDataTable, False, AppDb.AppDbTable.AvaiableOperationType.DB_UPDATE)
    End Function

End Class
Public Class ChkBilanciTraduzioniTemp
    Inherits AppDb.AppDbTable

    Private _BilanciTraduzioniTemp As BilanciTraduzioniTemp

    Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal BilancioID As Integer)
        MyBase.New(DataAdapterConn, Name)

        ' The left outer join keeps translations missing from the permanent table, with null Chk
        ' columns; rows are matched on balance, account, sub-account and translation code.
        MyBase.FromString = "BilanciTraduzioniTemp LEFT OUTER JOIN BilanciTraduzioni ON BilanciTraduzioniTemp.BilancioID = BilanciTraduzioni.BilancioID AND BilanciTraduzioniTemp.Conto = BilanciTraduzioni.Conto AND BilanciTraduzioniTemp.SottoConto = BilanciTraduzioni.SottoConto And BilanciTraduzioniTemp.CodTraduzione = BilanciTraduzioni.CodTraduzione"
        Me.KeyFieldsList = "Conto,Sottoconto,CodTraduzione"
        Me.FieldsNameList = "BilanciTraduzioniTemp.BilancioID,BilanciTraduzioniTemp.Conto,BilanciTraduzioniTemp.SottoConto,BilanciTraduzioniTemp.CodTraduzione,BilanciTraduzioniTemp.Descrizione,BilanciTraduzioniTemp.StatoAggiornamento,BilanciTraduzioni.BilancioID AS ChkBilancioID,BilanciTraduzioni.Conto AS ChkConto,BilanciTraduzioni.SottoConto AS ChkSottoConto,BilanciTraduzioni.CodTraduzione AS ChkCodTraduzione,BilanciTraduzioni.Descrizione AS ChkDescrizione"
        _BilanciTraduzioniTemp = New BilanciTraduzioniTemp(DataAdapterConn, "BilanciTraduzioniTemp")
    End Sub

    Public ReadOnly Property FromString() As String
        Get
            FromString = MyBase.FromString
        End Get
    End Property

    Public Function GetDataTable() As DataTable
        GetDataTable = Me.GetIntDataTable
    End Function

    Public Overrides Function Update()
        ' Only the update state is written back for translations.
        UpdateFieldsList("StatoAggiornamento")
    End Function

    Public Function UpdateFieldsList(ByVal FieldsList As String)
        _BilanciTraduzioniTemp.ParameterType = AppDb.AppDbTable.ParameterTypeAvaiable.INTERNAL
        _BilanciTraduzioniTemp.FieldsNameList = FieldsList
        ' Rows are updated by Conto, Sottoconto and CodTraduzione, the key fields set in the
        ' constructor.
        _BilanciTraduzioniTemp.Update(Me.GetIntDataTable, False, AppDb.AppDbTable.AvaiableOperationType.DB_UPDATE)
    End Function

End Class
End Namespace
