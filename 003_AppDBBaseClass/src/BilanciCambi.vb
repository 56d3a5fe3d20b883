' Wraps the BilanciCambi table, keyed by BilancioID. The second constructor runs the first one,
' then limits loading to a single BilancioID bound as Param(0). FromString is readable only.
Imports AppDb
Imports System.Data.OleDb

Public Class BilanciCambi
   Inherits appdbtable

   Public Sub New(ByRef DataAdapterConn As AppDBConnection, ByVal Name As String)
      Call MyBase.New(DataAdapterConn, Name)
      MyBase.FromString = "BilanciCambi"
      KeyFieldsList = "BilancioID"
   End Sub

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
End Class
