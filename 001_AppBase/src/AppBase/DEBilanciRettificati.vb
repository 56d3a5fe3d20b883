' Wraps two views of adjusted balance data on top of AppDbTable. DEBilanciRettificatiTeste loads
' the balance headers of one period that have at least one adjusted row, and it answers whether a
' given balance is among them. DEBilanciRigheRettificate loads the rows of one balance, joined
' with their translated descriptions and adjusted amounts. It can also split them into
' account-level or sub-account-level rows, flagged where an enabled adjustment exists. Its rows
' are summed in memory and written back through a second table object bound to
' BilanciRigheRettificate alone, because the joined query mixes several tables.
Imports AppDBBaseClass

Namespace AppBase
Public Class DEBilanciRettificatiTeste
    Inherits AppDb.AppDbTable

    'CONSTRUCTOR-------------------------------------------------------------------------------------------
    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal PeriodoID As Integer)
        MyBase.New(DataAdapterConn, Name)

        ' The select command is built by hand instead of through FromString and WhereString. Its
        ' single parameter binds to the one ? placeholder by position, so the name @param0 never
        ' appears in the SQL.
        Dim MainSelectCommand As New AppDb.AppDbCommand(DataAdapterConn.ProviderType)

        MainSelectCommand.Connection = DataAdapterConn
        MainSelectCommand.Parameters.Add(New AppDb.AppDbDataParameter(DataAdapterConn.ProviderType))
        MainSelectCommand.Parameters(0).ParameterName = "@param0"

        MainSelectCommand.Parameters(0).Value = PeriodoID
        ' DISTINCT is needed because the inner join yields one copy of a header for each adjusted
        ' row. A header with three adjusted rows would otherwise appear three times.
        MainSelectCommand.CommandText = "SELECT DISTINCT BilanciTeste.* FROM BilanciTeste INNER JOIN BilanciRigheRettificate ON BilanciTeste.Codice = BilanciRigheRettificate.BilancioID WHERE (BilanciTeste.Periodo = ?)"

        'FINE-------------------------------------------------------------------------------------
        MyBase.GetIntDataAdapter.SelectCommand = MainSelectCommand

    End Sub

    Public Function EsisteBilancio(ByVal BilancioID As Integer) As Boolean

        Dim Rows() As DataRow

        ' Looks only at rows already loaded into the internal DataTable, not at the database. The
        ' result therefore reflects the last fill for the period, and BilancioID is compared as a
        ' number against Codice.
        Rows = MyBase.GetIntDataTable.Select("Codice = " & BilancioID.ToString)

        Return Not (Rows.Length = 0)

    End Function


