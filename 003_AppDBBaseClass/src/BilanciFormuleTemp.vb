' Wraps BilanciFormuleTemp, keyed by Conto, Sottoconto and Tipo with no BilancioID, and loaded in
' Conto then Sottoconto order; GetDataTable returns the loaded rows.
Imports AppDb
Imports System.Data.OleDb

Public Class BilanciFormuleTemp
   Inherits appdbtable

   Public Sub New(ByRef DataAdapterConn As AppDBConnection, ByVal Name As String)
      Call MyBase.New(DataAdapterConn, Name)
      MyBase.FromString = "BilanciFormuleTemp"
      KeyFieldsList = "Conto,Sottoconto,Tipo"
      OrderFieldsList = "Conto,Sottoconto"
   End Sub

   Public ReadOnly Property FromString() As String
      Get
         Return MyBase.FromString
      End Get
   End Property

   Public Function GetDataTable() As DataTable
      Return MyBase.GetIntDataTable
   End Function
End Class
