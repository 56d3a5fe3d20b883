' Loads, for one master code, the account and sub-account rows of CambioStoricoMasterRow that
' match a structure and translation in StruttureRigheTrad, with each row's translated description.
' The constructor builds its own parameterised select command instead of using FromString and then
' reads the table schema from it. GetDataTable exposes the loaded rows. Update writes back only
' the three key columns through a separate CambioStoricoMasterRow object, limited to inserts and
' deletes.
Imports AppDBBaseClass
Imports AppDb
Imports System.Data

Namespace AppBase
Public Class DECambioStoricoMasterRow
    Inherits AppDbTable


    Private wCambioStoricoMasterRow As CambioStoricoMasterRow

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal Codice As Integer, ByVal CodStruttura As Integer, ByVal CodTraduzione As Integer)

        MyBase.New(DataAdapterConn, Name)
        ' Rows are identified by master code, account and sub-account together.
        KeyFieldsList = "Codice,Conto,Sottoconto"

        Dim cmd As New AppDbCommand(DataAdapterConn.ProviderType)
        cmd.Connection = DataAdapterConn

        ' The parameters are added in the same order as the three ? markers in the WHERE clause:
        ' master code, then structure code, then translation code. Reordering these additions
        ' would bind the values to the wrong conditions.
        cmd.Parameters.Add(New AppDbDataParameter(DataAdapterConn.ProviderType))
        cmd.Parameters(0).ParameterName = "@param0"
        cmd.Parameters(0).Value = Codice

        cmd.Parameters.Add(New AppDbDataParameter(DataAdapterConn.ProviderType))
        cmd.Parameters(1).ParameterName = "@param1"
        cmd.Parameters(1).Value = CodStruttura

        cmd.Parameters.Add(New AppDbDataParameter(DataAdapterConn.ProviderType))
        cmd.Parameters(2).ParameterName = "@param2"
        cmd.Parameters(2).Value = CodTraduzione

        ' The join on account and sub-account supplies Descrizione, and rows whose translated
        ' sub-account is '000' are excluded from the result.
        cmd.CommandText = "SELECT DISTINCT CambioStoricoMasterRow.Codice, " & _
                                "CambioStoricoMasterRow.Conto, " & _
                                "CambioStoricoMasterRow.Sottoconto, " & _
                                "StruttureRigheTrad.Descrizione " & _
                          "FROM CambioStoricoMasterRow " & _
                                "INNER JOIN StruttureRigheTrad " & _
                                "ON CambioStoricoMasterRow.Conto = StruttureRigheTrad.Conto AND " & _
                                    "CambioStoricoMasterRow.Sottoconto = StruttureRigheTrad.SottoConto " & _
                          "WHERE (CambioStoricoMasterRow.Codice = ?) AND (StruttureRigheTrad.Codice = ?) AND (StruttureRigheTrad.CodTraduzione = ?) AND (StruttureRigheTrad.SottoConto <> '000')"

        ' The custom command takes the adapter's place as select command, and GetTableSchema is
        ' called only once that command is assigned.
        Me.GetIntDataAdapter().SelectCommand = cmd
        Me.GetTableSchema()

        wCambioStoricoMasterRow = New CambioStoricoMasterRow(DataAdapterConn, "CambioStoricoMasterRow")

    End Sub
#Region "  Data Member "


    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get

    End Property

#End Region

    Public Function GetDataTable() As DataTable

        Return Me.GetIntDataTable

    End Function


#Region "   Method Override    "
    Public Overrides Function Update() As Object
        wCambioStoricoMasterRow.ParameterType = AppDbTable.ParameterTypeAvaiable.INTERNAL
        ' Descrizione comes from the joined table and is left out of this list, so only Codice,
        ' Conto and Sottoconto reach CambioStoricoMasterRow.
        wCambioStoricoMasterRow.FieldsNameList = "Codice,Conto,Sottoconto"
        wCambioStoricoMasterRow.Update(Me.GetIntDataTable, True, AppDbTable.AvaiableOperationType.DB_INSERT Or AppDbTable.AvaiableOperationType.DB_DELETE)
    End Function
#End Region

End Class
End Namespace
