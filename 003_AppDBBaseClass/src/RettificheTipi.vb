' Maps the RettificheTipi table through the shared base, keyed on Tipo. It exposes its source text
' read-only and returns the in-memory table as is.
Imports AppDb

Public Class RettificheTipi
    Inherits AppDbLGTable

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)

        MyBase.New(DataAdapterConn, Name)

        ' Imposta parametri specifici della classe
        MyBase.FromString = "RettificheTipi"
        KeyFieldsList = "Tipo"

    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

    Public Function GetDataTable() As DataTable

        Return Me.GetIntDataTable()

    End Function

End Class
