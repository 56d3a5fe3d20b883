''' <summary>
''' Rendiconto.NET's statements changed on their own screen, behind the licence check.
''' </summary>
<Collection("Programma")>
Public Class ModificaRendicontoTests

    Public Sub New(ByVal Prg As Programma)
    End Sub

    ''' <summary>
    ''' Rendiconto Fondo › Modifica on a statement (whose description editor has no button) edits
    ''' its description, and Conferma saves it.
    ''' </summary>
    <Fact>
    Public Sub Rendiconto_ModificaDellaDescrizione()
        Try
            Programma.Esegui("Rendiconto", "Rendiconto.NET.exe", GetType(ModificaRendicontoTests), "Modifica")
        Finally
            ' Empties BilanciTeste after the run, which removes the statement the scenario
            ' created.
            Programma.Dati(Programma.Fondo, "DELETE FROM BilanciTeste")
        End Try
    End Sub

    Public Shared Sub Modifica()
        Programma.Impostazioni("Rendiconto.NET")
        Guida.AccediComeAdmin("LoginRend")
        Guida.Quando("AppMainRend", Sub(Principale As Object)
                                        ' Creates the default statement, so no message asks for
                                        ' one, and returns its window.
                                        Dim Gestione As Object = Guida.NuovoPredefinito(Principale, Principale._AppMenu.GetBarItem("Rendiconto_Societa"))
                                        Guida.Premi(Gestione, "btnModifica")
                                        ' Focus moves to the description editor before its value
                                        ' is set, as a user's typing would.
                                        Gestione.ActiveControl = Gestione.ButtonEditDesc
                                        Gestione.ButtonEditDesc.EditValue = "Rendiconto rivisto"
                                        Guida.Premi(Gestione, "Conferma")
                                        ' An empty Guida.Messaggi means the save raised no message
                                        ' box.
                                        Assert.Empty(Guida.Messaggi)

                                        ' The check reads through the program's own session
                                        ' connection.
                                        Dim Cmd As New AppDbCommand(Guida.Sessione.EnvConnLocal.Conn.ProviderType)
                                        Cmd.Connection = Guida.Sessione.EnvConnLocal.Conn
                                        Cmd.CommandText = "SELECT DescBilancio FROM BilanciTeste"
                                        ' ExecuteScalar returns the first row's DescBilancio, so
                                        ' the check relies on the statement made here being the
                                        ' only one in the table.
                                        Assert.Equal("Rendiconto rivisto", Cmd.ExecuteScalar)
                                        ' Closing the main window ends the last step, so Guida
                                        ' records Esito "OK".
                                        Principale.Close()
                                    End Sub)
    End Sub

End Class
