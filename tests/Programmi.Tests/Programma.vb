''' <summary>
''' The two programs as a user starts them, on the SQL Server stand-in (at the port SQLSERVER_PORT
''' names): each program's build folder copied to a folder of its own (Documenti and the log are
''' written there), the global database ProgrammiTests made by the sections of the program's
''' ScriptMSSQL.Sql that Creazione Archivi Base runs, with the fund 971 and its database Merger971,
''' a statement structure and the fund's default statement parameters on it.
''' Esegui runs a scenario with Avvio in a process of its own, whose home folder (where mono keeps
''' the programs' settings) is the scenario's own, empty at its start.
''' </summary>
Public Class Programma
    Implements IDisposable

    Public Const Catalogo As String = "ProgrammiTests"
    Public Const Fondo As String = "Merger971"
    Public Shared ReadOnly Server As String = "127.0.0.1" & IIf(Environ("SQLSERVER_PORT") = "", "", "," & Environ("SQLSERVER_PORT"))
    Private Shared ReadOnly Radice As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(Programma).Assembly.Location), "../../../.."))
    Private Shared ReadOnly Cartella As String = Path.Combine(Path.GetTempPath, "Programmi.Tests")
    Private ReadOnly Script As String

    Public Sub New()
        If Directory.Exists(Cartella) Then Directory.Delete(Cartella, True)
        Copia("010_BilancioNET", "Bilancio")
        Copia("011_RendicontoNET", "Rendiconto")
        Script = Path.Combine(Path.Combine(Cartella, "Bilancio"), "ScriptMSSQL.Sql")

        Elimina()
        Dim Conn As AppDbConnection = Apri("")
        Dim Esecutore As New ScriptSQL(Cartella)
        Esecutore.ParamSQL(0, 1) = Catalogo
        For Each Sezione As String In New String() {"Crea DB Azienda", "Crea Tabelle", "Record Rettifiche", "Crea Tabelle Archivi Base", "Record Archivi Base"}
            Esecutore.ExecuteScriptSQL(Conn, Script, Sezione)
        Next
        Esecutore.ParamSQL(0, 1) = Fondo
        For Each Sezione As String In New String() {"Crea DB Azienda", "Crea Tabelle", "Record Rettifiche"}
            Esecutore.ExecuteScriptSQL(Conn, Script, Sezione)
        Next
        Conn.Close()
        Dati(Catalogo, "INSERT INTO Aziende (Codice, CodAzienda, RagioneSociale) VALUES (971, '971', 'Fondo Prova')", _
             "INSERT INTO Periodi (Codice, TipoPeriodo, Mese, Esercizio, DataFine) VALUES (501, 0, 12, 2023, '2023-12-31')", _
             "UPDATE UtentiConfigurazioni SET AziendaID = 971, PeriodoA = 501, MeseA = 12, EsercizioA = 2023 WHERE CodApp = 3 AND UserID = 1", _
             "INSERT INTO StruttureTeste (Codice, CodStruttura, DescStruttura, TipoCE, CodTradDef, StruttCompatibile, TabellaGlobale, EntitaLocale, TipoStruttura) VALUES (1, 'REND', 'Rendiconto fondi', 0, 1, 0, 'T', 'T', 0)", _
             "INSERT INTO StruttureRighe (Codice, Conto, Sottoconto, NaturaConto, TipoConto, Parametro, Escludi, Rettifiche, Somma, CodStile, Decimali, DecimaliSD, VediInConsolid) VALUES (1, '10', '000', 'P', 'C', 0, 'F', 'T', 'T', 0, 2, 2, 'F')", _
             "INSERT INTO StruttureRighe (Codice, Conto, Sottoconto, NaturaConto, TipoConto, Parametro, Escludi, Rettifiche, Somma, CodStile, Decimali, DecimaliSD, VediInConsolid) VALUES (1, '10', '001', 'P', 'S', 0, 'F', 'T', 'T', 0, 2, 2, 'F')", _
             "INSERT INTO StruttureRigheTrad (Codice, Conto, SottoConto, CodTraduzione, Descrizione) VALUES (1, '10', '000', 1, 'Quote')", _
             "INSERT INTO StruttureRigheTrad (Codice, Conto, SottoConto, CodTraduzione, Descrizione) VALUES (1, '10', '001', 1, 'Quote emesse')", _
             "INSERT INTO ParametriBilancio (Codice, AziendaID, Descrizione, StrutturaBilancio, PrimaDivisa, ArrotondaPD, DecimaliContoPD, DecimaliSottocontoPD, SecondaDivisa, ArrotondaSD, DecimaliContoSD, DecimaliSottocontoSD, Intercompany, SommaIntercompany, TabellaGlobale) " & _
             "VALUES (1, 971, 'Rendiconto annuale', 1, 'EUR', 1, 2, 2, 'EUR', 1, 2, 2, 'F', 'F', 'T')", _
             "INSERT INTO Aziende_ParametriBilancio (AziendaID, ParametroID, Predefinito) VALUES (971, 1, 'T')")
    End Sub

    ''' <summary>
    ''' A file in the folder of the program Nome.
    ''' </summary>
    Public Shared Function Percorso(ByVal Nome As String, ByVal NomeFile As String) As String
        Return Path.Combine(Path.Combine(Cartella, Nome), NomeFile)
    End Function

    ''' <summary>
    ''' The program's build folder with the host Avvio, this assembly and its xunit libraries beside it.
    ''' </summary>
    Private Shared Sub Copia(ByVal Parte As String, ByVal Nome As String)
        Dim Origine As String = Path.Combine(Radice, Parte & "/src/bin/Debug")
        Dim Destinazione As String = Path.Combine(Cartella, Nome)
        ' The folders too, with those that hold no file (Documenti, Strutture Base\Nota).
        For Each Sottocartella As String In Directory.GetDirectories(Origine, "*", SearchOption.AllDirectories)
            Directory.CreateDirectory(Path.Combine(Destinazione, Sottocartella.Substring(Origine.Length + 1)))
        Next
        For Each Sorgente As String In Directory.GetFiles(Origine, "*", SearchOption.AllDirectories)
            Dim Copia As String = Path.Combine(Destinazione, Sorgente.Substring(Origine.Length + 1))
            Directory.CreateDirectory(Path.GetDirectoryName(Copia))
            File.Copy(Sorgente, Copia, True)
        Next
        Dim Test As String = Path.GetDirectoryName(GetType(Programma).Assembly.Location)
        For Each Libreria As String In New String() {"Programmi.Tests.Avvio.exe", "Programmi.Tests.dll", "xunit.assert.dll", "xunit.core.dll", "xunit.abstractions.dll"}
            File.Copy(Path.Combine(Test, Libreria), Path.Combine(Destinazione, Libreria), True)
        Next
    End Sub

    ''' <summary>
    ''' Starts the program (Bilancio: NotaUE.NET.exe, Rendiconto: Rendiconto.NET.exe) from its folder
    ''' for the scenario Metodo of Tipo, with the environment its start script gives it (MONO_IOMAP, the
    ''' Italian locale); fails with what it wrote when the scenario does not reach its end.
    ''' </summary>
    Public Shared Sub Esegui(ByVal Nome As String, ByVal Programma As String, ByVal Tipo As Type, ByVal Metodo As String)
        Dim Base As String = Path.Combine(Cartella, Nome)
        Dim Avvio As New Diagnostics.ProcessStartInfo("mono", "Programmi.Tests.Avvio.exe " & Programma & " " & Tipo.FullName & " " & Metodo)
        Avvio.WorkingDirectory = Base
        Avvio.UseShellExecute = False
        Avvio.RedirectStandardOutput = True
        Avvio.RedirectStandardError = True
        Dim Casa As String = Path.Combine(Cartella, "home-" & Metodo)
        If Directory.Exists(Casa) Then Directory.Delete(Casa, True)
        Directory.CreateDirectory(Casa)
        Avvio.EnvironmentVariables("HOME") = Casa
        Avvio.EnvironmentVariables("MONO_IOMAP") = "all"
        Avvio.EnvironmentVariables("LC_ALL") = "it_IT.UTF-8"
        Avvio.EnvironmentVariables("PROGRAMMI_SERVER") = Server
        Dim Processo As Diagnostics.Process = Diagnostics.Process.Start(Avvio)
        Dim Errori As Threading.Tasks.Task(Of String) = Processo.StandardError.ReadToEndAsync
        Dim Uscita As String = Processo.StandardOutput.ReadToEnd
        If Not Processo.WaitForExit(240000) Then Processo.Kill()
        Assert.True(Processo.ExitCode = 0 AndAlso Uscita.Contains("ESITO OK"), Uscita & Errori.Result)
    End Sub

    ''' <summary>
    ''' The connection settings that the Configurazione screen writes for the program (a first
    ''' run has none), pointing at this run's global database.
    ''' </summary>
    Public Shared Sub Impostazioni(ByVal Applicazione As String)
        SaveSetting(Applicazione, "Connessione", "Provider", "1")
        SaveSetting(Applicazione, "Connessione", "Data Source", Environ("PROGRAMMI_SERVER"))
        SaveSetting(Applicazione, "Connessione", "User ID", "sa")
        SaveSetting(Applicazione, "Connessione", "Password", "sa")
        SaveSetting(Applicazione, "Connessione", "Initial Catalog", Catalogo)
    End Sub

    ''' <summary>
    ''' Runs the statements on the database Db.
    ''' </summary>
    Public Shared Sub Dati(ByVal Db As String, ByVal ParamArray Sql() As String)
        Dim Conn As AppDbConnection = Apri(Db)
        Dim Cmd As New AppDbCommand(Conn.ProviderType)
        Cmd.Connection = Conn
        For Each Testo As String In Sql
            Cmd.CommandText = Testo
            Cmd.ExecuteNonQuery()
        Next
        Conn.Close()
    End Sub

    Private Shared Function Apri(ByVal Db As String) As AppDbConnection
        Dim Conn As New AppDbConnection(ProviderSupported.MSSQL)
        Conn.ConnectionString = "Data Source=" & Server & ";User ID=sa;Password=sa;Pooling=false" & IIf(Db = "", "", ";Initial Catalog=" & Db)
        Conn.Open()
        Return Conn
    End Function

    Private Sub Elimina()
        For Each Db As String In New String() {Catalogo, Fondo}
            Dati("", "DROP DATABASE IF EXISTS [" & Db & "]")
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Elimina()
    End Sub
End Class

<CollectionDefinition("Programma")>
Public Class ProgrammaCollection
    Implements ICollectionFixture(Of Programma)
End Class
