' Maps the balance tables onto AppDbTable subclasses. Two header classes load the BilanciTeste
' rows of one period together with a Rettificato column that shows whether an adjusted copy
' exists. The line classes bind FromString and key fields for BilanciRighe,
' BilanciRigheRettificate, BilanciRiclassifiche and BilanciRigheTemp. In the header classes Update
' only reloads through GetTable, and Delete removes the adjusted copy of the current balance
' rather than the balance itself. BilanciPerCapogruppoTeste also creates those copies, either as
' zeroed lines or as a group header plus structure lines copied between two connections. Every
' class shadows FromString with a read-only version, so code holding these types can read the
' source but cannot replace it.
#Region " Imports "

Imports System
Imports System.Drawing
Imports AppDb

#End Region ' Imports

''' <summary>
''' Lists the headers of one period with their adjusted state, and builds or removes the adjusted
''' copy of the selected header. A copy is either TipiRettificato.Società (zeroed lines in
''' BilanciRigheRettificate) or Consolidato (rows in the CapoGruppo tables).
''' </summary>
Public Class BilanciPerCapogruppoTeste
    Inherits AppDbTable

#Region " Enumerati "
    ''' <summary>
    ''' These numbers are written into SQL text and compared with the Rettificato column by
    ''' DelRowBilRett. So 0 and 1 must stay as they are and keep matching the Tipo values stored in
    ''' BilanciTesteCapoGruppo.
    ''' </summary>
    Enum TipiRettificato
        Società = 0
        Consolidato = 1
    End Enum

#End Region ' Enumerati

#Region " New "
    ''' <summary>
    ''' No rows are read here. The constructor only builds the select command, with PeriodoID as its
    ''' single parameter, and hands it to the base adapter at the end.
    ''' </summary>
    Public Sub New(ByRef DataAdapterConn As AppDbConnection, _
                   ByVal Name As String, _
                   ByVal PeriodoID As Integer)

        MyBase.New(DataAdapterConn, Name)

        Dim Cmd As New AppDbCommand(DataAdapterConn.ProviderType)
        With Cmd
            .Connection = DataAdapterConn
            .Parameters.Add(New AppDbDataParameter(DataAdapterConn.ProviderType))
            .Parameters(0).ParameterName = "@param0"
            .Parameters(0).Value = PeriodoID
            ' DISTINCT is needed because the subquery yields one row per adjusted line.
            ' Without it, a balance with 120 adjusted lines would come back 120 times.
            ' Rettificato is 0 when the balance has any row in BilanciRigheRettificate, the
            ' Tipo of its copy in BilanciTesteCapoGruppo (1, consolidated) when it has one, and
            ' NULL when it has neither; a balance with both comes once for each.
            .CommandText = "SELECT DISTINCT BilanciTeste.Codice, BilanciTeste.DescBilancio, " & _
                           "BilanciTeste.CodStruttura, BilanciTeste.TipoCE, " & _
                           "BilanciTeste.CodTradDef, BilanciTeste.Periodo, " & _
                           "BilanciTeste.CodPrimaDivisa, BilanciTeste.CodSecondaDivisa, " & _
                           "BilanciTeste.DecimaliContoPD, BilanciTeste.DecimaliSottocontoPD, " & _
                           "BilanciTeste.DecimaliSottocontoSD, BilanciTeste.ArrotondaDatiBilancio, " & _
                           "BilanciTeste.Intercompany, BilanciTeste.SommaIntercompany, " & _
                           "DivisePD.Descrizione AS DescPD, " & _
                           "DiviseSD.Descrizione AS DescSD, " & _
                           "StruttureTeste.DescStruttura, " & _
                           "BilanciRigheRettificate.Tipo AS Rettificato " & _
                           "FROM BilanciTeste LEFT OUTER JOIN " & _
                           "(SELECT BilanciRigheRettificate.BilancioID, " & _
                           "0 AS Tipo FROM BilanciRigheRettificate " & _
                           "UNION SELECT Codice, Tipo FROM BilanciTesteCapoGruppo) BilanciRigheRettificate ON " & _
                           "BilanciTeste.Codice = BilanciRigheRettificate.BilancioID LEFT OUTER JOIN " & _
                           "Divise DivisePD ON BilanciTeste.CodPrimaDivisa = DivisePD.Codice LEFT OUTER JOIN " & _
                           "Divise DiviseSD ON BilanciTeste.CodSecondaDivisa = DiviseSD.Codice LEFT OUTER JOIN " & _
                           "StruttureTeste ON BilanciTeste.CodStruttura = StruttureTeste.Codice " & _
                           "WHERE (BilanciTeste.Periodo = ?) " & _
                           "ORDER BY BilanciTeste.DescBilancio, Rettificato"
            ' With ORDER BY DescBilancio, Rettificato, a balance that has both kinds of copy gives
            ' adjacent rows, its Società (0) row before its Consolidato (1) row.
            GetIntDataAdapter.SelectCommand = Cmd
        End With
    End Sub

