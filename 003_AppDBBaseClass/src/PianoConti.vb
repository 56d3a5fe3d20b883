' Loads the distinct account codes and descriptions of one definition from DatiBilancio. It uses a
' select command built in the constructor and fills the in-memory table straight from that
' adapter.
Imports AppDb

Public Class PianoConti
    Inherits AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, _
                    ByVal CodicePianoConti As Integer)
        MyBase.New(DataAdapterConn, Name)

        ' The command's single parameter carries CodicePianoConti to the positional placeholder in
        ' HAVING, which keeps only the groups of that definition.
        Dim cmd As New AppDbCommand(DataAdapterConn.ProviderType)
        cmd.Connection = DataAdapterConn
        cmd.Parameters.Add(New AppDbDataParameter(DataAdapterConn.ProviderType))
        cmd.Parameters(0).ParameterName = "@param0"
        cmd.Parameters(0).Value = CodicePianoConti

        cmd.CommandText = "SELECT CodDefinizione,CodConto,Descrizione FROM " & _
                          "DatiBilancio GROUP BY CodDefinizione,CodConto,Descrizione " & _
                          "HAVING CodDefinizione=?"

        Me.GetIntDataAdapter.SelectCommand = cmd

        Me.FieldsNameList = "CodDefinizione,CodConto,Descrizione"
        MyBase.FromString = "DatiBilancio"

    End Sub


    Protected Property FieldsName()
        Get
        End Get
        Set(ByVal Value)
        End Set
    End Property

    Public ReadOnly Property FromString()
        Get
            Return "DatiBilancio"
        End Get
    End Property

    ''' <summary>
    ''' Fills the internal table with the command set in the constructor, not with FieldsNameList or
    ''' FromString.
    ''' </summary>
    Public Overrides Function GetTable()
        Me.GetIntDataAdapter.Fill(Me.GetIntDataTable)
    End Function

End Class
