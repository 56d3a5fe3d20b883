' Wraps BilanciDatiBilancio, keyed by BilancioID and DatiBilancioID, with an optional filter on
' one BilancioID. GetDataTable returns the loaded rows, and GetTableSchema passes straight to the
' base.
Imports AppDb
Imports System.Data.OleDb

Public Class BilanciDatiBilancio
   Inherits appdbtable

   Public Sub New(ByRef DataAdapterConn As AppDBConnection, ByVal Name As String)
      Call MyBase.New(DataAdapterConn, Name)
      MyBase.FromString = "BilanciDatiBilancio"
      KeyFieldsList = "BilancioID,DatiBilancioID"
   End Sub

   ''' <summary>
   ''' Chains to the basic constructor so the table and key are set first, then binds BilancioID as
   ''' Param(0) to the single ? placeholder.
   ''' </summary>
   Public Sub New(ByRef DataAdapterConn As AppDBConnection, ByVal Name As String, ByVal BilancioID As Integer)
      Me.New(DataAdapterConn, Name)
		WhereString = "BilancioID = ?"
		Param(0) = BilancioID
	End Sub

   Public ReadOnly Property FromString() As String
      Get
         Return MyBase.FromString
      End Get
   End Property

   Public Function GetDataTable() As DataTable
      Return MyBase.GetIntDataTable
   End Function

   Public Sub GetTableSchema()
      MyBase.GetTableSchema()
   End Sub
End Class
