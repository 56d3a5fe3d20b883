''' <summary>
''' Wraps the tables that hold a grid table's cells: formulas, numeric and text content,
''' adjustments, labels and holding-level entries. Each class subclasses AppDb.AppDbTable, sets its
''' table name and key columns in the constructor and exposes the base's DataTable and schema
''' loading. TabelleCelleEtichette adds label numbering. CreaEtichette reads the grid size and
''' highest label from TabelleTeste and numbers every missing cell after that highest value, then
''' writes the new rows and the new maximum back. InsertElements adds labels for a whole new row or
''' column through a command kept on the instance. TabelleCelleHoldingRettifiche computes the next
''' adjustment number for a cell with its own query.
''' </summary>
Public Class TabelleCelleForm


    Inherits AppDb.AppDbTable


    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name, True)
        MyBase.FromString = "TabelleCelleForm"
        ' A cell is keyed by table Codice and its row/column position, plus TipoFormula, so one
        ' cell may hold one formula row per formula type.
        MyBase.KeyFieldsList = "Codice,PosRiga,PosCol,TipoFormula"
    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property
    Public ReadOnly Property GetDataTable() As DataTable
        Get
            Return MyBase.GetIntDataTable()
        End Get
    End Property
    Public Sub GetTableSchema()
        MyBase.GetTableSchema()
    End Sub
End Class
Public Class TabelleCelleContNum


    Inherits AppDb.AppDbTable


    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "TabelleCelleContNum"
        MyBase.KeyFieldsList = "Codice,PosRiga,PosCol"
    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property
    Public ReadOnly Property GetDataTable() As DataTable
        Get
            Return MyBase.GetIntDataTable()
        End Get
    End Property
    Public Sub GetTableSchema()
        MyBase.GetTableSchema()
    End Sub
End Class
Public Class TabelleCelleContNumRettifiche


    Inherits AppDb.AppDbTable


    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "TabelleCelleContNumRettifiche"
        ' Numero makes several adjustment rows per cell possible;
        ' TabelleCelleHoldingRettifiche.GetNewNumero shows how such numbers are assigned for the
        ' holding variant.
        MyBase.KeyFieldsList = "Codice,PosRiga,PosCol,Numero"
    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property
    Public ReadOnly Property GetDataTable() As DataTable
        Get
            Return MyBase.GetIntDataTable()
        End Get
    End Property
End Class
Public Class TabelleCelleContTesto


    Inherits AppDb.AppDbTable


    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "TabelleCelleContTesto"
        MyBase.KeyFieldsList = "Codice,PosRiga,PosCol,CodTraduzione"
    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

End Class
Public Class TabelleCelleEtichette

    Inherits AppDb.AppDbTable

#Region "Variabili Private"
    Private Conn As AppDb.AppDbConnection
    ''' <summary>
    ''' Created once in the constructor and reused by every InsertElement call, with its CommandText
    ''' rewritten each time.
    ''' </summary>
    Private InsertCmd As AppDb.AppDbCommand

