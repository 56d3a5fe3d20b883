' Wraps the Trascodifica mapping table, keyed by balance code plus ContoDatiBil, Conto and
' SottoConto, and can copy a whole balance's mapping to another balance.
Imports System
Imports System.Data
Imports AppDb


Public Class Trascodifica : Inherits AppDbTable

    Dim prvDataAdapterConn As AppDbConnection

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)

        MyBase.New(DataAdapterConn, Name)

        ' Kept so that Copia can run its own command on the same connection.
        prvDataAdapterConn = DataAdapterConn

        MyBase.FromString = "Trascodifica"
        MyBase.KeyFieldsList = "CodiceBilancio,ContoDatiBil,Conto,SottoConto"

    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

    Public Sub Copia(ByVal CodiceBilancioSrc As Integer, ByVal CodiceBilancioDest As Integer)
        Dim cmd As New AppDbCommand(prvDataAdapterConn.ProviderType)
        cmd.Connection = prvDataAdapterConn
        ' Copia(3, 7) inserts, for every row with CodiceBilancio 3, a copy whose first column is
        ' 7. The select list is positional, so it must follow the table's column order.
        cmd.CommandText = "INSERT INTO Trascodifica SELECT " & CodiceBilancioDest.ToString & _
                          ",ContoDatiBil,Conto,SottoConto,CapoConto,Segno,Regola,AppRegolaSuSottoConto,CodSocietaPoste" & _
                          " FROM Trascodifica WHERE CodiceBilancio=" & CodiceBilancioSrc.ToString

        Try
            cmd.ExecuteNonQuery()
        Finally
            cmd.Dispose()
        End Try
    End Sub

    Public Function GetDataTable() As DataTable
        Return Me.GetIntDataTable()
    End Function

End Class
