''' <summary>
''' 010_BilancioNET/start as a user runs it the first time (no settings), with SQLSERVER_PORT naming
''' the port of the stand-in it starts (a stand-in of its own, on free ports and its own data folder).
''' </summary>
Public Class ScriptAvvioTests

    ''' <summary>
    ''' The global database is created on the stand-in of SQLSERVER_PORT before the program opens.
    ''' </summary>
    <Fact>
    Public Sub Bilancio_PrimoAvvioCreaIlDatabaseSullaPortaDelloStandIn()
        ' The test assembly's folder four levels up, the same root Programma uses, from which the
        ' start script and dbctl are reached.
        Dim Radice As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(ScriptAvvioTests).Assembly.Location), "../../../.."))
        Dim Cartella As String = Path.Combine(Path.GetTempPath, "ScriptAvvio-" & Guid.NewGuid.ToString("N"))
        ' HOME points at an empty folder of this run, so the script finds no saved settings and
        ' goes through a first start.
        Directory.CreateDirectory(Path.Combine(Cartella, "home"))
        Dim Avvio As New Diagnostics.ProcessStartInfo("bash", """" & Path.Combine(Radice, "010_BilancioNET/start") & """")
        Avvio.UseShellExecute = False
        Avvio.RedirectStandardOutput = True
        Avvio.EnvironmentVariables("HOME") = Path.Combine(Cartella, "home")
        Avvio.EnvironmentVariables("SQLSERVER_PORT") = PortaLibera().ToString
        Avvio.EnvironmentVariables("MARIADB_PORT") = PortaLibera().ToString
        Avvio.EnvironmentVariables("SQLSERVER_STANDIN_DIR") = Path.Combine(Cartella, "standin")
        Avvio.EnvironmentVariables("CATALOG") = "ScriptAvvio"
        Dim Processo As Diagnostics.Process = Diagnostics.Process.Start(Avvio)
        Try
            Dim Riga As Threading.Tasks.Task(Of String) = Processo.StandardOutput.ReadLineAsync
            ' Lines are read one at a time, each with a 180-second wait; the loop ends on a
            ' timeout, at the end of the output, or at the line that begins "Database
            ' ScriptAvvio".
            Do While Riga.Wait(180000) AndAlso Riga.Result IsNot Nothing AndAlso Not Riga.Result.StartsWith("Database ScriptAvvio")
                Riga = Processo.StandardOutput.ReadLineAsync
            Loop
            If Not Processo.HasExited Then Processo.Kill()

            Dim Conn As New AppDbConnection(ProviderSupported.MSSQL)
            Conn.ConnectionString = "Data Source=127.0.0.1," & Avvio.EnvironmentVariables("SQLSERVER_PORT") & ";User ID=sa;Password=sa;Pooling=false;Initial Catalog=ScriptAvvio"
            Conn.Open()
            Dim Cmd As New AppDbCommand(Conn.ProviderType)
            Cmd.Connection = Conn
            Cmd.CommandText = "SELECT UserName FROM Utenti WHERE UserID = 1"
            Assert.Equal("admin", Cmd.ExecuteScalar())
            Conn.Close()
        Finally
            Dim Ferma As New Diagnostics.ProcessStartInfo(Path.Combine(Radice, "stubs/SqlServer/dbctl"), "stop")
            Ferma.UseShellExecute = False
            For Each Nome As String In New String() {"SQLSERVER_PORT", "MARIADB_PORT", "SQLSERVER_STANDIN_DIR"}
                Ferma.EnvironmentVariables(Nome) = Avvio.EnvironmentVariables(Nome)
            Next
            Diagnostics.Process.Start(Ferma).WaitForExit()
            Directory.Delete(Cartella, True)
        End Try
    End Sub

    Private Shared Function PortaLibera() As Integer
        ' Port 0 lets the system pick a free port, which is read and then released.
        Dim Ascolto As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        Ascolto.Start()
        PortaLibera = DirectCast(Ascolto.LocalEndpoint, Net.IPEndPoint).Port
        Ascolto.Stop()
    End Function

End Class
