''' <summary>
''' The program as the tests start it: the Connessione settings of Bilancio.NET pointing at the SQL
''' Server stand-in, the global database and two company databases (Merger901, Merger902) made by
''' the program's own script, with one balance structure, the default balance parameters of the
''' first company, the working period and an import layout of balance data. The settings found
''' before are put back and the databases dropped at the end.
''' </summary>
Public Class Archivio
    Inherits ProgrammaInProva

    Public Const Catalogo As String = "BilancioSocietaTests"
    Public Const Azienda As Integer = 901
    Public Const AltraAzienda As Integer = 902
    Public Const Periodo As Integer = 1
    Public Const Tracciato As Integer = 901
    ''' <summary>The layout of the balance data of many companies, each row under the company's external code.</summary>
    Public Const TracciatoGruppo As Integer = 902

    Public ReadOnly Contenitore As Form

    Public Shared Function Db(ByVal CodAzienda As Integer) As String
        Return "Merger" & CodAzienda.ToString.PadLeft(3, "0"c)
    End Function

    Public Sub New()
        MyBase.New(Path.Combine(Path.GetTempPath, "AppBase.Bilancio.Tests"), Catalogo, "Connessione", "Settings")
        ' The program runs on Italian machines: under Mono the numbers are read with the culture
        ' that Application.CurrentCulture gives (the screens' language), so the threads' culture is
        ' the same.
        Globalization.CultureInfo.DefaultThreadCurrentCulture = New Globalization.CultureInfo("it-IT")
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.DefaultThreadCurrentCulture
        Crea(New String() {"Drop DB Azienda", "Crea DB Azienda", "Crea Tabelle", "Record Rettifiche"}, Catalogo, Db(Azienda), Db(AltraAzienda))
        Crea(New String() {"Crea Tabelle Archivi Base", "Record Archivi Base"}, Catalogo)

        Esegui(Catalogo, _
            "INSERT INTO Aziende (Codice, CodAzienda, RagioneSociale, CodiceEsterno, TabellaGlobale, StrutturaID, Tipo) VALUES (901, 'S901', 'Società Uno', 'EXT901', 'T', 1, 1)", _
            "INSERT INTO Aziende (Codice, CodAzienda, RagioneSociale, CodiceEsterno, TabellaGlobale, StrutturaID, Tipo) VALUES (902, 'S902', 'Società Due', 'EXT902', 'T', 1, 1)", _
            "INSERT INTO StruttureTeste (Codice, CodStruttura, DescStruttura, TipoCE, CodTradDef, StruttCompatibile, TabellaGlobale, EntitaLocale, TipoStruttura) VALUES (1, 'CEE', 'Schema CEE', 0, 1, 0, 'T', 'T', 0)", _
            "INSERT INTO ParametriBilancio (Codice, AziendaID, Descrizione, StrutturaBilancio, PrimaDivisa, ArrotondaPD, DecimaliContoPD, DecimaliSottocontoPD, SecondaDivisa, ArrotondaSD, DecimaliContoSD, DecimaliSottocontoSD, Intercompany, SommaIntercompany, TabellaGlobale) " & _
            "VALUES (1, 901, 'Bilancio d''esercizio', 1, 'EUR', 1, 2, 2, 'EUR', 1, 2, 2, 'F', 'F', 'T')", _
            "INSERT INTO Aziende_ParametriBilancio (AziendaID, ParametroID, Predefinito) VALUES (901, 1, 'T')", _
            "INSERT INTO Periodi (Codice, TipoPeriodo, Mese, Esercizio, DataFine) VALUES (1, 0, 12, 2025, '20251231')", _
            "UPDATE Contatori SET Valore = 1 WHERE ID = 5", _
            "INSERT INTO Tracciati_Teste (Codice, Sequenza, Descrizione, NomeTabella, TipoFlusso, SeparatoreCampo, SeparatoreDecimali, SeparatoreMigliaia, NonImportareRigaSeErrore, TabellaLocale) " & _
            "VALUES (901, 1, 'Saldi contabili', 'DatiBilancio', 0, ';', ',', '.', 'F', 'T')", _
            "INSERT INTO Tracciati_Righe_Parametri (Codice, Sequenza, NomeCampoInt, Valore) VALUES (901, 1, 'CodDefinizione', '0')", _
            "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, CampoExtA, NomeCampoInt, TipoCampoInt, Chiave) VALUES (901, 1, 'Riga', 1, NULL, 'CodInterno', 1, 'T')", _
            "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, CampoExtA, NomeCampoInt, TipoCampoInt, Chiave) VALUES (901, 1, 'Conto', 2, NULL, 'CodConto', 10, 'F')", _
            "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, CampoExtA, NomeCampoInt, TipoCampoInt, Chiave) VALUES (901, 1, 'Descr', 3, NULL, 'Descrizione', 10, 'F')", _
            "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, CampoExtA, NomeCampoInt, TipoCampoInt, Chiave) VALUES (901, 1, 'Saldo', 4, NULL, 'Importo', 1, 'F')", _
            "INSERT INTO Tracciati_Teste (Codice, Sequenza, Descrizione, NomeTabella, TipoFlusso, SeparatoreCampo, SeparatoreDecimali, SeparatoreMigliaia, NonImportareRigaSeErrore, TabellaLocale) " & _
            "VALUES (902, 1, 'Saldi di gruppo', 'DatiBilancio', 0, ';', ',', '.', 'F', 'F')", _
            "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, CampoExtA, NomeCampoInt, TipoCampoInt, Chiave) VALUES (902, 1, 'Campo1', 1, NULL, 'CodExt', 10, 'T')", _
            "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, CampoExtA, NomeCampoInt, TipoCampoInt, Chiave) VALUES (902, 1, 'Campo2', 2, NULL, 'CodConto', 10, 'F')", _
            "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, CampoExtA, NomeCampoInt, TipoCampoInt, Chiave) VALUES (902, 1, 'Campo3', 3, NULL, 'Descrizione', 10, 'F')", _
            "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, CampoExtA, NomeCampoInt, TipoCampoInt, Chiave) VALUES (902, 1, 'Campo4', 4, NULL, 'Importo', 1, 'F')")
        ' The structure: two accounts, each with its total row (sub-account 000) and two sub-accounts.
        For Each Riga As String() In New String()() {New String() {"10", "000", "Crediti"}, New String() {"10", "001", "Crediti verso clienti"}, New String() {"10", "002", "Crediti verso altri"}, _
                                                     New String() {"20", "000", "Debiti"}, New String() {"20", "001", "Debiti verso fornitori"}, New String() {"20", "002", "Debiti tributari"}}
            Esegui(Catalogo, _
                "INSERT INTO StruttureRighe (Codice, Conto, Sottoconto, NaturaConto, TipoConto, Parametro, Escludi, Rettifiche, Somma, CodStile, Decimali, DecimaliSD, VediInConsolid) " & _
                "VALUES (1, '" & Riga(0) & "', '" & Riga(1) & "', 'P', '" & IIf(Riga(1) = "000", "C", "S") & "', 0, 'F', 'T', 'T', 0, 2, 2, 'F')", _
                "INSERT INTO StruttureRigheTrad (Codice, Conto, SottoConto, CodTraduzione, Descrizione) VALUES (1, '" & Riga(0) & "', '" & Riga(1) & "', 1, '" & Riga(2) & "')")
        Next

        Contenitore = New Form
        Contenitore.IsMdiContainer = True
        Contenitore.Size = New Drawing.Size(1200, 800)
        Contenitore.Show()
    End Sub

    ''' <summary>
    ''' A session as the main window leaves it for the Bilancio Società screen: Bilancio.NET with its
    ''' global connection, the first company current with its database open, the working period set.
    ''' </summary>
    ''' <summary>The companies' databases without the balances and data the tests made.</summary>
    Public Sub Svuota()
        For Each CodAzienda As Integer In New Integer() {Azienda, AltraAzienda}
            Esegui(Db(CodAzienda), "DELETE FROM BilanciTeste", "DELETE FROM BilanciRighe", "DELETE FROM BilanciTraduzioni", "DELETE FROM BilanciFormule", "DELETE FROM Trascodifica", _
                 "DELETE FROM DefinizioneDatiExt", "DELETE FROM BilanciDatiBilancio", "DELETE FROM DatiBilancio", "DELETE FROM DatiExtErroriImp", "DELETE FROM RegoleAggregazione", "DELETE FROM BilanciRiclassifiche", "DELETE FROM DatiExtra", "DELETE FROM BilanciDatiTabelle", "DELETE FROM BilanciDatiExtra", "DELETE FROM DatiEsterni", "DELETE FROM BilanciDatiEsterni", "DELETE FROM DatiEsterniErroriImp")
        Next
    End Sub

    ''' <summary>Bilancio Società as the main window's menu opens it (F23), shown in the session's main window.</summary>
    Public Shared Function ApriBilancioSocieta(ByVal Env As AppEnv) As GestioneBilancioForm
        Dim f As New GestioneBilancioForm(Env.EnvLanguage)
        f.MdiParent = Env.ApplContainer
        f.AppEnv = Env
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    Public Function NuovoAppEnv() As AppEnv
        ' Each test may run on another thread of the runner: its culture is set here too, and the
        ' screens' language as the main window sets it when it starts.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("it-IT")
        Dim Env As New AppEnv(EnvCodApp.APP_BILANCIO)
        Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo(Env.EnvLanguage, False)
        Env.Path = Cartella
        ' The catalog is named here too, as the settings are shared with every program on this machine.
        Env.EnvConnGlobal.EnvConnOpen(Catalogo)
        ' Logged in as the administrator, as the login form leaves the session.
        Env.EnvLogin.UserName = "admin"
        Env.EnvLogin.Password = "admin"
        Env.EnvLogin.GetLogin(Env.EnvConnGlobal.Conn, Env.CodiceApplicazione)
        Env.EnvTabManager.InitializeTabManager()
        Env.EnvAziende.SetAzienda(Azienda, "Società Uno")
        Env.EnvAziende.CodAzienda = "S901"
        Env.EnvConnLocal.EnvConnOpen(Db(Azienda))
        Env.EnvPeriodi.SetPeriodo(EnvPeriodo.PeriodoA, 12, 2025)
        Env.ApplContainer = Contenitore
        Return Env
    End Function

    ''' <summary>
    ''' A balance of the working period in the company's database, with the structure's rows as
    ''' the program copies them.
    ''' </summary>
    Public Sub Bilancio(ByVal CodAzienda As Integer, ByVal Codice As Integer, ByVal Descrizione As String, ByVal Predefinito As String, Optional ByVal Origine As Integer = 0)
        Esegui(Db(CodAzienda), "INSERT INTO BilanciTeste (Codice, DescBilancio, CodStruttura, TipoCE, CodTradDef, Tipo, Periodo, CodPrimaDivisa, ArrotondaPD, DecimaliContoPD, DecimaliSottocontoPD, " & _
             "CodSecondaDivisa, ArrotondaSD, DecimaliContoSD, DecimaliSottocontoSD, DivisaPercRif, DecimaliPerc, Intercompany, SommaIntercompany, Predefinito, Origine, Ambito, PerConsolidare, BloccaBilancio) " & _
             "VALUES (" & Codice & ", '" & Descrizione & "', 1, 0, 1, 1, 1, 'EUR', 1, 2, 2, 'EUR', 1, 2, 2, 1, 2, 'F', 'F', '" & Predefinito & "', " & Origine & ", 0, 'F', 'F')")
        Dim Globale As AppDbConnection = Apri(Catalogo)
        Dim Locale As AppDbConnection = Apri(Db(CodAzienda))
        Dim Teste As New AppDBBaseClass.BilanciTeste(Locale, "BilanciTeste")
        Teste.InsertRigheBilancio(Globale, Locale, False, Codice, 1)
        Globale.Close()
        Locale.Close()
    End Sub

    ''' <summary>
    ''' A data set of balance data imported into the balance: its definition, its link and its rows
    ''' (account, description, amount).
    ''' </summary>
    Public Sub DatiBilancio(ByVal CodAzienda As Integer, ByVal Bilancio As Integer, ByVal Definizione As Integer, ByVal ParamArray Righe()() As Object)
        Esegui(Db(CodAzienda), "INSERT INTO DefinizioneDatiExt (Codice, Descrizione, Tipo, Periodo, Manuale) VALUES (" & Definizione & ", 'Saldi', 'B', 1, 'F')", _
             "INSERT INTO BilanciDatiBilancio (BilancioID, DatiBilancioID) VALUES (" & Bilancio & ", " & Definizione & ")")
        For i As Integer = 0 To Righe.GetUpperBound(0)
            Esegui(Db(CodAzienda), "INSERT INTO DatiBilancio (CodDefinizione, CodInterno, CodConto, Descrizione, Importo) VALUES (" & Definizione & ", " & i + 1 & ", '" & Righe(i)(0) & "', '" & Righe(i)(1) & "', " & _
                 Convert.ToString(Righe(i)(2), Globalization.CultureInfo.InvariantCulture) & ")")
        Next
    End Sub

    ''' <summary>The row of a balance as the balance picker lists it: its header with the company code.</summary>
    Public Function RigaBilancio(ByVal CodAzienda As Integer, ByVal Codice As Integer) As DataRow
        Dim Conn As AppDbConnection = Apri(Db(CodAzienda))
        Dim Teste As New AppDBBaseClass.BilanciTeste(Conn, "BilanciTeste")
        Teste.WhereString = "Codice=" & Codice
        Teste.GetTable()
        Conn.Close()
        Dim Tabella As DataTable = Teste.GetDataTable.Copy
        Tabella.Columns.Add("CodAzienda", GetType(Integer)).DefaultValue = CodAzienda
        Tabella.Rows(0)("CodAzienda") = CodAzienda
        Return Tabella.Rows(0)
    End Function

    ''' <summary>The rows of the query on the database Nome, each as its values joined by spaces, joined by "|".</summary>
    Public Shared Shadows Function Righe(ByVal Nome As String, ByVal Sql As String) As String
        Return Join(ProgrammaInProva.Righe(Nome, Sql), "|")
    End Function

    Public Overrides Sub Dispose()
        Contenitore.Close()
        Esegui("", "DROP DATABASE [" & Catalogo & "]", "DROP DATABASE [" & Db(Azienda) & "]", "DROP DATABASE [" & Db(AltraAzienda) & "]")
        MyBase.Dispose()
    End Sub
End Class

<CollectionDefinition("Archivio")>
Public Class ArchivioCollection
    Implements ICollectionFixture(Of Archivio)
End Class
