''' <summary>
''' The text each provider receives for a command written with ? markers.
''' </summary>
Public Class ProviderTranslationTests

    ''' <summary>
    ''' Exposes the text handed to the provider's own command.
    ''' </summary>
    Private Class SentCommand
        Inherits AppDbCommand

        Public Sub New(ByVal Provider As ProviderSupported)
            MyBase.New(Provider)
        End Sub

        Public ReadOnly Property SentText() As String
            Get
                Return getIntObj().CommandText
            End Get
        End Property
    End Class

    <Theory>
    <InlineData(ProviderSupported.MSSQL, "UPDATE T SET a=@a,b=@b WHERE id=@pk_id")>
    <InlineData(ProviderSupported.MSDE, "UPDATE T SET a=@a,b=@b WHERE id=@pk_id")>
    Public Sub MarkersBecomeTheParameterNamesInOrderForSqlServer(ByVal Provider As ProviderSupported, ByVal Sent As String)
        Dim Cmd As New SentCommand(Provider)
        Cmd.Parameters.Add(CType(Cmd.CreateParameter("@a"), AppDbDataParameter))
        Cmd.Parameters.Add(CType(Cmd.CreateParameter("@b"), AppDbDataParameter))
        Cmd.Parameters.Add(CType(Cmd.CreateParameter("@pk_id"), AppDbDataParameter))
        Cmd.CommandText = "UPDATE T SET a=?,b=? WHERE id=?"
        Assert.Equal(Sent, Cmd.SentText)
        ' CommandText keeps the text as written.
        Assert.Equal("UPDATE T SET a=?,b=? WHERE id=?", Cmd.CommandText)
    End Sub

    ''' <summary>
    ''' ODBC takes the ? markers as they are written, in a table's commands as in a command alone.
    ''' </summary>
    <Fact>
    Public Sub OdbcCommandsKeepTheMarkers()
        Dim T As AppDbTable = Table(ProviderSupported.ODBC, "Righe")
        T.WhereString = "ID=?"
        T.Param(0) = 3
        Assert.Equal("SELECT * FROM Righe WHERE ID=?", Build(T, AppDbTable.AvaiableOperationType.DB_SELECT).CommandText)
        Dim Cmd As New SentCommand(ProviderSupported.ODBC)
        Cmd.Parameters.Add(New AppDbDataParameter(ProviderSupported.ODBC))
        Cmd.CommandText = "DELETE FROM T WHERE id=?"
        Assert.Equal("DELETE FROM T WHERE id=?", Cmd.SentText)
    End Sub

    ''' <summary>
    ''' A parameter set by name takes the place of the old one in the text sent, and a removed one
    ''' leaves it.
    ''' </summary>
    <Fact>
    Public Sub ParametersSetByNameOrRemovedChangeTheTextSent()
        Dim Cmd As New SentCommand(ProviderSupported.MSSQL)
        Cmd.Parameters.Add(CType(Cmd.CreateParameter("@a"), AppDbDataParameter))
        Cmd.Parameters.Add(CType(Cmd.CreateParameter("@b"), AppDbDataParameter))
        Cmd.Parameters("@a") = CType(Cmd.CreateParameter("@c"), AppDbDataParameter)
        Cmd.CommandText = "SELECT ?,?"
        Assert.Equal("SELECT @c,@b", Cmd.SentText)
        Assert.Equal("@c", Cmd.Parameters(0).ParameterName)
        Cmd.Parameters.RemoveAt("@c")
        Cmd.CommandText = "SELECT ?"
        Assert.Equal("SELECT @b", Cmd.SentText)
    End Sub

End Class
