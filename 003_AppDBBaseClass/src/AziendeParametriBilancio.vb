' Wraps Aziende_ParametriBilancio, keyed by AziendaID and ParametroID, with Predefinito defaulting
' to "T"; FromString is re-exposed read-only, so callers can read the source but not change it.
Imports AppDb
Imports System.Data.OleDb

Public Class AziendeParametriBilancio
   Inherits appdblgtable

   Public Sub New(ByRef DataAdapterConn As AppDBConnection, ByVal Name As String)
      MyBase.New(DataAdapterConn, Name)
      MyBase.FromString = "Aziende_ParametriBilancio"
      KeyFieldsList = "AziendaID,ParametroID"
      LoadDefaultValue = True
      DefaultValues("Predefinito") = "T"
   End Sub

   Public ReadOnly Property FromString() As String
      Get
         Return MyBase.FromString
      End Get
   End Property
End Class