#End Region ' New

#Region " Property "
    ''' <summary>
    ''' Shadows the base property with a read-only one, so code holding this type cannot point the
    ''' table at another source; the constructor's SelectCommand stays in charge.
    ''' </summary>
    Public Shadows ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

#End Region ' Property

#Region " Public "

    ''' <summary>
    ''' Writes nothing and only calls GetTable. Changes to the database come from AddRowBilRett and
    ''' Delete, which run their own commands.
    ''' </summary>
    Public Overrides Function Update()
        GetTable()
    End Function

    ''' <summary>
    ''' Removes the adjusted copy of the current header, chosen by its Rettificato value; the
    ''' BilanciTeste row itself is left in place.
    ''' </summary>
    Public Overrides Function [Delete]()
        DelRowBilRett()
    End Function

    ''' <summary>
    ''' Works on the header read through Item. For Società, the row's Rettificato is set in memory
    ''' without a reload. For Consolidato, the copy is written across the two connections and the
    ''' table is reloaded so the group row with Rettificato 1 appears. The connection arguments are
    ''' used only in the Consolidato branch.
    ''' </summary>
    Public Sub AddRowBilRett(ByRef SorgenteConn As AppDbConnection, _
                             ByRef DestinazioneConn As AppDbConnection, _
                             ByVal Tipo As TipiRettificato)
        Select Case Tipo
            Case AppDBBaseClass.BilanciPerCapogruppoTeste.TipiRettificato.Società
                AddRowBilRettSoc()
                ' Setting the column here lets Delete work on this row before any reload, since
                ' DelRowBilRett picks its branch from Rettificato.
                Item("Rettificato") = Tipo
            Case AppDBBaseClass.BilanciPerCapogruppoTeste.TipiRettificato.Consolidato
                CreaBilRettCapoGruppo(SorgenteConn, DestinazioneConn, Tipo)
                GetTable()
        End Select
    End Sub

#End Region ' Public

