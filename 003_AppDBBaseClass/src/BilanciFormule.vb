' Wraps BilanciFormule, keyed by BilancioID, Conto, Sottoconto and Tipo. Each extra constructor
' first chains to the basic one. It then narrows loading with a WHERE string whose ? placeholders
' are filled in order from Param(0). The filters are by BilancioID, by BilancioID and formula
' type, or by BilancioID with one Conto and Sottoconto.
Imports AppDb
Imports System.Data.OleDb

Public Class BilanciFormule
   Inherits appdbtable

	''' <summary>
	''' Values matched against the Tipo column; passed as Param(1), they restrict loading to one
	''' kind of formula.
	''' </summary>
	Public Enum TipoFormula
		Conto = 1
		Percentuale = 2
	End Enum

	Public Sub New(ByRef DataAdapterConn As AppDBConnection, ByVal Name As String)
      Call MyBase.New(DataAdapterConn, Name)
      MyBase.FromString = "BilanciFormule"
      KeyFieldsList = "BilancioID,Conto,Sottoconto,Tipo"
   End Sub

   Public Sub New(ByRef DataAdapterConn As AppDBConnection, ByVal Name As String, ByVal BilancioID As Integer)
      Me.New(DataAdapterConn, Name)
      WhereString = "BilancioID = ?"
      Param(0) = BilancioID
   End Sub

   Public Sub New(ByRef DataAdapterConn As AppDBConnection, ByVal Name As String, ByVal BilancioID As Integer, ByVal TipoFormula As TipoFormula)
      Me.New(DataAdapterConn, Name)
		WhereString = "BilancioID = ? AND Tipo = ?"
		Param(0) = BilancioID
		Param(1) = TipoFormula
	End Sub


   ''' <summary>
   ''' The parameter order must follow the placeholders: BilancioID, then Conto, then Sottoconto.
   ''' </summary>
   Public Sub New(ByRef DataAdapterConn As AppDBConnection, ByVal Name As String, ByVal BilancioID As Integer, ByVal Conto As String, ByVal Sottoconto As String)
      Me.New(DataAdapterConn, Name)
      WhereString = "BilancioID = ? And Conto = ? And Sottoconto = ?"
      Param(0) = BilancioID
      Param(1) = Conto
      Param(2) = Sottoconto
   End Sub

   Public Function GetDataTable() As DataTable
      Return MyBase.GetIntDataTable
   End Function

   Public Sub GetTableSchema()
      MyBase.GetTableSchema()
   End Sub

   Public ReadOnly Property FromString() As String
      Get
         Return MyBase.FromString
      End Get
   End Property
End Class
