' Lists the extra-data definitions of type 'E' linked to one bilancio. Each comes with its layout
' description, its count of import errors in DatiExtErroriImp and its count of rows in DatiExtra.
' The constructor builds the query, and the code passed as CodiceNota fills the BilancioID
' placeholder. Update saves the listing through the base class first. It then pushes the
' BilancioID and DatiExtraID pairs of the same table into BilanciDatiExtra, as updates or inserts.
Option Strict On
Option Explicit On 

Imports AppDBBaseClass


Namespace AppBase
Public Class ElencoImpDatiExtra
    Inherits ElencoImpDati
    Private BDE As BilanciDatiExtra
    Private wDatiExtra As DatiExtra
    Private prvCodiceNota As Integer
    Private RifIntraFile As Integer = 0
    Private wSelectCmd As AppDb.AppDbCommand
    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal CodiceNota As Integer)
        MyBase.New(DataAdapterConn, Name)

        ' The grouped subqueries are left-joined, so definitions with no errors or no data are
        ' kept, with null counts.
        MyBase.FromString = "(((DefinizioneDatiExt IDE LEFT OUTER JOIN Tracciati_Teste TT ON IDE.CodTracciato=TT.Codice AND IDE.Sequenza=TT.Sequenza) INNER JOIN BilanciDatiExtra BDE On (IDE.Codice=BDE.DatiExtraID)) LEFT OUTER JOIN (SELECT CodDefinizione,COUNT(*) AS ErrColumn FROM DatiExtErroriImp GROUP BY CodDefinizione) ER ON IDE.Codice=ER.CodDefinizione) LEFT OUTER JOIN (SELECT CodDefinizione,COUNT(*) AS TotData FROM DatiExtra GROUP BY CodDefinizione) DE ON IDE.Codice=DE.CodDefinizione"
        MyBase.FieldsNameList = "IDE.Codice AS Codice,Tipo,CodTracciato,IDE.Sequenza AS Sequenza,IDE.Descrizione,NomeFile,Data,Periodo,TT.Descrizione,CifreDecSimulate,Manuale,ER.ErrColumn,BilancioID,DatiExtraID,TotData,TT.Ambito AS Ambito"
        MyBase.WhereString = "Tipo='E' And BDE.BilancioID=?"
        MyBase.param(0) = CodiceNota

        BDE = New BilanciDatiExtra(DataAdapterConn, "Imp_BilanciDatiExtra")
        BDE.FieldsNameList = "BilancioID,DatiExtraID"

        wDatiExtra = New DatiExtra(DataAdapterConn, "wDatiExtra")
        wDatiExtra.ParameterType = AppDb.AppDbTable.ParameterTypeAvaiable.INTERNAL

        prvCodiceNota = CodiceNota
    End Sub

    Public Overrides Function Update() As Object
        MyBase.Update()
        ' The pairs are taken from the base class's table, so they match the rows the base Update
        ' just handled.
        BDE.Update(MyBase.GetIntDataTable, True, AppDb.AppDbTable.AvaiableOperationType.DB_UPDATE Or AppDb.AppDbTable.AvaiableOperationType.DB_INSERT)
    End Function

    Public Overrides Function Delete() As Object
        MyBase.Delete()
    End Function
End Class
End Namespace
