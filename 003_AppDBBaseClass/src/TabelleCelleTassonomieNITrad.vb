' Points the AppDbLGTable base at TabelleCelleTassonomieNITrad with a six-field composite key that
' ends in CodTraduzione, and exposes its FROM clause and the internal DataTable read-only.
Imports AppDb

Public Class TabelleCelleTassonomieNITrad
    Inherits AppDbLGTable

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "TabelleCelleTassonomieNITrad"
        KeyFieldsList = "CodTassonomia,ID,TassonomiaID,PosRiga,PosCol,CodTraduzione"

    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property
    Public Function GetDataTable() As DataTable
        GetDataTable = MyBase.GetIntDataTable
    End Function
End Class
