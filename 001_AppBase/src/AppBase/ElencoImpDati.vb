Namespace AppBase
    ''' <summary>
    ''' Base of the lists of imported data sets of a balance (ElencoImpDatiEsterni,
    ''' ElencoImpDatiExtra): definitions (DefinizioneDatiExt) read through the subclass's join,
    ''' whose own columns Update writes back to DefinizioneDatiExt.
    ''' </summary>
    Public Class ElencoImpDati
        Inherits AppDBBaseClass.DefinizioneDatiExt

        Private Const CAMPI_DEFINIZIONE As String = "Codice,Descrizione,Tipo,CodTracciato,Sequenza,NomeFile,Data,Periodo,CifreDecSimulate,Manuale"
        Private prvDefinizioni As AppDBBaseClass.DefinizioneDatiExt

        Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
            MyBase.New(DataAdapterConn, Name)
            prvDefinizioni = New AppDBBaseClass.DefinizioneDatiExt(DataAdapterConn, Name & "_Definizioni")
            prvDefinizioni.FieldsNameList = CAMPI_DEFINIZIONE
        End Sub

        ''' <summary>
        ''' Writes the inserted, changed and deleted definitions to DefinizioneDatiExt; the rows
        ''' keep their state, so that the subclass can write its links from the same rows.
        ''' </summary>
        Public Overrides Function Update() As Object
            Return prvDefinizioni.Update(MyBase.GetIntDataTable, False, _
                AppDb.AppDbTable.AvaiableOperationType.DB_UPDATE Or AppDb.AppDbTable.AvaiableOperationType.DB_INSERT Or AppDb.AppDbTable.AvaiableOperationType.DB_DELETE)
        End Function

        Public Overrides Function Delete() As Object
            Return MyBase.Delete()
        End Function

        Public Function GetDataTable() As DataTable
            Return MyBase.GetIntDataTable
        End Function

    End Class
End Namespace
