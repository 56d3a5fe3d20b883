' The three classes read the Intercompany table through AppDbTable queries that join it to company
' or balance-row data. DEIntercompany loads intercompany rows together with the destination
' company's code and name. It writes edits back through a separate Intercompany object: modified
' rows first, then deleted rows, then added rows. ElencoAziende lists companies left-joined to the
' intercompany rows of one balance, account, subaccount and type. DEIntercompanyRigheBilancio
' reads one balance's rows of one type along with their balance-row data, and pushes a
' caller-chosen field list back through its own Intercompany object.
Imports AppDb
Imports AppDBBaseClass.Intercompany

Namespace AppBase
Public Class DEIntercompany
    Inherits AppDbTable

    ''' <summary>
    ''' Separate table object used only to run write commands; its field list leaves out the joined
    ''' CodAzienda and RagioneSociale columns, so those are never written back.
    ''' </summary>
    Private wIntercompany As AppDBBaseClass.Intercompany

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        ' Joining Codice to AziendaDestID gives each intercompany row the code and name of its
        ' destination company.
        MyBase.FromString = "Aziende A INNER JOIN Intercompany I ON Codice = AziendaDestID"

        ' Six key columns, with TipoConto left out; the same six are passed as original values in
        ' Update to locate a modified or deleted row.
        KeyFieldsList = "BilancioID,Conto,SottoConto,AziendaSrcID,AziendaDestID,TipoIntercompany"
        FieldsNameList = "CodAzienda,RagioneSociale,BilancioID,Conto,SottoConto,TipoConto," & _
                         "AziendaSrcID,AziendaDestID,TipoIntercompany,Origine,DiArea,Escludi," & _
                         "Importo,ImportoSD,ImportoRettificheD,ImportoRettificheA,DivisaID," & _
                         "ImportoInValuta,PercCompetenza,DescrRettificaImporto,RettificaImporto"
        wIntercompany = New AppDBBaseClass.Intercompany(DataAdapterConn, "Intercompany")
        wIntercompany.FieldsNameList = "BilancioID,Conto,SottoConto,TipoConto,AziendaSrcID,AziendaDestID,TipoIntercompany," & _
                         "Origine,DiArea,Escludi,Importo,ImportoSD,ImportoRettificheD,ImportoRettificheA," & _
                         "DivisaID,ImportoInValuta,PercCompetenza,DescrRettificaImporto,RettificaImporto"
        LoadDefaultValue = True
    End Sub

    ''' <summary>
    ''' Shadows this as read-only, so callers holding a DEIntercompany can read the query source but
    ''' not change it; only the constructor sets it through MyBase.
    ''' </summary>
    Public Shadows ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get

    End Property
    ''' <summary>
    ''' Each row is accepted right after its own command. If a command fails midway, the rows
    ''' already sent are marked unchanged and the rest stay pending for a later call.
    ''' </summary>
    Public Overrides Function Update() As Object
        Dim i As Integer
        Dim rowChanged As DataRow()
        ' Set once here, so every command in all three loops runs with this parameter type.
        wIntercompany.ParameterType = 1

        rowChanged = SelectRowChanged(DataRowState.Modified)
        ' When the array is empty its upper bound is -1, so the loop body is skipped.
        For i = 0 To rowChanged.GetUpperBound(0)
            ' Parameters 0 to 18 carry the current values in the same order as
            ' wIntercompany.FieldsNameList.
            wIntercompany.Param(0) = rowChanged(i)("BilancioID")
            wIntercompany.Param(1) = rowChanged(i)("Conto")
            wIntercompany.Param(2) = rowChanged(i)("SottoConto")
            wIntercompany.Param(3) = rowChanged(i)("TipoConto")
            wIntercompany.Param(4) = rowChanged(i)("AziendaSrcID")
            wIntercompany.Param(5) = rowChanged(i)("AziendaDestID")
            wIntercompany.Param(6) = rowChanged(i)("TipoIntercompany")
            wIntercompany.Param(7) = rowChanged(i)("Origine")
            wIntercompany.Param(8) = rowChanged(i)("DiArea")
            wIntercompany.Param(9) = rowChanged(i)("Escludi")
            wIntercompany.Param(10) = rowChanged(i)("Importo")
            wIntercompany.Param(11) = rowChanged(i)("ImportoSD")
            wIntercompany.Param(12) = rowChanged(i)("ImportoRettificheD")
            wIntercompany.Param(13) = rowChanged(i)("ImportoRettificheA")
            wIntercompany.Param(14) = rowChanged(i)("DivisaID")
            wIntercompany.Param(15) = rowChanged(i)("ImportoInValuta")
            wIntercompany.Param(16) = rowChanged(i)("PercCompetenza")
            wIntercompany.Param(17) = rowChanged(i)("DescrRettificaImporto")
            wIntercompany.Param(18) = rowChanged(i)("RettificaImporto")

            ' Parameters 19 to 24 are the original key values, which locate the stored row even
            ' when a key column was edited. For example, a row whose Conto changed from "A" to "B"
            ' is found by "A".
            wIntercompany.Param(19) = rowChanged(i)("BilancioID", DataRowVersion.Original)
            wIntercompany.Param(20) = rowChanged(i)("Conto", DataRowVersion.Original)
            wIntercompany.Param(21) = rowChanged(i)("SottoConto", DataRowVersion.Original)
            wIntercompany.Param(22) = rowChanged(i)("AziendaSrcID", DataRowVersion.Original)
            wIntercompany.Param(23) = rowChanged(i)("AziendaDestID", DataRowVersion.Original)
            wIntercompany.Param(24) = rowChanged(i)("TipoIntercompany", DataRowVersion.Original)

            ' Command 2 receives all 25 parameters: the new values followed by the old key.
            wIntercompany.ExecDirectCommand(2)
            ' Marks the row unchanged so a later Update does not send it again.
            rowChanged(i).AcceptChanges()
        Next i
        rowChanged = SelectRowChanged(DataRowState.Deleted)
        For i = 0 To rowChanged.GetUpperBound(0)
            ' A deleted row can only be read through its Original version; reading the current
            ' version raises an exception.
            wIntercompany.Param(0) = rowChanged(i)("BilancioID", DataRowVersion.Original)
            wIntercompany.Param(1) = rowChanged(i)("Conto", DataRowVersion.Original)
            wIntercompany.Param(2) = rowChanged(i)("SottoConto", DataRowVersion.Original)
            wIntercompany.Param(3) = rowChanged(i)("AziendaSrcID", DataRowVersion.Original)
            wIntercompany.Param(4) = rowChanged(i)("AziendaDestID", DataRowVersion.Original)
            wIntercompany.Param(5) = rowChanged(i)("TipoIntercompany", DataRowVersion.Original)

            ' Command 4 receives only the six original key values.
            wIntercompany.ExecDirectCommand(4)
            ' On a deleted row this removes the row from its table; the array captured above still
            ' holds it, so the loop index stays valid.
            rowChanged(i).AcceptChanges()
        Next
        rowChanged = SelectRowChanged(DataRowState.Added)
        For i = 0 To rowChanged.GetUpperBound(0)
            ' Added rows have no Original version, so only current values are passed: 19
            ' parameters for command 1.
            wIntercompany.Param(0) = rowChanged(i)("BilancioID")
            wIntercompany.Param(1) = rowChanged(i)("Conto")
            wIntercompany.Param(2) = rowChanged(i)("SottoConto")
            wIntercompany.Param(3) = rowChanged(i)("TipoConto")
            wIntercompany.Param(4) = rowChanged(i)("AziendaSrcID")
            wIntercompany.Param(5) = rowChanged(i)("AziendaDestID")
            wIntercompany.Param(6) = rowChanged(i)("TipoIntercompany")
            wIntercompany.Param(7) = rowChanged(i)("Origine")
            wIntercompany.Param(8) = rowChanged(i)("DiArea")
            wIntercompany.Param(9) = rowChanged(i)("Escludi")
            wIntercompany.Param(10) = rowChanged(i)("Importo")
            wIntercompany.Param(11) = rowChanged(i)("ImportoSD")
            wIntercompany.Param(12) = rowChanged(i)("ImportoRettificheD")
            wIntercompany.Param(13) = rowChanged(i)("ImportoRettificheA")
            wIntercompany.Param(14) = rowChanged(i)("DivisaID")
            wIntercompany.Param(15) = rowChanged(i)("ImportoInValuta")
            wIntercompany.Param(16) = rowChanged(i)("PercCompetenza")
            wIntercompany.Param(17) = rowChanged(i)("DescrRettificaImporto")
            wIntercompany.Param(18) = rowChanged(i)("RettificaImporto")

            wIntercompany.ExecDirectCommand(1)
            rowChanged(i).AcceptChanges()
        Next
    End Function
