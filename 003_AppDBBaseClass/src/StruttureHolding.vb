''' <summary>
''' Balance structures of a holding: for each holding and period, the structure used for the
''' consolidated balance.
''' </summary>
Public Class StruttureHolding
    Inherits AppDb.AppDbTable

    ''' <summary>
    ''' Role of the current company within the holding (EnvAziende.Ruolo); 0 means none set.
    ''' </summary>
    Public Enum RuoloSocieta
        Consolidata = 1
    End Enum

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "StruttureHolding"
        MyBase.KeyFieldsList = "CodHolding,CodPeriodo"
        MyBase.FieldsNameList = "CodHolding,CodPeriodo,CodStrutturaBilConsolidamento"
    End Sub

    Public Function GetDataTable() As DataTable
        Return MyBase.GetIntDataTable()
    End Function

    ''' <summary>
    ''' Code of the structure (StruttureTeste.Codice) that the holding uses for its consolidated
    ''' balance in the period; -1 when none is set.
    ''' </summary>
    Public Function CodiceStrutturaBilConsolidamento(ByVal Periodo As Integer, ByVal CodHolding As Integer) As Integer
        MyBase.WhereString = "CodHolding=? AND CodPeriodo=?"
        MyBase.Param(0) = CodHolding
        MyBase.Param(1) = Periodo
        MyBase.GetTable()
        If MyBase.NoMoreRows OrElse IsDBNull(MyBase.Item("CodStrutturaBilConsolidamento")) Then
            Return -1
        End If
        Return MyBase.Item("CodStrutturaBilConsolidamento")
    End Function

End Class