#Region " Private "
    ''' <summary>
    ''' Copies each line of the current balance from BilanciRighe into BilanciRigheRettificate with
    ''' Importo and ImportoSD set to 0. For example, a balance with 120 lines gets 120 zeroed
    ''' adjusted lines keyed by the same BilancioID, Conto and Sottoconto.
    ''' </summary>
    Private Sub AddRowBilRettSoc()
        With New AppDbCommand(GetIntDataAdapter.SelectCommand.Connection.ProviderType)
            .Connection = GetIntDataAdapter.SelectCommand.Connection
            .Parameters.Add(New AppDbDataParameter(.Connection.ProviderType))
            .Parameters(0).ParameterName = "@Parameter1"
            .CommandText = "INSERT INTO BilanciRigheRettificate " & _
                           "SELECT BilancioID, Conto, Sottoconto, 0 AS Importo, " & _
                           "0 AS ImportoSD FROM BilanciRighe WHERE BilancioID=?"
            ' Item("Codice") is read when the insert runs, so the current row must be the balance
            ' being adjusted.
            .Parameters(0).Value = Item("Codice")
            .ExecuteNonQuery()
        End With
    End Sub

    ''' <summary>
    ''' Builds the consolidated copy in four steps. First it inserts a BilanciTesteCapoGruppo header
    ''' copied from BilanciTeste, with Tipo as a literal. Then it appends the structure's lines,
    ''' translations and formulas into the three CapoGruppo tables. The header goes through the
    ''' adapter's own connection, while the three copies read from SorgenteConn and write to
    ''' DestinazioneConn.
    ''' </summary>
    Private Sub CreaBilRettCapoGruppo(ByRef SorgenteConn As AppDbConnection, _
                                      ByRef DestinazioneConn As AppDbConnection, _
                                      ByVal Tipo As TipiRettificato)
        With New AppDbCommand(GetIntDataAdapter.SelectCommand.Connection.ProviderType)
            .Connection = GetIntDataAdapter.SelectCommand.Connection
            .Parameters.Add(New AppDbDataParameter(.Connection.ProviderType))
            .Parameters(0).ParameterName = "@Param1"
            ' Tipo is concatenated as its number, so for Consolidato the text reads "SELECT
            ' Codice, 1 AS Tipo, DescBilancio, ..." and the copied header carries Tipo 1.
            .CommandText = "INSERT INTO BilanciTesteCapoGruppo " & _
                           "SELECT Codice, " & Tipo & " AS Tipo, DescBilancio, " & _
                           "CodStruttura, TipoCE, CodTradDef, Periodo, " & _
                           "CodPrimaDivisa, CodSecondaDivisa, " & _
                           "DecimaliContoPD, DecimaliSottocontoPD, " & _
                           "DecimaliSottocontoSD, ArrotondaDatiBilancio, " & _
                           "Intercompany, SommaIntercompany " & _
                           "FROM BilanciTeste WHERE Codice = ?"
            .Parameters(0).Value = Item("Codice")
            .ExecuteNonQuery()

            ' One source object and one destination object are reused for all three copies. Each
            ' copy sets FromString, FieldsNameList and WhereString before AppendFrom, so every
            ' assignment must come before its AppendFrom.
            Dim SorgenteRighe As New AppDbLGTable(SorgenteConn, "Sorgente")
            SorgenteRighe.FromString = "StruttureRighe"
            ' For Codice 42 and Tipo Consolidato the list becomes "*, 42 AS BilancioID, 0 AS
            ' Importo, 0 AS ImportoSD, 0 AS Cambio, 1 AS Tipo". Each structure line thus comes
            ' with the balance key, zero amounts and the copy type added after its own columns.
            SorgenteRighe.FieldsNameList = "*, " & Item("Codice").ToString & " AS BilancioID, " & _
                                           "0 AS Importo, " & _
                                           "0 AS ImportoSD, " & _
                                           "0 AS Cambio, " & _
                                           Tipo & " AS Tipo"
            ' Selects the lines of the structure the balance uses, through its CodStruttura value,
            ' not through the balance code.
            SorgenteRighe.WhereString = "Codice = " & Item("CodStruttura").ToString
            Dim DestinazioneRighe As New AppDbLGTable(DestinazioneConn, "Destinazione")
            DestinazioneRighe.FromString = "BilanciRigheCapoGruppo"
            DestinazioneRighe.AppendFrom(SorgenteRighe)
            ' Translations and formulas get only BilancioID and Tipo added; the zeroed amount and
            ' rate columns are added to the lines copy alone.
            SorgenteRighe.FromString = "StruttureRigheTrad"
            SorgenteRighe.FieldsNameList = "*, " & Item("Codice").ToString & " AS BilancioID, " & _
                                           Tipo & " AS Tipo"
            SorgenteRighe.WhereString = "Codice = " & Item("CodStruttura").ToString
            DestinazioneRighe.FromString = "BilanciTraduzioniCapoGruppo"
            DestinazioneRighe.AppendFrom(SorgenteRighe)
            SorgenteRighe.FromString = "StruttureRigheForm"
            SorgenteRighe.FieldsNameList = "*, " & Item("Codice").ToString & " AS BilancioID, " & _
                                           Tipo & " AS Tipo"
            SorgenteRighe.WhereString = "Codice = " & Item("CodStruttura").ToString
            DestinazioneRighe.FromString = "BilanciFormuleCapoGruppo"
            DestinazioneRighe.AppendFrom(SorgenteRighe)
            SorgenteRighe.Dispose()
            SorgenteRighe = Nothing
            DestinazioneRighe.Dispose()
            DestinazioneRighe = Nothing
        End With
    End Sub

    ''' <summary>
    ''' The branch comes from the current row's Rettificato, either as loaded by the select or as
    ''' set in memory by AddRowBilRett.
    ''' </summary>
    Private Sub DelRowBilRett()
        Select Case Item("Rettificato")
            Case AppDBBaseClass.BilanciPerCapogruppoTeste.TipiRettificato.Società
                ' Removes every adjusted line of the balance by filtering on BilancioID alone, so
                ' a balance with 120 zeroed lines loses all 120 in one statement.
                With New AppDbTable(GetIntDataAdapter.SelectCommand.Connection, _
                                    "CancellaRigheRettificato")
                    .ParameterType = AppDbTable.ParameterTypeAvaiable.EXTERNAL
                    .UseIndexForUpdate = False
                    .UseWhereForUpdate = True
                    .FromString = "BilanciRigheRettificate"
                    .WhereString = "BilancioID=?"
                    .Param(0) = Item("Codice")
                    .ExecDirectCommand(AppDbTable.AvaiableOperationType.DB_DELETE)
                    .Dispose()
                End With
            ' The line, translation and formula tables are cleared before the header, each
            ' filtered by both BilancioID and Tipo, so only the copy of this type goes. The
            ' BilanciTesteCapoGruppo header is deleted last, by Codice alone.
            Case AppDBBaseClass.BilanciPerCapogruppoTeste.TipiRettificato.Consolidato
                With New AppDbCommand(GetIntDataAdapter.SelectCommand.Connection.ProviderType)
                    .Connection = GetIntDataAdapter.SelectCommand.Connection
                    .Parameters.Add(New AppDbDataParameter(.Connection.ProviderType))
                    .Parameters(0).ParameterName = "@Param0"
                    .Parameters.Add(New AppDbDataParameter(.Connection.ProviderType))
                    .Parameters(1).ParameterName = "@Param1"
                    .CommandText = "DELETE FROM BilanciFormuleCapoGruppo WHERE BilancioID=? AND Tipo=?"
                    .Parameters(0).Value = Item("Codice")
                    .Parameters(1).Value = Item("Rettificato")
                    .ExecuteNonQuery()
                    ' Both parameters keep their values between statements, so each following
                    ' delete reuses the same BilancioID and Tipo.
                    .CommandText = "DELETE FROM BilanciTraduzioniCapoGruppo WHERE BilancioID=? AND Tipo=?"
                    .ExecuteNonQuery()
                    .CommandText = "DELETE FROM BilanciRigheCapoGruppo WHERE BilancioID=? AND Tipo=?"
                    .ExecuteNonQuery()
                    ' The last statement has a single placeholder, so the Tipo parameter is
                    ' dropped to keep the parameter count equal to the placeholders.
                    .Parameters.RemoveAt("@Param1")
                    .CommandText = "DELETE FROM BilanciTesteCapoGruppo WHERE Codice=?"
                    .ExecuteNonQuery()
                End With
        End Select
    End Sub

