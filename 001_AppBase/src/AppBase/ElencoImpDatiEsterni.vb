' Lists the external-data definitions of type 'S' attached to one bilancio. Each definition is
' joined with its layout header, its import error count and its loaded row count. The constructor
' fixes the query and binds the bilancio code to its only positional placeholder. Update saves the
' listed rows through the base class first. It then writes the same table's BilancioID and
' DatiEsterniID pairs to BilanciDatiEsterni, updating existing links and inserting new ones.
Option Strict On
Option Explicit On 

Imports AppDBBaseClass


Namespace AppBase
Public Class ElencoImpDatiEsterni
    Inherits ElencoImpDati
    Private BDE As BilanciDatiEsterni
    Private wDatiExtra As DatiEsterni
    Private prvCodiceNota As Integer
    Private RifIntraFile As Integer = 0
    Private wSelectCmd As AppDb.AppDbCommand
    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal CodiceBilancio As Integer)
        MyBase.New(DataAdapterConn, Name)

        ' Both counts come from grouped subqueries joined with LEFT OUTER JOIN. A definition with
        ' no errors or no loaded data still appears, with a null ErrColumn or TotData.
        MyBase.FromString = "(((DefinizioneDatiExt IDE LEFT OUTER JOIN Tracciati_Teste TT ON IDE.CodTracciato=TT.Codice AND IDE.Sequenza=TT.Sequenza) INNER JOIN BilanciDatiEsterni BDE ON (IDE.Codice=BDE.DatiEsterniID)) LEFT OUTER JOIN (SELECT CodDefinizione,COUNT(*) AS ErrColumn FROM DatiEsterniErroriImp GROUP BY CodDefinizione) ER ON IDE.Codice=ER.CodDefinizione) LEFT OUTER JOIN (SELECT CodDefinizione,COUNT(*) AS TotData FROM DatiEsterni GROUP BY CodDefinizione) DE ON IDE.Codice=DE.CodDefinizione"
        MyBase.FieldsNameList = "IDE.Codice AS Codice,Tipo,CodTracciato,IDE.Sequenza AS Sequenza,IDE.Descrizione,NomeFile,Data,Periodo,TT.Descrizione,CifreDecSimulate,Manuale,ER.ErrColumn,BilancioID,DatiEsterniID,TotData,TT.Ambito AS Ambito"
        MyBase.WhereString = "Tipo='S' And BDE.BilancioID=?"
        MyBase.param(0) = CodiceBilancio

        BDE = New BilanciDatiEsterni(DataAdapterConn, "Imp_BilanciDatiEsterni")
        ' Only these two columns are sent when the link table is updated from the listing.
        BDE.FieldsNameList = "BilancioID,DatiEsterniID"

        wDatiExtra = New DatiEsterni(DataAdapterConn, "wDatiEsterni")
        wDatiExtra.ParameterType = AppDb.AppDbTable.ParameterTypeAvaiable.INTERNAL

        prvCodiceNota = CodiceBilancio
    End Sub

    Public Overrides Function Update() As Object
        MyBase.Update()
        ' This reuses the base class's rows, so it writes link rows for exactly what the listing
        ' holds after the base save.
        BDE.Update(MyBase.GetIntDataTable, True, AppDb.AppDbTable.AvaiableOperationType.DB_UPDATE Or AppDb.AppDbTable.AvaiableOperationType.DB_INSERT)
    End Function

    Public Overrides Function Delete() As Object
        MyBase.Delete()
    End Function


End Class
End Namespace
