''' <summary>
''' Runs one scenario of AppBase.Tests in a process of its own, whose program folder
''' (Application.StartupPath) is the tests' folder: the screens read files beside the program there,
''' as ScriptMSSQL.Sql. Arguments: test assembly, type, shared method, current directory. Exit code
''' 0 when the scenario ends, 1 with the failure on the error output otherwise.
''' </summary>
Module Ospite

    Function Main(ByVal Args() As String) As Integer
        System.Environment.CurrentDirectory = Args(3)
        Try
            Dim Tipo As System.Type = System.Reflection.Assembly.LoadFrom(Args(0)).GetType(Args(1), True)
            Tipo.GetMethod(Args(2)).Invoke(Nothing, Nothing)
            Return 0
        Catch ex As System.Reflection.TargetInvocationException
            System.Console.Error.WriteLine(ex.InnerException.ToString)
            Return 1
        End Try
    End Function

End Module
