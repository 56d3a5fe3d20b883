' Wraps BilanciDatiEsterni, keyed by BilancioID and DatiEsterniID, with no filter or defaults;
' FromString is readable only, and GetDataTable returns the rows the base loaded.
Imports AppDb
Imports System.Data.OleDb

Public Class BilanciDatiEsterni
   Inherits appdbtable

   Public Sub New(ByRef DataAdapterConn As AppDBConnection, ByVal Name As String)
      Call MyBase.New(DataAdapterConn, Name)
      MyBase.FromString = "BilanciDatiEsterni"
      KeyFieldsList = "BilancioID,DatiEsterniID"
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
