''' <summary>
''' Checks name lookups on an MSSQL command's parameters: IndexOf gives the position in add order,
''' or -1 for an unknown name, and RemoveAt by name shifts later parameters down one place.
''' </summary>
Public Class ParameterCollectionTests

    <Fact>
    Public Sub IndexOfFindsParametersInAddOrderAndRemoveAtDropsTheFirstMatch()
        Dim Cmd As New AppDbCommand(ProviderSupported.MSSQL)
        Cmd.Parameters.Add(CType(Cmd.CreateParameter("@a"), AppDbDataParameter))
        Cmd.Parameters.Add(CType(Cmd.CreateParameter("@b"), AppDbDataParameter))
        Assert.Equal(1, Cmd.Parameters.IndexOf("@b"))
        Assert.Equal(-1, Cmd.Parameters.IndexOf("@c"))
        Cmd.Parameters.RemoveAt("@a")
        Assert.Equal(1, Cmd.Parameters.Count)
        Assert.Equal("@b", Cmd.Parameters(0).ParameterName)
    End Sub
End Class
