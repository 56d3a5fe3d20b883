' Lists every adjustment type with its style and its description in one language. CodiceLingua
' sits in the left join condition, so a type without a translation still keeps a row, with a null
' Descrizione.
Imports AppDb

Public Class RettificheTipiTrad
    Inherits AppDbLGTable

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, _
    ByVal CodiceLingua As Integer)

        MyBase.New(DataAdapterConn, Name)

        ' Imposta parametri specifici della classe
        MyBase.FromString = "RettificheTipi RT LEFT OUTER JOIN RettificheTipiTraduzioni RTT ON " & _
                            "RT.Tipo=RTT.Tipo AND RTT.CodLingua=" & CodiceLingua
        Me.FieldsNameList = "RT.Tipo AS Tipo,RTT.Descrizione AS Descrizione,RT.StileID AS StileID"
        ' The key uses the qualified RT.Tipo, while the column is returned under the alias Tipo.
        Me.KeyFieldsList = "RT.Tipo"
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
