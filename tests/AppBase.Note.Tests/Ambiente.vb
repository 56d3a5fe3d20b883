''' <summary>
''' The program as the tests start it: its folder (with the program file whose version AppEnv reads,
''' and the note folders Strutture Base\Nota\NT1 and Strutture Base\Strutture Nota that a new company
''' and the base archives make), the Connessione settings of Bilancio.NET pointing at the SQL Server
''' stand-in, the global database and the company database Merger873 made by the program's own script.
''' The global database holds the company NT1, the period 12/2024 and the structure 1 with its
''' standard note 5001 (two chapters, one table); the company holds balance 10 of that structure and
''' the XBRL balance 11 reclassified from it. The settings found before are put back at the end.
''' </summary>
Public Class Ambiente
    Inherits ProgrammaInProva

    Public Const Catalogo As String = "AppBaseNoteTests"
    Public Const CodiceAzienda As Integer = 873
    Public Const Azienda As String = "Merger873"
    Public Const Sigla As String = "NT1"
    Public Const Struttura As Integer = 1
    Public Const Bilancio As Integer = 10
    Public Const NotaStandard As Integer = 5001

    Public Sub New()
        MyBase.New(Path.Combine(Path.GetTempPath, "AppBase.Note.Tests"), Catalogo, "Connessione", "Settings")
        Directory.CreateDirectory(Path.Combine(Cartella, "Strutture Base", "Nota", Sigla))
        Directory.CreateDirectory(Path.Combine(Cartella, "Strutture Base", "Strutture Nota"))
        Crea(New String() {"Drop DB Azienda", "Crea DB Azienda", "Crea Tabelle"}, Catalogo, Azienda)
        Crea(New String() {"Record Rettifiche", "Crea Tabelle Archivi Base", "Record Archivi Base"}, Catalogo)

        Esegui(Catalogo, _
            "INSERT INTO Aziende (Codice, CodAzienda, RagioneSociale, TabellaGlobale) VALUES (873, 'NT1', 'Note Test', 'T')", _
            "INSERT INTO StruttureTeste (Codice, CodStruttura, DescStruttura, CodTradDef, TabellaGlobale) VALUES (1, 'S1', 'Struttura ordinaria', 1, 'T')", _
            "INSERT INTO Periodi (Codice, TipoPeriodo, Mese, Esercizio, DataFine) VALUES (1, 0, 12, 2024, '20241231')", _
            "INSERT INTO Nota (Codice, Descrizione, CodEntitaColl, NomeFile, Tipo) VALUES (5001, 'Nota standard', 1, '\Strutture Base\Strutture Nota\SN5001.rtf', 4)", _
            "INSERT INTO NotaCapitoli (NotaID, Capitolo, Descrizione) VALUES (5001, '1', 'Criteri di valutazione')", _
            "INSERT INTO NotaCapitoli (NotaID, Capitolo, Descrizione) VALUES (5001, '2', 'Movimenti delle immobilizzazioni')", _
            "INSERT INTO TabelleTesta (Codice, CodInterno, CodEntitaColl, Descrizione, Tipo, Natura, NumRighe, NumColonne, TraduzioneDefault, Sequenza) VALUES (9001, 'IMM', 1, 'Immobilizzazioni', 1, 1, 2, 2, 1, 1)", _
            "INSERT INTO TabelleCelleContTesto (Codice, PosRiga, PosCol, CodTraduzione, Contenuto) VALUES (9001, 1, 1, 1, 'Terreni')")
        File.WriteAllText(Path.Combine(Cartella, "Strutture Base", "Strutture Nota", "SN5001.rtf"), _
            "{\rtf1\ansi\deff0{\fonttbl{\f0 Arial;}}\f0\fs20 Criteri di valutazione del bilancio.\par < Tabella : IMM >\par}")
        ' The XBRL structure 2 with the balance taxonomy 40 and the note taxonomy 41 of its version: an
        ' introduction, a comment and the schedule PROSP, whose column COLVAL holds the cells TERRENI
        ' and FABBRICATI, taken from the structure table IMMXBRL.
        ' The taxonomies and sections of the script's first data make way for these.
        Esegui(Catalogo, "DELETE FROM XBRLTassonomieTeste", "DELETE FROM XBRLTassonomieSezioni", _
            "INSERT INTO XBRLTassonomieTeste (Codice, DescTassonomia, Descrizione, Versione, TipoDati, CodTradDef) VALUES (40, 'Bilancio', 'Bilancio', 'itcc-ci-2018-11-04', 1, 1)", _
            "INSERT INTO XBRLTassonomieTeste (Codice, DescTassonomia, Descrizione, Versione, TipoDati, CodTradDef) VALUES (41, 'Nota integrativa', 'Nota integrativa', 'itcc-ci-2018-11-04', 3, 1)", _
            "INSERT INTO StruttureTeste (Codice, CodStruttura, DescStruttura, CodTradDef, TabellaGlobale, CodTassonomia) VALUES (2, 'XB', 'Struttura XBRL', 1, 'T', 40)", _
            "INSERT INTO XBRLTassonomieSezioni (SezioneID, Ordine, Descrizione) VALUES (1, 1, 'Parte iniziale')", _
            "INSERT INTO XBRLTassonomieSezioni (SezioneID, Ordine, Descrizione) VALUES (2, 2, 'Prospetti')", _
            "INSERT INTO XBRLTassonomieRigheNI (Codice, ID, TassonomiaID, Sezione, Tipo, Link, TipoProspetto, CodiceProspetto, Sequenza) VALUES (41, 1, 'INTRO', 1, 'Introduzione', NULL, NULL, NULL, 1)", _
            "INSERT INTO XBRLTassonomieRigheNI (Codice, ID, TassonomiaID, Sezione, Tipo, Link, TipoProspetto, CodiceProspetto, Sequenza) VALUES (41, 2, 'CRITERI', 1, 'Commento', NULL, NULL, NULL, 2)", _
            "INSERT INTO XBRLTassonomieRigheNI (Codice, ID, TassonomiaID, Sezione, Tipo, Link, TipoProspetto, CodiceProspetto, Sequenza) VALUES (41, 3, 'PROSP', 2, 'Prospetto', NULL, '', 'PROSP', 3)", _
            "INSERT INTO XBRLTassonomieRigheNI (Codice, ID, TassonomiaID, Sezione, Tipo, Link, TipoProspetto, CodiceProspetto, Sequenza) VALUES (41, 4, 'COLVAL', 2, 'Colonna', 'PROSP', NULL, NULL, 4)", _
            "INSERT INTO XBRLTassonomieRigheNI (Codice, ID, TassonomiaID, Sezione, Tipo, Link, TipoProspetto, CodiceProspetto, Sequenza) VALUES (41, 5, 'TERRENI', 2, 'Cella', 'COLVAL', NULL, NULL, 5)", _
            "INSERT INTO XBRLTassonomieRigheNI (Codice, ID, TassonomiaID, Sezione, Tipo, Link, TipoProspetto, CodiceProspetto, Sequenza) VALUES (41, 6, 'FABBRICATI', 2, 'Cella', 'COLVAL', NULL, NULL, 6)", _
            "INSERT INTO XBRLTassonomieRigheTrad (Codice, ID, TassonomiaID, CodTraduzione, Descrizione) VALUES (41, 1, 'INTRO', 1, 'Introduzione')", _
            "INSERT INTO XBRLTassonomieRigheTrad (Codice, ID, TassonomiaID, CodTraduzione, Descrizione) VALUES (41, 2, 'CRITERI', 1, 'Criteri di valutazione')", _
            "INSERT INTO XBRLTassonomieRigheTrad (Codice, ID, TassonomiaID, CodTraduzione, Descrizione) VALUES (41, 3, 'PROSP', 1, 'Immobilizzazioni materiali')", _
            "INSERT INTO XBRLTassonomieRigheTrad (Codice, ID, TassonomiaID, CodTraduzione, Descrizione) VALUES (41, 4, 'COLVAL', 1, 'Valore di bilancio')", _
            "INSERT INTO XBRLTassonomieRigheTrad (Codice, ID, TassonomiaID, CodTraduzione, Descrizione) VALUES (41, 5, 'TERRENI', 1, 'Terreni')", _
            "INSERT INTO XBRLTassonomieRigheTrad (Codice, ID, TassonomiaID, CodTraduzione, Descrizione) VALUES (41, 6, 'FABBRICATI', 1, 'Fabbricati')", _
            "INSERT INTO TabelleTesta (Codice, CodInterno, CodEntitaColl, Descrizione, Tipo, Natura, NumRighe, NumColonne, RiduzioneCifre, TraduzioneDefault, Sequenza) VALUES (9201, 'IMMXBRL', 2, 'Immobilizzazioni XBRL', 1, 6, 2, 2, 0, 1, 1)", _
            "INSERT INTO TabelleCelleContTesto (Codice, PosRiga, PosCol, CodTraduzione, Contenuto) VALUES (9201, 1, 1, 1, 'Terreni')", _
            "INSERT INTO TabelleCelleContTesto (Codice, PosRiga, PosCol, CodTraduzione, Contenuto) VALUES (9201, 2, 1, 1, 'Fabbricati')", _
            "INSERT INTO TabelleCelleContNum (Codice, PosRiga, PosCol, Valore1, Valore2) VALUES (9201, 1, 2, 1500, 0)", _
            "INSERT INTO TabelleCelleContNum (Codice, PosRiga, PosCol, Valore1, Valore2) VALUES (9201, 2, 2, 2300, 0)", _
            "INSERT INTO TabelleTassonomieNI (Codice, CodTassonomia, ID, TassonomiaID, CodStruttura, ColonnaOffset) VALUES (9201, 41, 3, 'PROSP', 2, 1)", _
            "INSERT INTO TabelleCelleTassonomieNI (Codice, PosRiga, PosCol, CodTassonomia, ID, TassonomiaID) VALUES (9201, 1, 2, 41, 5, 'TERRENI')", _
            "INSERT INTO TabelleCelleTassonomieNI (Codice, PosRiga, PosCol, CodTassonomia, ID, TassonomiaID) VALUES (9201, 2, 2, 41, 6, 'FABBRICATI')")
        Esegui(Azienda, _
            "INSERT INTO BilanciTeste (Codice, DescBilancio, CodStruttura, CodTradDef, Tipo, Periodo, Ambito, PerConsolidare, CodPrimaDivisa, CodSecondaDivisa, Origine) VALUES (10, 'Bilancio 2024', 1, 1, 1, 1, 0, 'F', 'EUR', 'EUR', 0)", _
            "INSERT INTO BilanciTeste (Codice, DescBilancio, CodStruttura, CodTradDef, Tipo, Periodo, Ambito, PerConsolidare, CodPrimaDivisa, CodSecondaDivisa, Origine, RiclassificaBilSrc) VALUES (11, 'Bilancio XBRL 2024', 2, 1, 1, 1, 0, 'F', 'EUR', 'EUR', 0, 10)")
    End Sub

    ''' <summary>
    ''' A session as the program has it once the administrator has logged in and chosen the company
    ''' NT1 and the period 12/2024: AppEnv of Bilancio.NET with the global connection and the company connection open and
    ''' the program folder as its Path. Without Societa, as after start-up with no company chosen: company -1,
    ''' the company connection never opened.
    ''' </summary>
    Public Function NuovoAppEnv(Optional ByVal Societa As Boolean = True) As AppEnv
        Dim Env As New AppEnv(EnvCodApp.APP_BILANCIO)
        Env.Path = Cartella
        Env.EnvConnGlobal.EnvConnOpen(Catalogo)
        If Societa Then Env.EnvConnLocal.EnvConnOpen(Azienda)
        Env.EnvLogin.UserName = "admin"
        Env.EnvLogin.Password = "admin"
        Env.EnvLogin.GetLogin(Env.EnvConnGlobal.Conn, Env.CodiceApplicazione)
        Env.EnvTabManager.InitializeTabManager()
        Env.EnvPeriodi.SetPeriodo(0, 12, 2024)
        Env.EnvPeriodi.GetPeriodo()
        If Societa Then
            Env.EnvAziende.SetAzienda(CodiceAzienda, "Note Test")
            Env.EnvAziende.CodAzienda = Sigla
        Else
            Env.EnvAziende.SetAzienda(-1)
        End If
        Return Env
    End Function

    ''' <summary>
    ''' The header row of balance Codice as GestioneRettificato hands it on: a row of the balances of the
    ''' current period (BilanciRettificatiTeste).
    ''' </summary>
    Public Function TestaBilancio(ByVal Env As AppEnv, ByVal Codice As Integer) As DataRow
        Dim Teste As New AppDBBaseClass.BilanciRettificatiTeste(Env.EnvConnLocal.Conn, "BilanciTeste", Env.EnvPeriodi.PeriodoID, 0)
        Teste.GetTable()
        Return Teste.SelectRow("Codice = " & Codice.ToString)(0)
    End Function
End Class

<CollectionDefinition("Ambiente")>
Public Class AmbienteCollection
    Implements ICollectionFixture(Of Ambiente)
End Class