#End Region


    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name, True)
        MyBase.FromString = "TabelleCelleEtichette"
        MyBase.KeyFieldsList = "Codice,PosRiga,PosCol"
        InsertCmd = New AppDb.AppDbCommand(DataAdapterConn.ProviderType)
        InsertCmd.Connection = DataAdapterConn
        Conn = DataAdapterConn
    End Sub

    ''' <summary>
    ''' Runs the two-argument constructor first so the key and command are in place, then limits the
    ''' load to one table's cells, ordered by row and then column.
    ''' </summary>
    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal CodTabella As Integer)
        Me.New(DataAdapterConn, Name)
        MyBase.OrderFieldsList = "PosRiga,PosCol"
        ' The ? placeholder is filled from Param(0), which holds CodTabella.
        MyBase.WhereString = "Codice = ?"
        MyBase.Param(0) = CodTabella
    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property
    Public ReadOnly Property GetDataTable() As DataTable
        Get
            Return MyBase.GetIntDataTable()
        End Get
    End Property
    Public Sub GetTableSchema()
        MyBase.GetTableSchema()
    End Sub
    ''' <summary>
    ''' Gives a label to every cell of the grid that has none yet. The loaded DataTable is expected
    ''' to hold this table's cells, as the CodTabella constructor arranges. New labels continue from
    ''' the highest label known either in TabelleTeste or in the loaded rows.
    ''' </summary>
    Public Sub CreaEtichette(ByVal CodTabella As Integer)
        Dim PosRiga As Integer
        Dim PosCol As Integer
        Dim Etichetta As Object = 0
        Dim NumMaxEtichette As Integer = 0
        Dim MaxEtichetta As Integer = 0
        Dim dr() As DataRow
        Dim Tabelle As New TabelleTeste(Conn, "TabelleTeste")
        Tabelle.WhereString = "Codice = ?"
        Tabelle.Param(0) = CodTabella
        Tabelle.GetTable()
        ' The grid size is rows times columns; for example, 3 rows by 4 columns means 12 labelled
        ' cells are expected.
        NumMaxEtichette = Tabelle("NumRighe") * Tabelle("NumColonne")
        ' A null EtichettaMax leaves the starting maximum at 0.
        If Not Tabelle("EtichettaMax") Is DBNull.Value Then MaxEtichetta = Tabelle("EtichettaMax")
        ' Compute returns DBNull when the table has no Etichetta values, which is why the
        ' comparison below is guarded.
        Etichetta = GetDataTable.Compute("MAX(Etichetta)", "")
        If Not Etichetta Is DBNull.Value Then
            If Etichetta > MaxEtichetta Then
                MaxEtichetta = Etichetta
            End If
        End If
        ' Work is done only when the row count differs from the expected cell count. With 12 cells
        ' expected and 10 present, the loops find the two missing positions.
        If RecordCount <> NumMaxEtichette Then
            For PosRiga = 1 To Tabelle("NumRighe")
                For PosCol = 1 To Tabelle("NumColonne")
                    ' Looks for an existing row at this exact position; only empty positions get a
                    ' new label.
                    dr = GetDataTable.Select("PosRiga=" & PosRiga & " AND PosCol=" & PosCol)
                    If dr.Length = 0 Then
                        GetNewRow()
                        Me("Codice") = CodTabella
                        Me("PosRiga") = PosRiga
                        Me("PosCol") = PosCol
                        ' Labels grow by one per new cell. If the maximum was 20 and two cells are
                        ' missing, they receive 21 and 22 in row-then-column order.
                        MaxEtichetta = MaxEtichetta + 1
                        Me("Etichetta") = MaxEtichetta
                        Insert()
                    End If
                Next
            Next

            ' After the new rows are staged in memory, the insert is switched to internal
            ' parameters over the four label columns. Any parameters already on the adapter's
            ' insert command are cleared before Update sends the staged rows as inserts.
            ParameterType = AppDb.AppDbTable.ParameterTypeAvaiable.INTERNAL
            InsertFieldsList = "Codice,PosRiga,PosCol,Etichetta"
            GetIntDataAdapter.InsertCommand.Parameters.Clear()
            Update(GetIntDataTable, True, AppDb.AppDbTable.AvaiableOperationType.DB_INSERT)
            ' Records the final maximum, 22 in the example, on the table header so later numbering
            ' starts above it.
            Tabelle.UpdateMaxEtichette(CodTabella, MaxEtichetta)
        End If
    End Sub

    ''' <summary>
    ''' Adds one label per cell for a newly added row or column and returns the last label used. For
    ''' example, Riga at Posizione 2 with 3 cells and Etichetta 10 inserts (2,1)=11, (2,2)=12,
    ''' (2,3)=13 and returns 13. With NumeroCelle below 1 nothing is inserted and Etichetta is
    ''' returned unchanged.
    ''' </summary>
    Public Function InsertElements(ByVal CodiceTabella As Integer, _
                               ByVal TipoElemento As TabelleRigheCol.Tipo, _
                               ByVal Posizione As Integer, _
                               ByVal NumeroCelle As Integer, _
                               ByVal Etichetta As Integer) As Integer


        For I As Integer = 1 To NumeroCelle
            Etichetta += 1
            Select Case TipoElemento
                Case AppDBBaseClass.TabelleRigheCol.Tipo.Riga
                    InsertElement(CodiceTabella, Posizione, I, Etichetta)
                ' For a column, the loop index becomes the row number and Posizione stays fixed as
                ' the column.
                Case AppDBBaseClass.TabelleRigheCol.Tipo.Colonna
                    InsertElement(CodiceTabella, I, Posizione, Etichetta)
            End Select
        Next

        Return Etichetta
    End Function

    Private Sub InsertElement(ByVal CodiceTabella As Integer, _
                                 ByVal Riga As Integer, _
                                 ByVal Col As Integer, _
                                 ByVal Etichetta As Integer)

        ' The @n markers are plain text replaced by the integers' string forms, so the statement
        ' reaches the database with literal values rather than bound parameters.
        InsertCmd.CommandText = "INSERT INTO TabelleCelleEtichette (Codice, PosRiga, PosCol, Etichetta) " & _
        "VALUES(@1,@2,@3,@4)"
        InsertCmd.CommandText = InsertCmd.CommandText.Replace("@1", CodiceTabella.ToString)
        InsertCmd.CommandText = InsertCmd.CommandText.Replace("@2", Riga.ToString)
        InsertCmd.CommandText = InsertCmd.CommandText.Replace("@3", Col.ToString)
        InsertCmd.CommandText = InsertCmd.CommandText.Replace("@4", Etichetta.ToString)
        InsertCmd.ExecuteNonQuery()

    End Sub

End Class
Public Class TabelleCelleFormHolding


    Inherits AppDb.AppDbTable

    ''' <summary>
    ''' Numeric codes 1 to 4 for the kind of reference entity. The key below includes TipoEntitaRif
    ''' and CodEntitaRif, so each cell and formula type may hold rows for several entities.
    ''' </summary>
    Public Enum TipiEntitaRiferimento
        Consolidato = 1
        Struttura = 2
        Societa = 3
        Aggregato = 4
    End Enum

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name, True)
        MyBase.FromString = "TabelleCelleFormHolding"
        MyBase.KeyFieldsList = "Codice,PosRiga,PosCol,TipoFormula,TipoEntitaRif,CodEntitaRif"
    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property
    Public ReadOnly Property GetDataTable() As DataTable
        Get
            Return MyBase.GetIntDataTable()
        End Get
    End Property
    Public Sub GetTableSchema()
        MyBase.GetTableSchema()
    End Sub
End Class
Public Class TabelleCelleHoldingRettifiche

    Inherits AppDb.AppDbTable

    Private prvCmdSQL As AppDb.AppDbCommand

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name, True)
        MyBase.FromString = "TabelleCelleHoldingRettifiche"
        MyBase.KeyFieldsList = "Codice,PosRiga,PosCol,Numero"
        prvCmdSQL = New AppDb.AppDbCommand(DataAdapterConn.ProviderType)
        prvCmdSQL.Connection = DataAdapterConn
    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property
    Public ReadOnly Property GetDataTable() As DataTable
        Get
            Return MyBase.GetIntDataTable()
        End Get
    End Property
    Public Sub GetTableSchema()
        MyBase.GetTableSchema()
    End Sub
    ''' <summary>
    ''' Returns the next free adjustment number for one cell: 1 when the cell has none yet,
    ''' otherwise the current maximum plus one. For example, with existing numbers 1, 2 and 4 it
    ''' returns 5.
    ''' </summary>
    Public Function GetNewNumero(ByVal CodTabella As Integer, ByVal Riga As Integer, ByVal Colonna As Integer) As Integer
        Dim MaxNum As Object
        prvCmdSQL.CommandText = "SELECT MAX(Numero) AS MaxNum FROM TabelleCelleHoldingRettifiche " & _
                                "WHERE Codice = " & CodTabella.ToString & _
                                " AND PosRiga = " & Riga.ToString & _
                                " AND PosCol = " & Colonna.ToString
        MaxNum = prvCmdSQL.ExecuteScalar
        ' MAX over no rows yields DBNull, which is how an empty cell is detected.
        If MaxNum Is DBNull.Value Then
            MaxNum = 1
        Else
            MaxNum += 1
        End If
        Return CInt(MaxNum)
    End Function
End Class
Public Class TabelleCelleHolding


    Inherits AppDb.AppDbTable

    Public Enum TipiEntitaRiferimento
        SoloConsolidato = 1
        Struttura = 2
        Societa = 3
    End Enum

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name, True)
        MyBase.FromString = "TabelleCelleHolding"
        ' Same key as the form-holding table without TipoFormula, so there is one entry per cell
        ' and referenced entity.
        MyBase.KeyFieldsList = "Codice,PosRiga,PosCol,TipoEntitaRif,CodEntitaRif"
    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property
    Public ReadOnly Property GetDataTable() As DataTable
        Get
            Return MyBase.GetIntDataTable()
        End Get
    End Property
    Public Sub GetTableSchema()
        MyBase.GetTableSchema()
    End Sub
End Class
