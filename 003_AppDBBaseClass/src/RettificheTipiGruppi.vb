' Lists adjustment types with their groups through an inner join. A type with no group row is left
' out, and a type in several groups appears once per group.
Imports AppDb

Public Class RettificheTipiGruppi
    Inherits AppDbLGTable

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)

        MyBase.New(DataAdapterConn, Name)

        ' Imposta parametri specifici della classe
        MyBase.FromString = "RettificheTipi INNER JOIN RettificheGruppi ON " & _
                                "RettificheTipi.Tipo = RettificheGruppi.Tipo"
        KeyFieldsList = "Tipo"
        ' Tipo is qualified because both joined tables carry it.
        FieldsNameList = "Gruppo,RettificheTipi.Tipo AS Tipo,Descrizione"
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
