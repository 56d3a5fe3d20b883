''' <summary>
''' Checks EnvConn against the test SQL Server. Settings saved by one EnvConn with SetParametersCnn
''' are read back by a new EnvConn, which builds the connection string and opens either the global
''' catalogue or a company database. The second test changes the stored password and the encryption
''' flag, and its Finally block writes back the plain values the other tests expect.
''' </summary>
<Collection("Programma")>
Public Class ConnessioneTests
    Private ReadOnly Prg As Programma

    Public Sub New(ByVal Prg As Programma)
        Me.Prg = Prg
    End Sub

    ''' <summary>
    ''' Stores the connection keys the way the Configurazione screen does and opens, from the
    ''' settings read back, the global database and a company's MergerNNN database.
    ''' </summary>
    <Fact>
    Public Sub ImpostazioniSalvateAprono_DatabaseGlobaleEAzienda()
        Dim Scritta As New EnvConn(EnvCodApp.APP_BILANCIO)
        Dim Parametri(,) As String = Scritta.EnvConnParameter
        ' Rows 1 to 4 of column 1 hold server, user, password and catalogue, as the expected
        ' connection string below shows.
        Parametri(0, 1) = "1"
        Parametri(1, 1) = Programma.Server
        Parametri(2, 1) = "sa"
        Parametri(3, 1) = "sa"
        Parametri(4, 1) = Programma.Catalogo
        Scritta.SetParametersCnn()

        Dim Globale As New EnvConn(EnvCodApp.APP_BILANCIO)
        ' An empty database name gives the string for the global catalogue.
        Assert.Equal("Data Source=" & Programma.Server & ";User ID=sa;Password=sa;Initial Catalog=" & Programma.Catalogo, Globale.GetConnectionString(""))
        Globale.EnvConnOpen()
        Assert.Equal(ConnectionState.Open, CType(Globale.EnvConnState, ConnectionState))
        Assert.Equal(ProviderSupported.MSSQL, Globale.Conn.ProviderType)
        Assert.NotEqual(AppEnv.DBState.NonInstallato, CType(Globale.EnvDBState, AppEnv.DBState))

        Dim Locale As New EnvConn(EnvCodApp.APP_BILANCIO)
        ' Opening with the company name switches the database. The table is then counted through
        ' the company database, which proves the CREATE ran there and not in the catalogue.
        Locale.EnvConnOpen(Programma.Azienda, False)
        Assert.Equal(ConnectionState.Open, CType(Locale.EnvConnState, ConnectionState))
        Dim Cmd As New AppDbCommand(Locale.Conn.ProviderType)
        Cmd.Connection = Locale.Conn
        Cmd.CommandText = "CREATE TABLE SoloAzienda (Codice int NOT NULL)"
        Cmd.ExecuteNonQuery()
        Assert.Equal(0, CInt(Programma.Valore(Programma.Azienda, "SELECT COUNT(*) FROM SoloAzienda")))
        Globale.Conn.Close()
        Locale.Conn.Close()
    End Sub

    ''' <summary>
    ''' With Settings/EncryptedPwd = 1 the password is stored encrypted and read back in clear, so
    ''' the connection still opens; a database that does not exist leaves the connection closed and
    ''' the database state NonInstallato.
    ''' </summary>
    <Fact>
    Public Sub PasswordCifrata_EDatabaseMancante()
        SaveSetting(Programma.Applicazione, "Settings", "EncryptedPwd", "1")
        ' EncryptPwd stores the password encrypted, and the EnvConn constructor reads it back in
        ' clear.
        SaveSetting(Programma.Applicazione, "Connessione", "Password", AppEnv.EncryptPwd("sa"))
        Try
            Dim Letta As New EnvConn(EnvCodApp.APP_BILANCIO)
            Assert.Equal("sa", Letta.EnvConnParameter(3, 1))
            Letta.EnvConnOpen()
            Assert.Equal(ConnectionState.Open, CType(Letta.EnvConnState, ConnectionState))
            Letta.Conn.Close()
            ' The encryption flag is still 1, so saving writes the password encrypted again, and a
            ' fresh read still gives "sa".
            Letta.SetParametersCnn()
            Assert.NotEqual("sa", GetSetting(Programma.Applicazione, "Connessione", "Password", ""))
            Assert.Equal("sa", New EnvConn(EnvCodApp.APP_BILANCIO).EnvConnParameter(3, 1))

            Dim Mancante As New EnvConn(EnvCodApp.APP_BILANCIO)
            ' The database Merger999 does not exist on the server.
            Mancante.EnvConnOpen("Merger999", False)
            Assert.Equal(ConnectionState.Closed, CType(Mancante.EnvConnState, ConnectionState))
            Assert.Equal(AppEnv.DBState.NonInstallato, CType(Mancante.EnvDBState, AppEnv.DBState))
        Finally
            ' Runs even when an assert fails, so later tests find the plain password again.
            SaveSetting(Programma.Applicazione, "Settings", "EncryptedPwd", "0")
            SaveSetting(Programma.Applicazione, "Connessione", "Password", "sa")
        End Try
    End Sub
End Class
