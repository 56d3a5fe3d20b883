Namespace AppBase
    ''' <summary>
    ''' Chart of the accounts found in the imported data of one balance (one row per CodConto)
    ''' with the number of transcoding rows that use each account (NumTrascodifiche), kept in
    ''' step by DETrascodifica as mappings are added and deleted.
    ''' </summary>
    Public Class DEPianoConti
        Inherits AppDb.AppDbTable

        Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal CodiceBilancio As Integer)
            MyBase.New(DataAdapterConn, Name)
            MyBase.FromString = "(SELECT DB.CodConto AS CodConto,MAX(DB.Descrizione) AS Descrizione,SUM(DB.Importo) AS Importo," & _
                "(SELECT COUNT(*) FROM Trascodifica T WHERE T.CodiceBilancio=? AND T.CapoConto='F' AND T.ContoDatiBil=DB.CodConto) AS NumTrascodifiche " & _
                "FROM DatiBilancio DB INNER JOIN BilanciDatiBilancio BDB ON (DB.CodDefinizione=BDB.DatiBilancioID) " & _
                "WHERE BDB.BilancioID=? GROUP BY DB.CodConto) PC"
            MyBase.FieldsNameList = "CodConto,Descrizione,Importo,NumTrascodifiche"
            MyBase.KeyFieldsList = "CodConto"
            MyBase.OrderFieldsList = "CodConto"
            MyBase.Param(0) = CodiceBilancio
            MyBase.Param(1) = CodiceBilancio
        End Sub

        ''' <summary>Counts one more mapping of the account in the transcoding row.</summary>
        Public Sub AggiornaPianoConti(ByVal Row As DataRow)
            For Each Conto As DataRow In Righe(Row("ContoDatiBil") & "", False)
                Conto("NumTrascodifiche") = CInt(IIf(IsDBNull(Conto("NumTrascodifiche")), 0, Conto("NumTrascodifiche"))) + 1
                Conto.AcceptChanges()
            Next
        End Sub

        ''' <summary>
        ''' Counts one mapping less for the account of the deleted transcoding row; for a head
        ''' mapping (CapoConto) for all the accounts that start with it.
        ''' </summary>
        Public Sub CancellaPianoConti(ByVal Row As DataRow, ByVal CapoConto As Boolean)
            Dim Conto As String

            If Row.RowState = DataRowState.Deleted Then
                Conto = Row("ContoDatiBil", DataRowVersion.Original) & ""
            Else
                Conto = Row("ContoDatiBil") & ""
            End If
            For Each Riga As DataRow In Righe(Conto, CapoConto)
                If Not IsDBNull(Riga("NumTrascodifiche")) AndAlso CInt(Riga("NumTrascodifiche")) > 0 Then
                    Riga("NumTrascodifiche") = CInt(Riga("NumTrascodifiche")) - 1
                    Riga.AcceptChanges()
                End If
            Next
        End Sub

        Private Function Righe(ByVal Conto As String, ByVal CapoConto As Boolean) As DataRow()
            If CapoConto Then
                Return MyBase.GetIntDataTable.Select("CodConto LIKE '" & Conto.Replace("'", "''") & "%'")
            End If
            Return MyBase.GetIntDataTable.Select("CodConto = '" & Conto.Replace("'", "''") & "'")
        End Function

        Public Function GetDataTable() As DataTable
            Return MyBase.GetIntDataTable
        End Function

    End Class
End Namespace