#End Region ' Private

End Class

'****************************************************************************
'   [TIPO:BilanciTeste]
'   Tabella : BilanciTeste
'****************************************************************************
Public Class BilanciRettificatiTeste
    Inherits AppDbTable
#Region " Enumerati "
    ''' <summary>
    ''' Same values as the enumeration in BilanciPerCapogruppoTeste.
    ''' </summary>
    Enum TipiRettificato
        Società = 0
        Consolidato = 1
    End Enum

#End Region ' Enumerati

#Region " New "
    ''' <summary>
    ''' Same period select as in the other header class, but Rettificato comes only from
    ''' BilanciRigheRettificate and is marked 1 here. It is 1 when the balance has adjusted lines
    ''' and NULL otherwise, and DISTINCT folds the one joined row per adjusted line back into one
    ''' row per balance.
    ''' </summary>
    Public Sub New(ByRef DataAdapterConn As AppDbConnection, _
                   ByVal Name As String, _
                   ByVal PeriodoID As Integer)

        MyBase.New(DataAdapterConn, Name)

        Dim Cmd As New AppDbCommand(DataAdapterConn.ProviderType)
        With Cmd
            .Connection = DataAdapterConn
            .Parameters.Add(New AppDbDataParameter(DataAdapterConn.ProviderType))
            .Parameters(0).ParameterName = "@param0"
            .Parameters(0).Value = PeriodoID

            .CommandText = "SELECT DISTINCT BilanciTeste.Codice, BilanciTeste.DescBilancio, " & _
                           "BilanciTeste.CodStruttura, BilanciTeste.TipoCE,BilanciTeste.Tipo, " & _
                           "BilanciTeste.CodTradDef, BilanciTeste.Periodo, " & _
                           "BilanciTeste.CodPrimaDivisa, BilanciTeste.ArrotondaPD, " & _
                           "BilanciTeste.DecimaliContoPD, BilanciTeste.DecimaliSottocontoPD, " & _
                           "BilanciTeste.CodSecondaDivisa, BilanciTeste.ArrotondaSD, " & _
                           "BilanciTeste.DecimaliContoSD, BilanciTeste.DecimaliSottocontoSD, " & _
                           "BilanciTeste.DivisaPercRif, BilanciTeste.DecimaliPerc, " & _
                           "BilanciTeste.Intercompany, BilanciTeste.SommaIntercompany, " & _
                           "BilanciTeste.Predefinito, BilanciTeste.Origine, " & _
                           "BilanciTeste.CodHolding, BilanciTeste.Ambito, " & _
                           "BilanciTeste.PerConsolidare, BilanciTeste.PerConsolidare, " & _
                           "DivisePD.Descrizione AS DescPD, " & _
                           "DiviseSD.Descrizione AS DescSD, " & _
                           "StruttureTeste.DescStruttura, " & _
                           "BilanciRigheRettificate.Tipo AS Rettificato " & _
                           "FROM BilanciTeste LEFT OUTER JOIN " & _
                           "(SELECT BilanciRigheRettificate.BilancioID, " & _
                           "1 AS Tipo FROM BilanciRigheRettificate) BilanciRigheRettificate ON " & _
                           "BilanciTeste.Codice = BilanciRigheRettificate.BilancioID LEFT OUTER JOIN " & _
                           "Divise DivisePD ON BilanciTeste.CodPrimaDivisa = DivisePD.Codice LEFT OUTER JOIN " & _
                           "Divise DiviseSD ON BilanciTeste.CodSecondaDivisa = DiviseSD.Codice LEFT OUTER JOIN " & _
                           "StruttureTeste ON BilanciTeste.CodStruttura = StruttureTeste.Codice " & _
                           "WHERE (BilanciTeste.Periodo = ?) " & _
                           "ORDER BY BilanciTeste.DescBilancio, Rettificato"
            GetIntDataAdapter.SelectCommand = Cmd
        End With
    End Sub

    ''' <summary>
    ''' Filters by scope as well as by period. Ambito 0 keeps headers whose Ambito is 0 or NULL; any
    ''' other value keeps only Ambito 1, so passing 2 also selects Ambito 1. Rettificato is a count
    ''' from a correlated subquery, for example 0 with no adjusted lines and 120 with 120 of them,
    ''' which keeps one row per header without DISTINCT.
    ''' </summary>
    Public Sub New(ByRef DataAdapterConn As AppDbConnection, _
                   ByVal Name As String, _
                   ByVal PeriodoID As Integer, _
                   ByVal Ambito As Integer)

        MyBase.New(DataAdapterConn, Name)

        Dim Cmd As New AppDbCommand(DataAdapterConn.ProviderType)
        With Cmd
            .Connection = DataAdapterConn
            .Parameters.Add(New AppDbDataParameter(DataAdapterConn.ProviderType))
            .Parameters(0).ParameterName = "@param0"
            .Parameters(0).Value = PeriodoID

            If Ambito = 0 Then
                .CommandText = "SELECT BilanciTeste.Codice, BilanciTeste.DescBilancio, " & _
                               "BilanciTeste.CodStruttura, BilanciTeste.TipoCE," & _
                               "BilanciTeste.Tipo, " & _
                               "BilanciTeste.CodTradDef, BilanciTeste.Periodo, " & _
                               "BilanciTeste.CodPrimaDivisa, BilanciTeste.ArrotondaPD, " & _
                               "BilanciTeste.DecimaliContoPD, " & _
                               "BilanciTeste.DecimaliSottocontoPD, " & _
                               "BilanciTeste.CodSecondaDivisa, BilanciTeste.ArrotondaSD, " & _
                               "BilanciTeste.DecimaliContoSD, BilanciTeste.DecimaliSottocontoSD, " & _
                               "BilanciTeste.DivisaPercRif, BilanciTeste.DecimaliPerc, " & _
                               "BilanciTeste.Intercompany, BilanciTeste.SommaIntercompany, " & _
                               "BilanciTeste.Predefinito, BilanciTeste.Origine, " & _
                               "BilanciTeste.CodHolding, BilanciTeste.Ambito, " & _
                               "BilanciTeste.PerConsolidare, BilanciTeste.BloccaBilancio, " & _
                               "DivisePD.Descrizione AS DescPD, DiviseSD.Descrizione AS DescSD, " &
                               "StruttureTeste.DescStruttura, " & _
                               "(SELECT COUNT(*) FROM BilanciRigheRettificate WHERE BilanciRigheRettificate.BilancioID=BilanciTeste.Codice) AS Rettificato " & _
                               "FROM BilanciTeste LEFT OUTER JOIN " & _
                               "Divise DivisePD ON BilanciTeste.CodPrimaDivisa = DivisePD.Codice LEFT OUTER JOIN " & _
                               "Divise DiviseSD ON BilanciTeste.CodSecondaDivisa = DiviseSD.Codice LEFT OUTER JOIN " & _
                               "StruttureTeste ON BilanciTeste.CodStruttura = StruttureTeste.Codice " & _
                               "WHERE BilanciTeste.Periodo = ? AND (Ambito=0 OR Ambito IS NULL) " & _
                               "ORDER BY BilanciTeste.DescBilancio, Rettificato"
            Else
                .CommandText = "SELECT BilanciTeste.Codice, BilanciTeste.DescBilancio, " & _
                               "BilanciTeste.CodStruttura, BilanciTeste.TipoCE," & _
                               "BilanciTeste.Tipo, " & _
                               "BilanciTeste.CodTradDef, BilanciTeste.Periodo, " & _
                               "BilanciTeste.CodPrimaDivisa, BilanciTeste.ArrotondaPD, " & _
                               "BilanciTeste.DecimaliContoPD, " & _
                               "BilanciTeste.DecimaliSottocontoPD, " & _
                               "BilanciTeste.CodSecondaDivisa, BilanciTeste.ArrotondaSD, " & _
                               "BilanciTeste.DecimaliContoSD, BilanciTeste.DecimaliSottocontoSD, " & _
                               "BilanciTeste.DivisaPercRif, BilanciTeste.DecimaliPerc, " & _
                               "BilanciTeste.Intercompany, BilanciTeste.SommaIntercompany, " & _
                               "BilanciTeste.Predefinito, BilanciTeste.Origine, " & _
                               "BilanciTeste.CodHolding, BilanciTeste.Ambito, " & _
                               "BilanciTeste.PerConsolidare, BilanciTeste.BloccaBilancio, " & _
                               "DivisePD.Descrizione AS DescPD, DiviseSD.Descrizione AS DescSD, " &
                               "StruttureTeste.DescStruttura, " & _
                               "(SELECT COUNT(*) FROM BilanciRigheRettificate WHERE BilanciRigheRettificate.BilancioID=BilanciTeste.Codice) AS Rettificato " & _
                               "FROM BilanciTeste LEFT OUTER JOIN " & _
                               "Divise DivisePD ON BilanciTeste.CodPrimaDivisa = DivisePD.Codice LEFT OUTER JOIN " & _
                               "Divise DiviseSD ON BilanciTeste.CodSecondaDivisa = DiviseSD.Codice LEFT OUTER JOIN " & _
                               "StruttureTeste ON BilanciTeste.CodStruttura = StruttureTeste.Codice " & _
                               "WHERE BilanciTeste.Periodo = ? AND Ambito=1 " & _
                               "ORDER BY BilanciTeste.DescBilancio, Rettificato"

            End If
            GetIntDataAdapter.SelectCommand = Cmd
        End With
    End Sub

#End Region ' New

#Region " Public "
    Public Function GetDataTable() As DataTable
        Return MyBase.GetIntDataTable
    End Function

    Public Shadows ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

    ''' <summary>
    ''' As in BilanciPerCapogruppoTeste, Update only reloads through GetTable and writes nothing.
    ''' </summary>
    Public Overrides Function Update()
        GetTable()
    End Function

    Public Overrides Function [Delete]()
        DelRowBilRett()
    End Function

