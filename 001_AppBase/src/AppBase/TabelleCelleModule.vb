' Defines data classes for table cells on top of AppDbTable: formulas that reference a given
' internal code through CELLATRC, XBRL taxonomy cell positions read across two databases,
' translated cell texts, and merged-cell ranges shown with spreadsheet column letters. Each
' constructor sets FromString, KeyFieldsList, FieldsNameList and WhereString, which shape the
' query the base class runs to fill its internal DataTable. Classes that write back pass that
' table to a separate single-table AppDBBaseClass object, whose own field list decides which
' columns are written. The merged-cell class keeps the numeric column and its letter label in step
' through a RowChanged handler and Validating.
Imports AppDBBaseClass
Imports AppDb

Namespace AppBase
Public Class TabelleCelleFormEsterne
    Inherits AppDbTable
    ''' <summary>
    ''' Used only by Update, so that writes go to TabelleCelleForm alone instead of to the joined
    ''' query that fills the grid.
    ''' </summary>
    Private _TabelleCelleForm As AppDBBaseClass.TabelleCelleForm
    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, CodInterno As String, CodEntitaColl As Integer, Tipo As Integer)
        MyBase.New(DataAdapterConn, Name, True)
        MyBase.FromString = "TabelleCelleForm INNER JOIN TabelleTesta ON TabelleCelleForm.Codice = TabelleTesta.Codice"
        ' Rows are matched on cell position and formula type together, so one cell can appear once
        ' per TipoFormula.
        Me.KeyFieldsList = "Codice,PosRiga,PosCol,TipoFormula"
        Me.FieldsNameList = "TabelleCelleForm.Codice,TabelleCelleForm.PosRiga,TabelleCelleForm.PosCol,TabelleCelleForm.TipoFormula,TabelleCelleForm.Formula"
        ' Selects formulas that contain CELLATRC('<CodInterno>';. Single quotes are doubled so the
        ' value stays inside the string literal.
        Me.WhereString = "TabelleCelleForm.Formula LIKE '%CELLATRC(''" & Replace(CodInterno, "'", "''") & "'';%' AND TabelleTesta.CodEntitaColl = " & CodEntitaColl.ToString & " AND TabelleTesta.Tipo = " & Tipo.ToString
        _TabelleCelleForm = New AppDBBaseClass.TabelleCelleForm(DataAdapterConn, "TabelleCelleForm")
    End Sub
    Public ReadOnly Property FromString As String
        Get
            Return MyBase.FromString
        End Get
    End Property
    Public ReadOnly Property GetDataTable As DataTable
        Get
            Return MyBase.GetIntDataTable
        End Get
    End Property
    Public Overrides Function Update()
        'Devo aggiornare solo i campi di tabella appartenenti al codice di tabella
        'altrimenti visualizza tipo questo errore: 
        '    Event Type: Error
        '        Event Source:	MSSQLSERVER
        '        Event Category:	(2)
        '        Event ID:	3934
        '        Date:		06/03/2013
        '        Time:		09.16.47
        '        User:		N/A
        '        Description:
        '        The multi-part identifier "TabelleCelleForm.Codice" could not be bound.
        _TabelleCelleForm.ParameterType = ParameterTypeAvaiable.INTERNAL
        ' With only Formula listed, no TabelleTesta or key column is written, and because only
        ' DB_UPDATE is allowed, rows added or removed in the grid are not sent.
        _TabelleCelleForm.FieldsNameList = "Formula"
        _TabelleCelleForm.Update(GetIntDataTable, False, AvaiableOperationType.DB_UPDATE)
    End Function
End Class

