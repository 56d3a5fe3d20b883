' Wraps BilanciDatiExtra, keyed by BilancioID and DatiExtraID, with no filter or defaults;
' FromString is readable only, and GetDataTable returns the loaded rows.
Imports AppDb
Imports System.Data.OleDb

Public Class BilanciDatiExtra
   Inherits appdbtable

   Public Sub New(ByRef DataAdapterConn As AppDBConnection, ByVal Name As String)
      Call MyBase.New(DataAdapterConn, Name)
      MyBase.FromString = "BilanciDatiExtra"
      KeyFieldsList = "BilancioID,DatiExtraID"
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
