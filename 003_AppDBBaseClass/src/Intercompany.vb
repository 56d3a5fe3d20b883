''' <summary>
''' Intercompany entries of a balance: the part of a sub-account's amount owed to or by another
''' company, one row per balance, account, sub-account, source and destination company and type.
''' </summary>
Public Class Intercompany
    Inherits AppDb.AppDbTable

    ''' <summary>
    ''' Stored in TipoIntercompany. IntercompanyOriginale (0) rows are entered on the balance
    ''' itself; IntercompanySegno (1) rows are generated with the adjusted balance and removed
    ''' with it.
    ''' </summary>
    Public Enum TipiIntercompany
        IntercompanyOriginale = 0
        IntercompanySegno = 1
    End Enum

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "Intercompany"
        MyBase.KeyFieldsList = "BilancioID,Conto,SottoConto,AziendaSrcID,AziendaDestID,TipoIntercompany"
        MyBase.FieldsNameList = "BilancioID,Conto,SottoConto,TipoConto,AziendaSrcID,AziendaDestID,TipoIntercompany," & _
                                "Origine,DiArea,Escludi,Importo,ImportoSD,ImportoRettificheD,ImportoRettificheA," & _
                                "DivisaID,ImportoInValuta,PercCompetenza,DescrRettificaImporto,RettificaImporto"
    End Sub

    Public Function GetDataTable() As DataTable
        Return MyBase.GetIntDataTable()
    End Function

    Public Sub GetTableSchema()
        MyBase.GetTableSchema()
    End Sub

End Class
