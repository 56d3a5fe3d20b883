' Checks whether adjustment headers exist for one balance. The constructor puts its own select
' command on the adapter, and that command returns at most one BilancioID from RettificheTeste. A
' read therefore yields a row only when such a header exists.
Option Explicit On 

Imports System.Data.OleDb
Imports System.Data.Odbc
Imports AppDb

Public Class ChkRettifiche
    Inherits AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal BilancioID As Integer)
        MyBase.New(DataAdapterConn, Name)

        Dim NewCommand As New AppDbCommand(DataAdapterConn.ProviderType)
        NewCommand.Connection = DataAdapterConn
        NewCommand.Parameters.Add(New AppDbDataParameter(DataAdapterConn.ProviderType))
        NewCommand.Parameters(0).ParameterName = "@param0"
        NewCommand.Parameters(0).Value = BilancioID

        ' The ? is bound by position to the single parameter, whatever name that parameter has.
        NewCommand.CommandText = "SELECT TOP 1 BilancioID FROM RettificheTeste WHERE (BilancioID = ?)"
        MyBase.GetIntDataAdapter.SelectCommand = NewCommand

    End Sub


End Class