#End Region '/Public

#Region " Private "
    ''' <summary>
    ''' Runs two deletes on every call, using one reused helper table. The first removes all
    ''' adjusted lines of the current balance, the second its Intercompany rows with
    ''' TipoIntercompany 1; rows with other TipoIntercompany values are kept. Param(0) is set again
    ''' after WhereString changes.
    ''' </summary>
    Private Sub DelRowBilRett()
        With New AppDbTable(GetIntDataAdapter.SelectCommand.Connection, _
                            "CancellaRigheRettificato")
            .ParameterType = AppDbTable.ParameterTypeAvaiable.EXTERNAL
            .UseIndexForUpdate = False
            .UseWhereForUpdate = True
            .FromString = "BilanciRigheRettificate"
            .WhereString = "BilancioID=?"
            .Param(0) = Item("Codice")
            .ExecDirectCommand(AppDbTable.AvaiableOperationType.DB_DELETE)
            .FromString = "Intercompany"
            .WhereString = "BilancioID=? AND TipoIntercompany = 1"
            .Param(0) = Item("Codice")
            .ExecDirectCommand(AppDbTable.AvaiableOperationType.DB_DELETE)
            .Dispose()
        End With
    End Sub

#End Region ' Private

End Class

'****************************************************************************
'   [TIPO:BilanciRiclassifiche]
'   Tabella : BilanciRiclassifiche
'   
'   Membri:
'   		   SHARED	 DeleteRiclassifica(DataAdapterConn As AppDbConnection, Codice As Integer)
'****************************************************************************
Public Class BilanciRiclassifiche
    Inherits AppDbTable
