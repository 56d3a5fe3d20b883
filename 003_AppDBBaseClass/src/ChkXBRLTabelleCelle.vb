' Table wrapper whose constructor replaces the data adapter's select with a fixed query on
' XBRLTabelleCelle, filtered on the CodInterno passed in, so loads read NotaID and CodTassonomia
' for that code.
Imports AppDb
Public Class ChkXBRLTabelleCelle
    Inherits AppDbTable


    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal CodInterno As String)
        MyBase.New(DataAdapterConn, Name)

        Dim mySqlCmd As New AppDbCommand(DataAdapterConn.ProviderType)
        mySqlCmd.Connection = DataAdapterConn
        With mySqlCmd
            .Parameters.Add(New AppDbDataParameter(DataAdapterConn.ProviderType))
            .Parameters.Item(0).ParameterName = "@param0"
            .Parameters.Item(0).Value = CodInterno
            ' TOP 1 with descending CodTassonomia keeps only the row with the highest
            ' CodTassonomia for the code; for matches with 3 and 5, only the row with 5 is read.
            .CommandText = "SELECT TOP 1 NotaID,CodTassonomia FROM XBRLTabelleCelle WHERE (CodInterno = ?) ORDER BY CodTassonomia DESC"
        End With
        GetIntDataAdapter.SelectCommand = mySqlCmd

    End Sub
End Class
