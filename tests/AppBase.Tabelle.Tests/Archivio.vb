''' <summary>
''' The program as the tests start it: its folder (with the program file NotaUE.NET.exe, whose
''' version AppEnv reads, and Logo.ico) as the current directory, the Connessione settings of
''' Bilancio.NET pointing at the SQL Server stand-in, the global database TabelleTests made by the
''' sections of ScriptMSSQL.Sql that Creazione Archivi Base runs, and the databases Merger961 and
''' Merger962 of the companies 961 and 962 made by the sections the Aziende screen runs. The company
''' 961 has the balance 1 (period December 2023, structure 5) with a few accounts. The settings
''' found before are put back at the end.
''' </summary>
Public Class Archivio
    Inherits ProgrammaInProva

    Public Const Catalogo As String = "TabelleTests"
    Public Const Azienda As String = "Merger961"
    Public Const SecondaAzienda As String = "Merger962"
    Public Shared Shadows ReadOnly Cartella As String = Path.Combine(Path.GetTempPath, "AppBase.Tabelle.Tests")

    Public Sub New()
        MyBase.New(Cartella, Catalogo, "Connessione", "Settings", "Utente")
        File.Copy(Path.Combine(Origine, "Logo.ico"), Path.Combine(Cartella, "Logo.ico"), True)
        Crea(New String() {"Drop DB Azienda", "Crea DB Azienda", "Crea Tabelle", "Record Rettifiche", "Crea Tabelle Archivi Base", "Record Archivi Base"}, Catalogo)
        Crea(New String() {"Drop DB Azienda", "Crea DB Azienda", "Crea Tabelle", "Record Rettifiche"}, Azienda, SecondaAzienda)
        Esegui(Catalogo, "INSERT INTO Aziende (Codice, CodAzienda, RagioneSociale, TabellaGlobale) VALUES (961, '961', 'Tabelle S.p.A.', 'F')", _
             "INSERT INTO Aziende (Codice, CodAzienda, RagioneSociale, TabellaGlobale) VALUES (962, '962', 'Controllata S.r.l.', 'F')", _
             "INSERT INTO Periodi (Codice, TipoPeriodo, Mese, Esercizio, DataFine) VALUES (601, 0, 12, 2023, '2023-12-31')")
        Esegui(Azienda, "INSERT INTO BilanciTeste (Codice, DescBilancio, CodStruttura, CodTradDef, Tipo, Periodo, CodPrimaDivisa, ArrotondaPD, DecimaliContoPD, DecimaliSottocontoPD, DecimaliPerc, Predefinito, Origine, Ambito, PerConsolidare) " & _
                      "VALUES (1, 'Bilancio 2023', 5, 1, 1, 601, 'EUR', 1, 2, 2, 2, 'T', 0, 0, 'F')", _
             "INSERT INTO BilanciRighe (BilancioID, Conto, Sottoconto, NaturaConto, TipoConto, Importo, ImportoSD, Percentuale) VALUES (1, '100', '000', 'A', 'A', 1000, 1000, 80)", _
             "INSERT INTO BilanciRighe (BilancioID, Conto, Sottoconto, NaturaConto, TipoConto, Importo, ImportoSD, Percentuale) VALUES (1, '200', '000', 'A', 'A', 250.5, 250.5, 20)")
    End Sub

    ''' <summary>
    ''' A session as Bilancio.NET starts it (AppEnv, the login window with the administrator), on
    ''' the company 961 as the main window opens it when the company is chosen.
    ''' </summary>
    Public Shared Function Accedi() As AppEnv
        Dim Licenza As New AppCore.AppCore
        Dim Env As New AppEnv(EnvCodApp.APP_BILANCIO, Cartella)
        Env.NumeroDBGestiti = Licenza.GetNumeroDBGestiti
        Env.FonteDatiEsterna = Licenza.GetFonteDatiEsterna
        Dim Accesso As New AppBase.Login
        Accesso.AppEnv = Env
        Accesso.Show()
        Accesso.Controls.Find("TextEdit1", True)(0).Text = "admin"
        Accesso.Controls.Find("TextEdit2", True)(0).Text = "admin"
        Accesso.AcceptButton.PerformClick()
        Application.DoEvents()
        Assert.False(Accesso.AppClose)
        ' What the main window sets up when it loads: the configuration, the table manager, the
        ' periods (December 2023 and the year before) and the chosen company.
        Env.GetAppConfig()
        Env.EnvTabManager.InitializeTabManager()
        Env.EnvPeriodi.SetPeriodo(EnvPeriodo.PeriodoA, 12, 2023)
        Env.EnvPeriodi.SetPeriodo(EnvPeriodo.PeriodoB, 12, 2022)
        Env.EnvAziende.SetAzienda(961, "Tabelle S.p.A.")
        Env.EnvAziende.CodAzienda = "961"
        Env.EnvConnLocal.EnvConnOpen(Azienda)
        Return Env
    End Function
End Class

<CollectionDefinition("Archivio")>
Public Class ArchivioCollection
    Implements ICollectionFixture(Of Archivio)
End Class