Public Class TabelleCelleTassonomie
    Inherits AppDbTable
    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByRef Conn As AppDbConnection, NotaId As Integer, CodInterno As String)
        MyBase.New(DataAdapterConn, Name, True)
        ' The last three joins reach tables in the database named by Conn, qualified as
        ' [database].dbo, while Nota, XBRLTabelleCelle and BilanciTeste come from the
        ' DataAdapterConn database. The taxonomy join also requires equal TassonomiaID, so only
        ' cells of the structure's own taxonomy remain.
        MyBase.FromString = "Nota INNER JOIN XBRLTabelleCelle ON Nota.Codice = XBRLTabelleCelle.NotaID INNER JOIN BilanciTeste ON " & _
            "Nota.CodEntitaColl = BilanciTeste.Codice INNER JOIN [" & Conn.Database & "].dbo.StruttureTeste ON [" & Conn.Database & "].dbo.StruttureTeste.Codice = BilanciTeste.CodStruttura INNER JOIN [" & Conn.Database & "].dbo.XBRLTassonomieRighe ON [" & Conn.Database & "].dbo.XBRLTassonomieRighe.Codice = [" & Conn.Database & "].dbo.StruttureTeste.CodTassonomia AND XBRLTabelleCelle.TassonomiaID = [" & Conn.Database & "].dbo.XBRLTassonomieRighe.TassonomiaID"
        Me.KeyFieldsList = "TassonomiaID,PosRiga,PosCol"
        Me.FieldsNameList = "XBRLTabelleCelle.TassonomiaID,XBRLTabelleCelle.PosRiga,XBRLTabelleCelle.PosCol"
        ' Only the Nota with the highest Codice among those whose CodNotaColl equals NotaId is
        ' kept: if Nota 10 and 14 are both linked, only the cells of 14 are returned. CodInterno
        ' has its quotes doubled as in the formula filter.
        Me.WhereString = "XBRLTabelleCelle.CodInterno = '" & Replace(CodInterno, "'", "''") & "' AND Nota.Codice IN (SELECT TOP (1) Codice FROM Nota WHERE CodNotaColl = " & NotaId.ToString & " ORDER BY Codice DESC)"
    End Sub
    Public ReadOnly Property FromString As String
        Get
            Return MyBase.FromString
        End Get
    End Property
    Public ReadOnly Property GetDataTable As DataTable
        Get
            Return MyBase.GetIntDataTable
        End Get
    End Property
End Class

Public Class DETabelleCelleTestoTrad
    Inherits AppDbTable
    Private prvTabelleCelleTesto As AppDBBaseClass.TabelleCelleContTesto
    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name, True)
        ' The left outer join keeps every translation even when the cell has no text for it; the
        ' TTT columns then come back as DBNull.
        Me.FromString = "Traduzioni T LEFT OUTER JOIN TabelleCelleContTesto TTT ON T.Codice=TTT.CodTraduzione"
        ' Writes go through this single-table object, whose field list leaves out LangDesc, which
        ' comes from Traduzioni.
        prvTabelleCelleTesto = New AppDBBaseClass.TabelleCelleContTesto(DataAdapterConn, "Celle_Trad")
        prvTabelleCelleTesto.FieldsNameList = "Codice,PosRiga,PosCol,CodTraduzione,Contenuto"
        Me.KeyFieldsList = "Codice,PosRiga,PosCol,CodTraduzione"
        Me.FieldsNameList = "TTT.Codice AS Codice,TTT.PosRiga AS PosRiga,TTT.PosCol AS PosCol,TTT.CodTraduzione,T.Descrizione AS LangDesc,TTT.Contenuto"
    End Sub
    Public Overrides Function Update()
        ' All three operations are allowed, so added, edited and deleted grid rows all reach
        ' TabelleCelleContTesto.
        prvTabelleCelleTesto.Update(GetIntDataTable, True, AvaiableOperationType.DB_INSERT Or AvaiableOperationType.DB_UPDATE Or AvaiableOperationType.DB_DELETE)
    End Function
End Class

