' Maps the GestionePeriodi table through the shared table base, keyed on PeriodoGestito, and
' exposes its source text read-only through FromString.
Imports AppDb

Public Class GestionePeriodi
    Inherits AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)

        MyBase.New(DataAdapterConn, Name)

        ' Imposta parametri specifici della classe
        MyBase.FromString = "GestionePeriodi"
        Me.KeyFieldsList = "PeriodoGestito"

    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

End Class
