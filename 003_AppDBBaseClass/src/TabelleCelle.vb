''' <summary>
''' Cells of a report table (one row per Codice, PosRiga, PosCol) with their style and format
''' settings; contents, formulas and merges live in the TabelleCelleX child tables.
''' </summary>
Public Class TabelleCelle
    Inherits AppDb.AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "TabelleCelle"
        MyBase.KeyFieldsList = "Codice,PosRiga,PosCol"
        MyBase.FieldsNameList = "Codice,PosRiga,PosCol,TipoContenuto,CodStile,NumeroDecimali,AppCambioRidDec,Bordo,Allineamento"
    End Sub

    Public Function GetDataTable() As DataTable
        Return MyBase.GetIntDataTable()
    End Function

    ''' <summary>
    ''' An integer index addresses the ? markers of WhereString: tbl(0) = x is Param(0) = x. A
    ''' column name still reads or writes the current row.
    ''' </summary>
    Default Public Overloads Property Item(ByVal index As Integer) As Object
        Get
            Return MyBase.Param(index)
        End Get
        Set(ByVal Value As Object)
            MyBase.Param(index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Sends only modified rows, highest PosRiga and PosCol first, so a cell moved down or right
    ''' never lands on a key still held by a cell not yet sent.
    ''' </summary>
    Public Function UpdateDesc(ByRef ExternalDataTable As DataTable, ByVal AcceptChanges As Boolean, ByVal CommandType As AvaiableOperationType)
        BuildCommands()
        If (CommandType And AvaiableOperationType.DB_UPDATE) <> 0 Then
            Dim Prm As AppDb.AppDbDataParameter
            For Each Row As DataRow In ExternalDataTable.Select("", "PosRiga Desc,PosCol Desc", DataViewRowState.ModifiedCurrent)
                For I As Integer = 0 To GetIntDataAdapter.UpdateCommand.Parameters.Count - 1
                    Prm = GetIntDataAdapter.UpdateCommand.Parameters(I)
                    Prm.Value = Row(Prm.SourceColumn, Prm.SourceVersion)
                Next
                GetIntDataAdapter.UpdateCommand.ExecuteNonQuery()
                If AcceptChanges Then Row.AcceptChanges()
            Next
        End If
    End Function

End Class