End Class

Public Class ElencoAziende
    Inherits AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal BilancioID As Integer, _
                    ByVal Conto As String, ByVal SottoConto As String, ByVal TipoIntercompany As Integer)
        MyBase.New(DataAdapterConn, Name)

        MyBase.FromString = "Aziende A LEFT OUTER JOIN (SELECT * FROM Intercompany WHERE TipoIntercompany = " & TipoIntercompany & _
                        " AND BilancioID=? AND Conto=? AND SottoConto=?) I " & _
                        "ON A.Codice = I.AziendaDestID"

        KeyFieldsList = "Codice"
        ' Only company columns are selected; Codice alone is the key.
        FieldsNameList = "A.Codice,A.CodAzienda,A.RagioneSociale"
        Param(0) = BilancioID
        Param(1) = Conto
        Param(2) = SottoConto
    End Sub

    Public Shadows ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get

    End Property

    ''' <summary>
    ''' Public wrapper that exposes the base class's GetIntDataTable.
    ''' </summary>
    Public Function GetDataTable() As System.Data.DataTable
        Return GetIntDataTable()
    End Function
End Class

Public Class DEIntercompanyRigheBilancio
    Inherits AppDbTable

    Private wIntercompany As AppDBBaseClass.Intercompany

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String _
                    , ByVal BilancioID As Integer, ByVal TipoIntercompany As Integer)
        MyBase.New(DataAdapterConn, Name)
        ' The three-column join matches each intercompany row to its balance row, which supplies
        ' Cambio and DecimaliSD.
        MyBase.FromString = "Intercompany INNER JOIN BilanciRighe ON Intercompany.BilancioID = BilanciRighe.BilancioID " & _
                            "AND Intercompany.Conto = BilanciRighe.Conto AND Intercompany.Sottoconto = BilanciRighe.Sottoconto"

        KeyFieldsList = "Intercompany.BilancioID,Intercompany.Conto,Intercompany.Sottoconto,Intercompany.TipoConto,Intercompany.AziendaSrcID," & _
                          "Intercompany.AziendaDestID,Intercompany.TipoIntercompany"
        FieldsNameList = "Intercompany.BilancioID,Intercompany.Conto,Intercompany.Sottoconto,Intercompany.TipoConto,Intercompany.AziendaSrcID," & _
                          "Intercompany.AziendaDestID,Intercompany.TipoIntercompany,Intercompany.Origine,Intercompany.DiArea,Intercompany.Escludi," & _
                          "Intercompany.Importo,Intercompany.ImportoSD,BilanciRighe.Cambio,BilanciRighe.DecimaliSD"
        ' The placeholders are filled in order by Param(0) = BilancioID and Param(1) =
        ' TipoIntercompany.
        WhereString = "Intercompany.BilancioID=? AND Intercompany.TipoIntercompany=?"
        Param(0) = BilancioID
        Param(1) = TipoIntercompany
        wIntercompany = New AppDBBaseClass.Intercompany(DataAdapterConn, "Intercompany")
    End Sub

    Public Shadows ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get

    End Property
    Public Function GetDataTable() As System.Data.DataTable
        Return GetIntDataTable()
    End Function

    ''' <summary>
    ''' Replaces wIntercompany's field list with the caller's list, and that list stays set after
    ''' the call. It then passes the table from GetIntDataTable to wIntercompany.Update with False
    ''' and 2. Any column named in the list must be present in that table.
    ''' </summary>
    Public Function UpdateFieldsList(ByVal FieldsList As String) As Object
        Dim a As System.Data.DataTable
        wIntercompany.ParameterType = 0
        wIntercompany.FieldsNameList = FieldsList

        a = GetIntDataTable()
        wIntercompany.Update(a, False, 2)
    End Function
End Class
End Namespace