#Region " New "
    ''' <summary>
    ''' The key spans five columns, so one Codice can hold many rows, one per combination of
    ''' ContoSrc, SottocontoSrc, ContoDest and SottocontoDest.
    ''' </summary>
    Public Sub New(ByRef DataAdapterConn As AppDbConnection, _
                   ByVal Name As String)

        MyBase.New(DataAdapterConn, Name)

        MyBase.FromString = "BilanciRiclassifiche"
        KeyFieldsList = "Codice,ContoSrc,SottocontoSrc,ContoDest,SottocontoDest"
    End Sub

#End Region ' New

#Region " Public "

    Public Shadows ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

    Public Function GetDataTable() As DataTable
        Return MyBase.GetIntDataTable
    End Function

    ''' <summary>
    ''' Deletes every reclassification row with the given Codice in one statement and returns what
    ''' ExecuteNonQuery reports. It needs only a connection, not an instance.
    ''' </summary>
    Public Shared Function DeleteRiclassifica(ByRef DataAdapterConn As AppDbConnection, _
                                              ByVal Codice As Integer) As Integer
        With New AppDbCommand(DataAdapterConn.ProviderType)
            .Connection = DataAdapterConn
            .Parameters.Add(New AppDbDataParameter(DataAdapterConn.ProviderType))
            .Parameters(0).ParameterName = "@param0"
            .Parameters(0).Value = Codice
            .CommandText = "DELETE FROM BilanciRiclassifiche WHERE Codice = ?"
            Return .ExecuteNonQuery()
        End With
    End Function

