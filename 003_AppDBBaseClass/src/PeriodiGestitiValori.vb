' Lists managed periods with their per-user values through a left join. A period with no
' UtentiPeriodiValori row still appears, with null Utente and PeriodoID, and a period with several
' such rows appears once per row.
Imports AppDb

Public Class PeriodiGestitiValori
    Inherits AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)

        MyBase.New(DataAdapterConn, Name)

        ' Imposta parametri specifici della classe
        MyBase.FromString = "PeriodiGestiti PG LEFT OUTER JOIN UtentiPeriodiValori UPV ON PG.PeriodoGestito=UPV.PeriodoGestito"
        Me.FieldsNameList = "PG.PeriodoGestito,PG.CodEsterno,PG.Descrizione,UPV.Utente,UPV.PeriodoID"
        Me.KeyFieldsList = "PeriodoGestito"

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
