''' <summary>
''' The fields of a data definition (TracciatiDefCampi) side by side with the layout rows
''' (Tracciati_Righe) of one layout sequence that map them: NomeCampoInt of a layout row is the
''' definition field's Nome. tempCodice and NomeCampoExtGlb keep the stored Codice and
''' NomeCampoExt of the layout row, so Update knows whether to insert, change or remove it.
''' </summary>
Public Class DefinizioneCampi
    Inherits AppDb.AppDbTable

    Private prvConn As AppDb.AppDbConnection
    Private prvSequenza As Integer

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal CodiceDefinizione As Integer, _
                   ByVal CodiceTracciato As Integer, ByVal Sequenza As Integer, ByVal TipoFlusso As Integer)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "TracciatiDefCampi TDC LEFT OUTER JOIN (SELECT * FROM Tracciati_Righe WHERE Codice=? AND Sequenza=?) TR ON TDC.Nome=TR.NomeCampoInt"
        MyBase.FieldsNameList = "TDC.Codice AS CodiceDef,TDC.Tipo AS Tipo,TDC.Nome AS Nome,TDC.Descrizione AS Descrizione,TDC.Necessario AS Necessario," & _
                                "TDC.Chiave AS ChiaveDef,TDC.ValoriNull AS ValoriNullDef,TDC.NomeCampoExt AS NomeCampoExtDef," & _
                                "TR.Codice AS Codice,TR.Sequenza AS Sequenza,TR.NomeCampoExt AS NomeCampoExt,TR.CampoExtDa AS CampoExtDa," & _
                                "TR.CampoExtA AS CampoExtA,TR.NomeCampoInt AS NomeCampoInt,TR.TipoCampoInt AS TipoCampoInt,TR.Chiave AS Chiave," & _
                                "TR.ValoriNull AS ValoriNull,TR.ValoreDefault AS ValoreDefault,TR.TabellaGlobale AS TabellaGlobale," & _
                                "TR.Codice AS tempCodice,TR.NomeCampoExt AS NomeCampoExtGlb"
        MyBase.KeyFieldsList = "CodiceDef,Nome"
        MyBase.WhereString = "TDC.Codice=?"
        ' Param order follows the markers: the layout and its sequence in the FROM text, then the
        ' definition.
        MyBase.Param(0) = CodiceTracciato
        MyBase.Param(1) = Sequenza
        MyBase.Param(2) = CodiceDefinizione
        MyBase.OrderFieldsList = "TDC.Nome"
        prvConn = DataAdapterConn
        prvSequenza = Sequenza
    End Sub

    Public Function GetDataTable() As DataTable
        Return MyBase.GetIntDataTable()
    End Function

    ''' <summary>
    ''' Writes the changed rows to Tracciati_Righe: a row given a Codice is inserted, a row whose
    ''' Codice was cleared loses its layout row, any other changed row is updated.
    ''' </summary>
    Public Overrides Function Update()
        For Each Riga As DataRow In MyBase.GetIntDataTable.Select("", "", DataViewRowState.Added Or DataViewRowState.ModifiedCurrent)
            If IsDBNull(Riga("tempCodice")) Then
                If Not IsDBNull(Riga("Codice")) Then
                    If IsDBNull(Riga("TipoCampoInt")) Then Riga("TipoCampoInt") = Riga("Tipo")
                    Esegui("INSERT INTO Tracciati_Righe (Codice,Sequenza,NomeCampoExt,CampoExtDa,CampoExtA,NomeCampoInt,TipoCampoInt,Chiave,ValoriNull,ValoreDefault,TabellaGlobale) " & _
                           "VALUES (?,?,?,?,?,?,?,?,?,?,?)", Riga("Codice"), Riga("Sequenza"), Riga("NomeCampoExt"), Riga("CampoExtDa"), Riga("CampoExtA"), _
                           Riga("Nome"), Riga("TipoCampoInt"), Riga("ChiaveDef"), Riga("ValoriNullDef"), Riga("ValoreDefault"), "T")
                End If
            ElseIf IsDBNull(Riga("Codice")) Then
                Esegui("DELETE FROM Tracciati_Righe WHERE Codice=? AND Sequenza=? AND NomeCampoExt=?", Riga("tempCodice"), prvSequenza, Riga("NomeCampoExtGlb"))
            Else
                Esegui("UPDATE Tracciati_Righe SET NomeCampoExt=?,CampoExtDa=?,CampoExtA=?,TipoCampoInt=?,ValoreDefault=? WHERE Codice=? AND Sequenza=? AND NomeCampoExt=?", _
                       Riga("NomeCampoExt"), Riga("CampoExtDa"), Riga("CampoExtA"), Riga("TipoCampoInt"), Riga("ValoreDefault"), _
                       Riga("tempCodice"), prvSequenza, Riga("NomeCampoExtGlb"))
            End If
            Riga("tempCodice") = Riga("Codice")
            Riga("NomeCampoExtGlb") = Riga("NomeCampoExt")
            Riga.AcceptChanges()
        Next
    End Function

    Private Sub Esegui(ByVal Sql As String, ByVal ParamArray Valori() As Object)
        Dim Cmd As New AppDb.AppDbCommand(prvConn.ProviderType)

        Cmd.Connection = prvConn
        For i As Integer = 0 To Valori.Length - 1
            Cmd.Parameters.Add(CType(Cmd.CreateParameter("@p" & i.ToString), AppDb.AppDbDataParameter))
            Cmd.Parameters(i).Value = Valori(i)
        Next
        Cmd.CommandText = Sql
        Cmd.ExecuteNonQuery()
    End Sub

End Class
