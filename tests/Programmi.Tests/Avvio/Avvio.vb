''' <summary>
''' Starts a program as mono does, for one scenario of Programmi.Tests: the program's folder (where
''' this host, the test assembly and its xunit libraries are copied) is the base of an application
''' domain in which the scenario is made ready first and the program's entry point (its StartUp
''' module's main) then runs, so that the program is the entry assembly and its folder the start-up
''' path. Arguments: program file, scenario type, scenario method. Prints ESITO OK and returns 0
''' when the scenario reaches its end; returns 1 with the failure on the error output otherwise.
''' </summary>
Module Avvio

    Function Main(ByVal Args() As String) As Integer
        Dim Impostazioni As New System.AppDomainSetup
        Impostazioni.ApplicationBase = System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(Args(0)))
        Dim Dominio As System.AppDomain = System.AppDomain.CreateDomain("Programma", Nothing, Impostazioni)
        Dominio.SetData("Scenario", Args(1) & " " & Args(2))
        Dominio.DoCallBack(AddressOf Prepara)
        Dominio.ExecuteAssembly(System.IO.Path.GetFullPath(Args(0)))
        Dim Errore As Object = Dominio.GetData("Errore")
        If Errore Is Nothing AndAlso CStr(Dominio.GetData("Esito")) = "OK" Then
            System.Console.WriteLine("ESITO OK")
            Return 0
        End If
        System.Console.Error.WriteLine(IIf(Errore Is Nothing, "Lo scenario non è arrivato alla fine.", Errore))
        Return 1
    End Function

    ''' <summary>
    ''' In the program's domain: the scenario's method makes it ready (settings, the steps it takes
    ''' once the program's windows show).
    ''' </summary>
    Private Sub Prepara()
        Dim Scenario() As String = CStr(System.AppDomain.CurrentDomain.GetData("Scenario")).Split(" "c)
        Dim Tipo As System.Type = System.Reflection.Assembly.Load("Programmi.Tests").GetType(Scenario(0), True)
        Tipo.GetMethod(Scenario(1)).Invoke(Nothing, Nothing)
    End Sub

End Module
