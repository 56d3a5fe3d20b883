''' <summary>
''' The transcoding of Rendiconto.NET's statements, started as its start script starts it, behind
''' the licence check.
''' </summary>
<Collection("Programma")>
Public Class TrascodificaTests

    Public Sub New(ByVal Prg As Programma)
    End Sub

    ''' <summary>
    ''' Rendiconto Fondo › Trascodifica of a new statement › Inserisci › Conferma with no Conto: the
    ''' mapping is refused with a message and the program goes on.
    ''' </summary>
    <Fact>
    Public Sub Rendiconto_TrascodificaSenzaConto()
        Try
            Programma.Esegui("Rendiconto", "Rendiconto.NET.exe", GetType(TrascodificaTests), "SenzaConto")
        Finally
            Programma.Dati(Programma.Fondo, "DELETE FROM Trascodifica", "DELETE FROM BilanciTraduzioni", "DELETE FROM BilanciRighe", "DELETE FROM BilanciTeste")
        End Try
    End Sub

    Public Shared Sub SenzaConto()
        Programma.Impostazioni("Rendiconto.NET")
        Guida.AccediComeAdmin("LoginRend")
        Guida.Quando("AppMainRend", Sub(Principale As Object)
                                        Dim Gestione As Object = Guida.NuovoPredefinito(Principale, Principale._AppMenu.GetBarItem("Rendiconto_Societa"))
                                        Guida.Premi(Gestione, "btnTrascodifica")
                                        Dim Trascodifica As Form = Principale.ActiveMdiChild
                                        Assert.Equal("TrascodificaRend", Trascodifica.GetType.Name)
                                        Guida.Premi(Trascodifica, "Inserisci")
                                        Guida.Premi(Trascodifica, "Conferma")
                                        Assert.Equal("Conto e sottoconto sono obbligatori.", Guida.Messaggi.Single)
                                        Guida.Premi(Trascodifica, "Annulla")
                                        Principale.Close()
                                    End Sub)
    End Sub

End Class
