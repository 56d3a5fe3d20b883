''' <summary>
''' Balance structure headers (chart of accounts layouts), keyed by Codice. Their lines are in
''' StruttureRighe and the related tables under the same Codice.
''' </summary>
Public Class StruttureTeste
    Inherits AppDb.AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "StruttureTeste"
        MyBase.KeyFieldsList = "Codice"
        ' DEStruttureTeste writes through this class with Param(0) to Param(9) in this order.
        MyBase.FieldsNameList = "Codice,CodStruttura,DescStruttura,TipoCE,CodTradDef,StruttCompatibile,TabellaGlobale,EntitaLocale,TipoStruttura,CodTassonomia"
    End Sub

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection)
        Me.New(DataAdapterConn, "StruttureTeste")
    End Sub

    Public Function GetDataTable() As DataTable
        Return MyBase.GetIntDataTable()
    End Function

    ''' <summary>
    ''' Code of the notes taxonomy (XBRLTassonomieTeste with TipoDati Tassonomia_NI) of the same
    ''' Versione as the structure's balance taxonomy (CodTassonomia); 0 when there is none.
    ''' </summary>
    Public Shared Function GetCodTassonomiaNI(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal CodStruttura As Integer) As Integer
        Dim Cmd As New AppDb.AppDbCommand(DataAdapterConn.ProviderType)
        Dim Ris As Object

        Cmd.Connection = DataAdapterConn
        Cmd.Parameters.Add(CType(Cmd.CreateParameter("@CodStruttura"), AppDb.AppDbDataParameter))
        Cmd.Parameters.Add(CType(Cmd.CreateParameter("@TipoDati"), AppDb.AppDbDataParameter))
        Cmd.Parameters(0).Value = CodStruttura
        Cmd.Parameters(1).Value = CInt(XBRLTassonomieTeste.TipoDati.Tassonomia_NI)
        Cmd.CommandText = "SELECT NI.Codice FROM (StruttureTeste ST INNER JOIN XBRLTassonomieTeste XT ON ST.CodTassonomia=XT.Codice) " & _
                          "INNER JOIN XBRLTassonomieTeste NI ON XT.Versione=NI.Versione WHERE ST.Codice=? AND NI.TipoDati=?"
        Ris = Cmd.ExecuteScalar
        If Ris Is Nothing OrElse IsDBNull(Ris) Then
            Return 0
        End If
        Return CInt(Ris)
    End Function

End Class