#End Region '/Public

End Class

'****************************************************************************
'   [TIPO:BilanciRighe]
'   Tabella : BilanciRighe
'****************************************************************************
Public Class BilanciRighe
    Inherits AppDbTable
#Region " New "
    ''' <summary>
    ''' The key makes each line unique per account and subaccount within a balance.
    ''' </summary>
    Public Sub New(ByRef DataAdapterConn As AppDbConnection, _
                   ByVal Name As String)

        MyBase.New(DataAdapterConn, Name)

        MyBase.FromString = "BilanciRighe"
        KeyFieldsList = "BilancioID,Conto,Sottoconto"
    End Sub

#End Region ' New

#Region " Property "

    Public Shadows ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

#End Region ' Property

#Region " Public "
    Public Function GetDataTable() As DataTable
        Return MyBase.GetIntDataTable
    End Function

    ''' <summary>
    ''' The update command's parameters are cleared first, so the statement rebuilt by BuildSQlStr
    ''' starts from an empty parameter list.
    ''' </summary>
    Public Function RefreshUpdateCmd()
        GetIntDataAdapter.UpdateCommand.Parameters.Clear()
        BuildSQlStr(AppDbTable.AvaiableOperationType.DB_UPDATE)
    End Function

#End Region '/Public

End Class

'****************************************************************************
'   [TIPO:BilanciRigheRettificate]
'   Tabella : BilanciRigheRettificate
'****************************************************************************
Public Class BilanciRigheRettificate
    Inherits AppDbTable
#Region " New "
    ''' <summary>
    ''' Delegates with RigheBilancio set to False, so the plain BilanciRigheRettificate table is
    ''' used.
    ''' </summary>
    Public Sub New(ByRef DataAdapterConn As AppDbConnection, _
                   ByVal Name As String)

        Me.New(DataAdapterConn, _
             Name, _
             False)
    End Sub

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, _
                   ByVal Name As String, _
                   ByVal RigheBilancio As Boolean)

        MyBase.New(DataAdapterConn, Name)

        ' True gives a joined view of every BilanciRighe line, with its adjusted Importo,
        ' ImportoSD and Percentuale beside it under the Rett names. Those columns are NULL where
        ' the line has no adjusted row, and the left join matches on all three key columns.
        If RigheBilancio Then
            MyBase.FromString = "BilanciRighe BR LEFT OUTER JOIN BilanciRigheRettificate BRR " & _
                   "ON BR.BilancioID=BRR.BilancioID AND BR.Conto=BRR.Conto " & _
                   "AND BR.SottoConto=BRR.SottoConto"
            FieldsNameList = "BR.BilancioID,BR.Conto,BR.Sottoconto,BR.Importo,BR.ImportoSD," & _
                      "BR.Percentuale,BRR.Importo AS ImportoRett," & _
                      "BRR.ImportoSD AS ImportoSDRett," & _
                      "BRR.Percentuale AS PercentualeRett"
            ' The key names match the unprefixed result columns of the join as well as the plain
            ' table, so both modes share the same key list.
            KeyFieldsList = "BilancioID,Conto,Sottoconto"

        Else
            MyBase.FromString = "BilanciRigheRettificate"
            KeyFieldsList = "BilancioID,Conto,Sottoconto"
        End If

    End Sub

#End Region ' New

#Region " Property "
    Public Shadows ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

#End Region ' Property

#Region " Public "
    Public Function GetDataTable() As DataTable
        Return MyBase.GetIntDataTable
    End Function

    ''' <summary>
    ''' Shadows the base GetTableSchema with a public method that only calls it, so callers of this
    ''' type can reach it.
    ''' </summary>
    Public Shadows Sub GetTableSchema()
        MyBase.GetTableSchema()
    End Sub

#End Region '/Public

End Class

'****************************************************************************
'   [TIPO:BilanciRigheTemp]
'   Tabella : BilanciRigheTemp
'****************************************************************************
Public Class BilanciRigheTemp
    Inherits AppDbTable
#Region " New "
    ''' <summary>
    ''' Key and order are Conto and Sottoconto without BilancioID, so the temporary table holds one
    ''' line per account pair, read in account order.
    ''' </summary>
    Public Sub New(ByRef DataAdapterConn As AppDbConnection, _
                   ByVal Name As String)

        MyBase.New(DataAdapterConn, Name)

        MyBase.FromString = "BilanciRigheTemp"
        KeyFieldsList = "Conto,Sottoconto"
        OrderFieldsList = "Conto,Sottoconto"

    End Sub

#End Region ' New

#Region " Property "
    Public Shadows ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

#End Region ' Property

#Region " Public "
    Public Function GetDataTable() As DataTable
        Return MyBase.GetIntDataTable
    End Function

#End Region '/Public

End Class
