' Maps the BilanciTeste table, keyed on Codice, and appends a CodAzienda column that defaults to
' the company code given at construction.
Imports AppDb


Namespace AppBase
Public Class DEBilanciTeste
    Inherits AppDbTable

    Private prvCodAzienda As Integer


    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal CodAzienda As Integer)
        MyBase.New(DataAdapterConn, Name)
        Dim FieldAzienda As DataColumn
        FromString = "BilanciTeste"
        KeyFieldsList = "Codice"
        FieldsNameList = "Codice,DescBilancio,Periodo,CodStruttura,Tipo"
        FieldAzienda = New DataColumn("CodAzienda", GetType(System.Int32))
        prvCodAzienda = CodAzienda
        GetTableSchema()
        FieldAzienda.DefaultValue = prvCodAzienda
        ' CodAzienda is added after GetTableSchema runs, so it becomes the last column.
        GetIntDataTable.Columns.Add(FieldAzienda)
    End Sub

    Public Overrides Sub ImportFrom(ByRef Source As AppDbTable)
        Dim DRSource As DataRow
        Dim DREnd As DataRow
        Source.MoveToFirst()
        Do While Not Source.NoMoreRows
            DREnd = GetIntDataTable.NewRow
            DRSource = Source.GetCurrentRow
            ' Values are copied by position, so source columns must follow this table's order. A
            ' shorter source row leaves CodAzienda at its default company code.
            DREnd.ItemArray = DRSource.ItemArray
            GetIntDataTable.Rows.Add(DREnd)
            Source.GetNextRow()
        Loop
    End Sub

    Public Function GetDataTable() As DataTable
        GetDataTable = MyBase.GetIntDataTable
    End Function

End Class
End Namespace