Public Class DETabelleCelleUnione
    Inherits AppDBBaseClass.TabelleCelleUnione
    ''' <summary>
    ''' WithEvents on the base's internal table lets dt_RowChanged react as rows are added or
    ''' changed.
    ''' </summary>
    Private WithEvents dt As DataTable
    ''' <summary>
    ''' Re-entry guard: the handler writes to the same row, and each such write raises RowChanged
    ''' again.
    ''' </summary>
    Private IsChanging As Boolean
    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        IsChanging = False
        KeyFieldsList = "Codice,PosRiga,PosCol"
        FieldsNameList = "Codice,PosRiga,PosCol,Larghezza,Lunghezza"
        LoadDefaultValue = True
        ' Points at the same table the base fills, captured before GetTable runs.
        dt = GetIntDataTable
    End Sub
    ''' <summary>
    ''' The two computed columns are added before the base load, so they already exist when rows
    ''' arrive and dt_RowChanged can fill them.
    ''' </summary>
    Public Overrides Function GetTable()
        dt.Columns.Add("DescCol", GetType(String))
        dt.Columns.Add("Cella", GetType(String))
        MyBase.GetTable()
    End Function
    Public Overrides Function Validating()
        Validating = True
        If GetCurrentRow() IsNot Nothing Then
            With GetCurrentRow()
                ' AndAlso binds tighter than Or, so the test is: PosCol empty, or (an original
                ' version exists and DescCol changed). A newly added row has no original version,
                ' so there only an empty PosCol triggers the recompute.
                If .Item("PosCol") Is DBNull.Value Or .HasVersion(DataRowVersion.Original) AndAlso .Item("DescCol") <> .Item("DescCol", DataRowVersion.Original) Then
                    .Item("PosCol") = CalcNumberFromColLabel(.Item("DescCol"))
                End If
            End With
            ' The base validation decides only when a current row exists; otherwise the result
            ' stays True.
            Return MyBase.Validating
        End If
    End Function
    Private Sub dt_RowChanged(sender As Object, e As System.Data.DataRowChangeEventArgs) Handles dt.RowChanged
        If Not IsChanging And (e.Action = DataRowAction.Add Or e.Action = DataRowAction.Change Or e.Action = DataRowAction.Rollback) Then
            IsChanging = True
            Try
                ' If PosCol is empty or the DescCol label differs from its loaded value, PosCol is
                ' recomputed from the label. Otherwise DescCol and Cella are derived from PosCol,
                ' for example PosCol 2 and PosRiga 3 give "B" and "B3".
                If e.Row.Item("PosCol") Is DBNull.Value Or e.Row.HasVersion(DataRowVersion.Original) AndAlso e.Row.Item("DescCol") <> e.Row.Item("DescCol", DataRowVersion.Original) Then
                    e.Row.Item("PosCol") = CalcNumberFromColLabel(e.Row.Item("DescCol"))
                Else
                    e.Row.Item("DescCol") = CalcColLabelFromNumber(e.Row.Item("PosCol"))
                    e.Row.Item("Cella") = e.Row.Item("DescCol") & e.Row.Item("PosRiga").ToString
                End If
            Catch ex As Exception
                ' Conversion errors, such as DBNull in DescCol, are shown to the user and the row
                ' keeps whatever was already written.
                MsgBox(ex.Message)
            End Try
            ' Sits after the Try so the guard is cleared even when an error was caught.
            IsChanging = False
        End If
    End Sub
    Function CalcColLabelFromNumber(Number As Integer) As String
        ' Bijective base 26: the value is shifted to zero-based, and each pass takes one letter,
        ' then subtracts one from the quotient. For 28: 27 Mod 26 = 1 gives "B", Fix(27/26)-1 = 0
        ' gives "A", then -1 ends the loop, giving "AB".
        Number -= 1
        Do
            Dim cRemain As Integer = Number Mod 26
            CalcColLabelFromNumber = Chr(cRemain + 65) & CalcColLabelFromNumber
            Number = Fix(Number / 26) - 1
        Loop Until Number < 0
    End Function
    ''' <summary>
    ''' Reads right to left, with A worth 1 through Z worth 26 (Asc minus 64), so letters must be
    ''' uppercase. For "AB": 2×1 + 1×26 = 28. An empty label gives 0. The power yields a Double that
    ''' is converted back to Integer.
    ''' </summary>
    Function CalcNumberFromColLabel(ByRef ColLabel As String) As Integer
        For a As Integer = ColLabel.Length - 1 To 0 Step -1
            CalcNumberFromColLabel += ((Asc((ColLabel.Chars(a))) - 64) * 26 ^ (ColLabel.Length - 1 - a))
        Next
    End Function
End Class

' DETabelleRigheCol stands twice, here and in 012 ImpExpData (below 001): the 012 copy builds and
' 001's callers reach it through the project's ImpExpData import, so this one is left out.
#If False Then
Public Class DETabelleRigheCol
    Inherits AppDBBaseClass.TabelleRigheCol
    Private prvTabelleRigheCol As AppDBBaseClass.TabelleRigheCol
    Private IsChanging As Boolean
    Private WithEvents dt As DataTable
    Public Enum TipoVisibilita As Integer
        Sempre = 1
        NonInStampa = 2
        NonInStampaSeZero = 3
    End Enum
    Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, Tipo As AppDBBaseClass.TabelleRigheCol.Tipo)
        MyBase.New(DataAdapterConn, Name, Tipo)
        IsChanging = False
        FieldsNameList = "Codice,Tipo,Posizione,CodStile,Dimensione,NumeroDecimali,Sezione,TipoVisibilita,TipoContenuto,IndiceOrdinamento,AppCambioRidDec,Bordo,Allineamento"
        ' Separate object with the same field list, used only by Update to write the internal
        ' table.
        prvTabelleRigheCol = New AppDBBaseClass.TabelleRigheCol(DataAdapterConn, Name, Tipo)
        prvTabelleRigheCol.FieldsNameList = "Codice,Tipo,Posizione,CodStile,Dimensione,NumeroDecimali,Sezione,TipoVisibilita,TipoContenuto,IndiceOrdinamento,AppCambioRidDec,Bordo,Allineamento"
        dt = GetIntDataTable()
    End Sub
    Public Overrides Function GetTable()
        dt.Columns.Add("DescCol", GetType(String))
        MyBase.GetTable()
    End Function
    Public Overrides Function Update()
        ' AllOperations lets inserts, edits and deletions all reach the database.
        prvTabelleRigheCol.Update(GetIntDataTable, True, AvaiableOperationType.AllOperations)
    End Function
    Private Sub dt_RowChanged(sender As Object, e As System.Data.DataRowChangeEventArgs) Handles dt.RowChanged
        If Not IsChanging And (e.Action = DataRowAction.Add Or e.Action = DataRowAction.Change Or e.Action = DataRowAction.Rollback) Then
            IsChanging = True
            Try
                ' Only DescCol is derived from Posizione here; editing DescCol does not change
                ' Posizione.
                e.Row.Item("DescCol") = CalcColLabelFromNumber(e.Row.Item("Posizione"))
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            IsChanging = False
        End If
    End Sub
    Function CalcColLabelFromNumber(Number As Integer) As String
        Number -= 1
        Do
            Dim cRemain As Integer = Number Mod 26
            CalcColLabelFromNumber = Chr(cRemain + 65) & CalcColLabelFromNumber
            Number = Fix(Number / 26) - 1
        Loop Until Number < 0
    End Function

    ''' <summary>
    ''' NewRow gives a row that is not yet in the table, carrying every value of the current row,
    ''' DescCol included; the caller must add it to the table.
    ''' </summary>
    Function CloneRow() As DataRow
        CloneRow = GetIntDataTable.NewRow
        CloneRow.ItemArray = GetCurrentRow.ItemArray
        Return CloneRow
    End Function
End Class
#End If
End Namespace
