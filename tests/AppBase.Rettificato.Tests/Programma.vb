''' <summary>
''' The program as the tests start it: its folder as the current directory, the Connessione settings of Bilancio.NET pointing at
''' the SQL Server stand-in, the global database and two company databases made by the program's own
''' script. The settings found before are put back at the end.
''' </summary>
Public Class Programma
    Inherits ProgrammaInProva

    Public Const Catalogo As String = "RettificatoTests"
    Public Const Azienda As Integer = 781
    Public Const AltraAzienda As Integer = 782

    Public Sub New()
        MyBase.New(Path.Combine(Path.GetTempPath, "AppBase.Rettificato.Tests"), Catalogo, "Connessione", "Settings")
        ' The program's folder holds the export template that the Excel export reads.
        Directory.CreateDirectory(Path.Combine(Cartella, "Strutture Base"))
        File.Copy(Path.Combine(Origine, "Strutture Base", "ExcExp02.xls"), Path.Combine(Cartella, "Strutture Base", "ExcExp02.xls"), True)
        Crea(New String() {"Drop DB Azienda", "Crea DB Azienda", "Crea Tabelle", "Record Rettifiche"}, Catalogo, Database(Azienda), Database(AltraAzienda))
        Crea(New String() {"Crea Tabelle Archivi Base", "Record Archivi Base"}, Catalogo)

        Esegui(Catalogo, "INSERT INTO Aziende (Codice, CodAzienda, RagioneSociale, TabellaGlobale) VALUES (781, 'A781', 'Alfa Spa', 'T')",
                         "INSERT INTO Aziende (Codice, CodAzienda, RagioneSociale, TabellaGlobale) VALUES (782, 'A782', 'Beta Srl', 'T')",
                         "INSERT INTO Divise (Codice, Descrizione, NumeroDecimali, TabellaGlobale) VALUES ('USD', 'Dollaro', 2, 'T')",
                         "INSERT INTO Periodi (Codice, TipoPeriodo, Mese, Esercizio, DataFine) VALUES (1, 0, 12, 2023, '2023-12-31')")
    End Sub

    Public Shared Function Database(ByVal Codice As Integer) As String
        Return "Merger" & Codice.ToString.PadLeft(3, "0"c)
    End Function

    ''' <summary>
    ''' A session as the program holds it once a company and a period are chosen: AppEnv for
    ''' Bilancio.NET with the global connection and the company's database open.
    ''' </summary>
    Public Function NuovoAppEnv(ByVal Codice As Integer) As AppEnv
        Dim Env As New AppEnv(EnvCodApp.APP_BILANCIO)
        Env.EnvConnGlobal.EnvConnOpen()
        Env.EnvConnLocal.EnvConnOpen(Database(Codice))
        Env.EnvAziende.SetAzienda(Codice, "Alfa Spa")
        Env.EnvPeriodi.SetPeriodo(0, 1)
        Env.GetAppConfig()
        Env.EnvTabManager.InitializeTabManager()
        Env.Path = Cartella
        Return Env
    End Function
End Class

<CollectionDefinition("Programma")>
Public Class ProgrammaCollection
    Implements ICollectionFixture(Of Programma)
End Class
