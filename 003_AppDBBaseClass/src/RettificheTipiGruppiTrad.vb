' Lists adjustment types with their groups and their description in one language, keyed on Tipo.
' The language code is written into the left join condition rather than the filter. Every grouped
' type therefore keeps a row, with a null Descrizione when no translation exists in that language.
Imports AppDb

Public Class RettificheTipiGruppiTrad
    Inherits AppDbLGTable

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, _
    ByVal CodiceLingua As Integer)

        MyBase.New(DataAdapterConn, Name)

        ' Imposta parametri specifici della classe
        MyBase.FromString = "(RettificheTipi INNER JOIN RettificheGruppi ON " & _
                                "RettificheTipi.Tipo = RettificheGruppi.Tipo) LEFT OUTER JOIN " & _
                                "RettificheTipiTraduzioni RTT ON " & _
                                "RettificheTipi.Tipo=RTT.Tipo AND RTT.CodLingua=" & CodiceLingua
        KeyFieldsList = "Tipo"
        FieldsNameList = "Gruppo,RettificheTipi.Tipo AS Tipo,RTT.Descrizione"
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
