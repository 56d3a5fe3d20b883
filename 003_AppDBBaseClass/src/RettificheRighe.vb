' Holds adjustment lines, optionally filtered to one BilancioID, and loads only the table
' structure at construction. It totals the Dare and Avere columns over the rows already in memory.
Imports AppDb

Public Class RettificheRighe
    Inherits AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, _
                    ByVal BilancioID As Integer)
        MyBase.New(DataAdapterConn, Name)

        ' Imposta parametri specifici della classe
        MyBase.FromString = "RettificheRighe"
        KeyFieldsList = "Codice"
        WhereString = "BilancioID = ?"
        Param(0) = BilancioID

        MyBase.GetTableSchema()
    End Sub

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)

        ' Imposta parametri specifici della classe
        MyBase.FromString = "RettificheRighe"
        KeyFieldsList = "Codice"

        MyBase.GetTableSchema()
    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

    ''' <summary>
    ''' Sums Dare over the loaded rows that match the DataTable filter expression. Compute yields
    ''' DBNull when no row matches, and that is returned as 0. For example, rows with Dare 10 and 5,
    ''' both with Numero 3, under the filter "Numero = 3" give 15.
    ''' </summary>
    Public Function GetTotaleDare(ByVal Filtro As String) As Decimal

        Dim Output As Object

        Output = GetIntDataTable.Compute("Sum(Dare)", Filtro)

        Return IIf(Output Is DBNull.Value, 0, Output)

    End Function

    ''' <summary>
    ''' Works like GetTotaleDare, but for the Avere column.
    ''' </summary>
    Public Function GetTotaleAvere(ByVal Filtro As String) As Decimal

        Dim Output As Object

        Output = GetIntDataTable.Compute("Sum(Avere)", Filtro)

        Return IIf(Output Is DBNull.Value, 0, Output)

    End Function

    Public Function GetDataTable() As DataTable

        Return Me.GetIntDataTable()

    End Function

    Public Sub GetTableSchema()

        MyBase.GetTableSchema()

    End Sub

End Class
