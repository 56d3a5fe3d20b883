''' <summary>
''' Print layout headers (StampaTemplateTeste) of a structure; their columns are in
''' StampaTemplateColonne (LayoutColonne).
''' </summary>
Public Class LayoutTeste
    Inherits AppDb.AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "StampaTemplateTeste"
        MyBase.KeyFieldsList = "Codice"
        MyBase.FieldsNameList = "Codice,CodInterno,Descrizione,CodStruttura,TipoConto,StileStruttura"
    End Sub

    Public Function GetDataTable() As DataTable
        Return MyBase.GetIntDataTable()
    End Function

End Class
