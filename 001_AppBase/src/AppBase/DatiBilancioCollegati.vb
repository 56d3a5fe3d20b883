Namespace AppBase
''' <summary>
''' Reads definition rows joined to their budget link rows, limited to one budget and to Tipo 'B',
''' and writes changes back through two per-table helpers.
''' </summary>
Public Class DatiBilancioCollegati
    Inherits AppDBBaseClass.DefinizioneDatiExt


    Private prvCodiceBilancio As Integer
    Private wDefDati As AppDBBaseClass.DefinizioneDatiExt
    Private wBDB As AppDBBaseClass.BilanciDatiBilancio

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal CodiceBilancio As Integer)
        MyBase.New(DataAdapterConn, Name)
        FromString = "DefinizioneDatiExt DDE INNER JOIN BilanciDatiBilancio BDB ON (DDE.Codice=BDB.DatiBilancioID)"
        FieldsNameList = "Codice,Descrizione,Data,NomeFile,Manuale,Periodo,Tipo,BilancioID,DatiBilancioID"
        ' The single placeholder is bound from Param(0), so each instance only ever sees the
        ' budget passed to the constructor.
        WhereString = "BDB.BilancioID=? And Tipo='B'"
        Me.Param(0) = CodiceBilancio
        prvCodiceBilancio = CodiceBilancio

        ' Each helper lists only its own table's columns, so the same joined data table can be
        ' written to each table separately.
        wDefDati = New AppDBBaseClass.DefinizioneDatiExt(DataAdapterConn, "DefinizioneDatiExt")
        wBDB = New AppDBBaseClass.BilanciDatiBilancio(DataAdapterConn, "BilnaciDatiBilancio")

        wDefDati.FieldsNameList = "Codice,Descrizione,Data,NomeFile,Manuale,Periodo,Tipo"
        wBDB.FieldsNameList = "BilancioID,DatiBilancioID"
    End Sub
    Public Overrides Function Update() As Object
        ' Definition rows are written before link rows, whose DatiBilancioID matches DDE.Codice in
        ' the join. The same three operation flags are passed to both calls.
        wDefDati.Update(Me.GetIntDataTable, False, AppDb.AppDbTable.AvaiableOperationType.DB_INSERT Or AppDb.AppDbTable.AvaiableOperationType.DB_UPDATE Or AppDb.AppDbTable.AvaiableOperationType.DB_DELETE)
        wBDB.Update(Me.GetIntDataTable, True, AppDb.AppDbTable.AvaiableOperationType.DB_INSERT Or AppDb.AppDbTable.AvaiableOperationType.DB_UPDATE Or AppDb.AppDbTable.AvaiableOperationType.DB_DELETE)
        Return Nothing
    End Function

End Class
End Namespace
