' Reads balance rows together with their adjusted amounts, joining BilanciRighe with
' BilanciRigheRettificate on balance, account and subaccount; rows with no adjustment get null in
' the Rett columns. Saving goes through a separate BilanciRighe object and only updates Importo
' and ImportoSD, so adjusted values and the other fields are never written back.
Imports System
Imports System.Data

Namespace AppBase.VisteDB
Public Class VBilanciRigheRettificateTrad
  Inherits AppDb.AppDbTable

  Private wBilanciRighe As AppDBBaseClass.BilanciRighe

  Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
    MyBase.New(DataAdapterConn, Name)
    MyBase.FromString = "BilanciRighe BR LEFT OUTER JOIN BilanciRigheRettificate BRR ON BR.BilancioID=BRR.BilancioID AND BR.Conto=BRR.Conto AND BR.SottoConto=BRR.SottoConto"
    ' Adjusted columns are renamed with a Rett suffix so they do not clash with the columns of the
    ' base row.
    MyBase.FieldsNameList = "BR.BilancioID,BR.Conto,BR.Sottoconto,BR.NaturaConto,BR.TipoConto,BR.Parametro,BR.Importo,BR.ImportoSD,BR.Cambio,BR.Somma,BR.Percentuale,BRR.Importo AS ImportoRett,BRR.ImportoSD AS ImportoSDRett,BRR.Percentuale AS PercentualeRett,BR.CodStile,BR.Decimali,BR.DecimaliSD"
    MyBase.KeyFieldsList = "BilancioID,Conto,Sottoconto"

    wBilanciRighe = New AppDBBaseClass.BilanciRighe(DataAdapterConn, "BilanciRighe")
  End Sub

  Public Shadows ReadOnly Property FromString() As String
    Get
      Return MyBase.FromString
    End Get
  End Property

  Public Function GetDataTable() As DataTable
    GetDataTable = MyBase.GetIntDataTable()
  End Function

  Public Overrides Function Update() As Object
    wBilanciRighe.ParameterType = AppDb.AppDbTable.ParameterTypeAvaiable.INTERNAL
    wBilanciRighe.FieldsNameList = "Importo,ImportoSD"
    wBilanciRighe.Update(MyBase.GetIntDataTable, False, AppDb.AppDbTable.AvaiableOperationType.DB_UPDATE)
  End Function
End Class
End Namespace
