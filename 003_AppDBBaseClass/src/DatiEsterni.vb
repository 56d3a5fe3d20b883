''' <summary>
''' External data imported for a definition, laid out as tables: one value (Valore or Testo) per
''' CodDefinizione, CodTabella, PosRiga and Colonna.
''' </summary>
Public Class DatiEsterni
    Inherits AppDb.AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "DatiEsterni"
        MyBase.KeyFieldsList = "CodDefinizione,CodTabella,PosRiga,Colonna"
        MyBase.FieldsNameList = "CodDefinizione,CodTabella,PosRiga,Colonna,Valore,Testo"
    End Sub

    Public Function GetDataTable() As DataTable
        Return MyBase.GetIntDataTable()
    End Function

End Class