End Class
Public Class DEBilanciRigheRettificate
    Inherits AppDb.AppDbTable

    ''' <summary>
    ''' Separate table object bound to BilanciRigheRettificate alone. Both constructors create it,
    ''' and only UpdateFieldsList uses it, to write changes made on the joined rows.
    ''' </summary>
    Private wBilanciRigheRettificate As BilanciRigheRettificate

    'Enumerazioni--------------------------------------------------------------------------
    Public Enum TipoDettaglio
        ''' <summary>
        ''' Conto selects account-level rows, those with Sottoconto '000'. SottoConto selects the
        ''' rows below them.
        ''' </summary>
        Conto = 0
        SottoConto = 1
    End Enum

    'CONSTRUCTOR-------------------------------------------------------------------------------------------
    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal CodiceBilancio As Integer, ByVal CodTraduzione As Integer)
        MyBase.New(DataAdapterConn, Name)

        'FROM

        MyBase.FromString = "BilanciRighe BR " & _
        "LEFT OUTER JOIN (SELECT * FROM BilanciTraduzioni WHERE CodTraduzione = ?) BT ON BR.BilancioID = BT.BilancioID AND BR.Conto = BT.Conto AND BR.Sottoconto = BT.SottoConto " & _
        "INNER JOIN BilanciRigheRettificate BRR ON BR.BilancioID = BRR.BilancioID AND BR.Conto = BRR.Conto AND BR.Sottoconto = BRR.Sottoconto"

        'FINE----------------------------------------------------------------------------------
        'KEYFIELDSLIST

        MyBase.KeyFieldsList = "Conto,Sottoconto"
        'FIELDSNAMELIST

        MyBase.FieldsNameList = "BR.BilancioID AS BilancioID, BR.Conto AS Conto, BR.Sottoconto AS Sottoconto, BT.Descrizione AS Descrizione, BT.CodTraduzione, BR.TipoConto, BR.Parametro, BRR.Importo, BR.Cambio, BRR.ImportoSD, " & _
                                "BRR.Percentuale, BR.Decimali, BR.DecimaliSD, BR.Escludi, BR.Rettifiche, BR.Somma, BR.CodStile, BR.ContoEsterno, BR.ColonnaStampa, BR.GruppoStampa"

        'WHERE

        MyBase.WhereString = "BR.BilancioID=?"

        'FINE----------------------------------------------------------------------------------
        'ORDERFIELDSLIST
        MyBase.OrderFieldsList = "Conto,Sottoconto"

        'PARAMETRI
        MyBase.Param(0) = CodTraduzione
        ' Parameters are positional and follow the text order of the ? placeholders. The
        ' translation code inside the FROM subquery comes before the balance ID in the WHERE
        ' clause, so swapping them would filter translations by balance ID.
        MyBase.Param(1) = CodiceBilancio

        'tabelle separate
        wBilanciRigheRettificate = New BilanciRigheRettificate(DataAdapterConn, "BilanciRigheRettificate")


    End Sub
    'overload constructor con nuovo parametro
    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal CodiceBilancio As Integer, ByVal CodTraduzione As Integer, ByVal TipoDettaglio As TipoDettaglio)
        ' Builds the same query as the other constructor, plus a join to adjustments whose header
        ' has Abilita = 'T', restricted by TipoDettaglio. A non-null RR.BilancioID marks a row
        ' that has at least one enabled adjustment.
        MyBase.New(DataAdapterConn, Name)

        'FROM

        Select Case TipoDettaglio

            ' At account level the RR subquery is distinct on balance and account only. An account
            ' is therefore flagged if any of its sub-accounts has an enabled adjustment, and the
            ' RettificaImporto columns are also read.
            Case DEBilanciRigheRettificate.TipoDettaglio.Conto

                MyBase.FromString = "BilanciRighe BR " & _
                    "LEFT OUTER JOIN (SELECT * FROM BilanciTraduzioni WHERE CodTraduzione = ?) BT ON BR.BilancioID = BT.BilancioID AND BR.Conto = BT.Conto AND BR.Sottoconto = BT.SottoConto " & _
                    "INNER JOIN BilanciRigheRettificate BRR ON BR.BilancioID = BRR.BilancioID AND BR.Conto = BRR.Conto AND BR.Sottoconto = BRR.Sottoconto " & _
                    "LEFT OUTER JOIN (SELECT DISTINCT RettificheRighe.BilancioID, RettificheRighe.Conto FROM RettificheRighe INNER JOIN RettificheTeste ON RettificheRighe.BilancioID = RettificheTeste.BilancioID AND RettificheRighe.Numero = RettificheTeste.Numero WHERE RettificheTeste.Abilita = 'T' AND RettificheTeste.BilancioID = ?) RR ON BR.BilancioID = RR.BilancioID AND BR.Conto = RR.Conto"

                'FINE----------------------------------------------------------------------------------
                'KEYFIELDSLIST

                MyBase.KeyFieldsList = "Conto,Sottoconto"
                'FIELDSNAMELIST

                MyBase.FieldsNameList = "BR.BilancioID AS BilancioID, BR.Conto AS Conto, BR.Sottoconto AS Sottoconto, BT.Descrizione AS Descrizione, BT.CodTraduzione, BR.TipoConto, BR.Parametro, BRR.Importo, BR.Cambio, BRR.ImportoSD, " & _
                                        "BRR.Percentuale, BR.Decimali, BR.DecimaliSD, BR.Escludi, BR.Rettifiche, BR.Somma, BR.CodStile, BR.ContoEsterno, BR.ColonnaStampa, BR.GruppoStampa, RR.BilancioID, BR.RettificaImporto, BR.RettificaImportoSD"

                'WHERE

                MyBase.WhereString = "BR.BilancioID=? AND BR.Sottoconto = '000'"


            ' At sub-account level RR also matches on Sottoconto, so only that exact sub-account
            ' is flagged. Percentuale and the RettificaImporto columns are not selected in this
            ' case.
            Case DEBilanciRigheRettificate.TipoDettaglio.SottoConto


                MyBase.FromString = "BilanciRighe BR " & _
                    "LEFT OUTER JOIN (SELECT * FROM BilanciTraduzioni WHERE CodTraduzione = ?) BT ON BR.BilancioID = BT.BilancioID AND BR.Conto = BT.Conto AND BR.Sottoconto = BT.SottoConto " & _
                    "INNER JOIN BilanciRigheRettificate BRR ON BR.BilancioID = BRR.BilancioID AND BR.Conto = BRR.Conto AND BR.Sottoconto = BRR.Sottoconto " & _
                    "LEFT OUTER JOIN (SELECT DISTINCT RettificheRighe.BilancioID, RettificheRighe.Conto, RettificheRighe.Sottoconto FROM RettificheRighe INNER JOIN RettificheTeste ON RettificheRighe.BilancioID = RettificheTeste.BilancioID AND RettificheRighe.Numero = RettificheTeste.Numero WHERE RettificheTeste.Abilita = 'T' AND RettificheTeste.BilancioID = ?) RR ON BR.BilancioID = RR.BilancioID AND BR.Conto = RR.Conto AND BR.Sottoconto = RR.Sottoconto"


                'FINE----------------------------------------------------------------------------------
                'KEYFIELDSLIST

                MyBase.KeyFieldsList = "Conto,Sottoconto"
                'FIELDSNAMELIST

                MyBase.FieldsNameList = "BR.BilancioID AS BilancioID, BR.Conto AS Conto, BR.Sottoconto AS Sottoconto, BT.Descrizione AS Descrizione, BT.CodTraduzione, BR.TipoConto, BR.Parametro, BRR.Importo, BR.Cambio, BRR.ImportoSD, " & _
                                    "BR.Decimali, BR.DecimaliSD, BR.Escludi, BR.Rettifiche, BR.Somma, BR.CodStile, BR.ContoEsterno, BR.ColonnaStampa, BR.GruppoStampa, RR.BilancioID"

                'WHERE


                MyBase.WhereString = "BR.BilancioID=? AND BR.Sottoconto <> '000'"


        End Select


        'ORDERFIELDSLIST
        MyBase.OrderFieldsList = "Conto,Sottoconto"

        'PARAMETRI
        MyBase.Param(0) = CodTraduzione
        ' There are now three placeholders, in text order: the translation subquery, the RR
        ' subquery, then the main WHERE. The last two both take the same balance ID.
        MyBase.Param(1) = CodiceBilancio 'filtro RR
        MyBase.Param(2) = CodiceBilancio 'filtro tabella principale

        'tabelle separate
        wBilanciRigheRettificate = New BilanciRigheRettificate(DataAdapterConn, "BilanciRigheRettificate")

    End Sub

    ''' <summary>
    ''' Adds two in-memory decimal columns that default to 0 and are not part of the SELECT. Call it
    ''' once per table, since DataTable throws when a column name is added a second time.
    ''' </summary>
    Public Function AddColumns()

        Dim col1 As New DataColumn("AppImporto", GetType(System.Decimal))
        Dim col2 As New DataColumn("Scarto", GetType(System.Decimal))

        col1.DefaultValue = 0
        col2.DefaultValue = 0

        Me.GetIntDataTable.Columns.Add(col1)
        Me.GetIntDataTable.Columns.Add(col2)


    End Function


    Public Function CalcolaImporto(ByVal Conto As String) As Decimal

        CalcolaImporto = 0

        Dim Factor As Decimal
        ' Conto is placed inside quotes in the filter, so it is matched as text against the Conto
        ' column.
        Dim Rows() As DataRow = Me.GetIntDataTable.Select("Conto = '" & Conto & "'")

        ' Each matching row adds its Importo signed by Somma: '+' adds it, '-' subtracts it, and
        ' any other value contributes nothing. For example, rows of 100 '+', 30 '-' and 50 with a
        ' blank Somma give 100 - 30 + 0 = 70, and no matching rows give 0.
        For i As Integer = 0 To Rows.GetUpperBound(0)
            Select Case Rows(i).Item("Somma")
                Case "-"
                    Factor = -1
                Case "+"
                    Factor = 1
                Case Else
                    Factor = 0
            End Select
            CalcolaImporto += Rows(i).Item("Importo") * Factor
        Next

    End Function
    Public Function UpdateFieldsList(ByVal FieldsList As String)

        'setto il fieldlist della tabella e aggiorno allo stesso modo perche
        'la query principale effettua parecchie join solo con gli indici conto e sottoconto
        wBilanciRigheRettificate.FieldsNameList = FieldsList

        ' The joined DataTable itself is passed, so the rows edited in memory are written through
        ' the single-table object using whatever field list the caller supplies. That list should
        ' name only columns that exist in BilanciRigheRettificate.
        wBilanciRigheRettificate.Update(MyBase.GetIntDataTable, False, AppDb.AppDbTable.AvaiableOperationType.DB_UPDATE)

    End Function

    Public Function GetDataTable() As DataTable
        ' Returns the internal table, so callers can edit the same rows that UpdateFieldsList
        ' later writes back.
        Return MyBase.GetIntDataTable
    End Function


End Class
End Namespace
