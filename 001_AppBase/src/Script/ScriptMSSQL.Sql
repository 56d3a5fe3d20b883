-- Database scripts of Bilancio.NET and Rendiconto.NET, run section by section by
-- AppObject.ScriptSQL. Every section runs on the global connection; <Database Name> is replaced
-- with the name of the database the section works on.
--
-- A company database MergerNNN (Aziende screen): "Crea DB Azienda", "Crea Tabelle",
-- "Record Rettifiche"; deleting the company runs "Drop DB Azienda".
-- The global database (Creazione Archivi Base): "Crea DB Azienda", "Crea Tabelle",
-- "Record Rettifiche", "Crea Tabelle Archivi Base", "Record Archivi Base", with <Database Name>
-- set to the Initial Catalog of the connection settings.
--
-- Format: a statement is a run of non-blank lines ended by a blank line; the last statement of
-- a section needs a blank line before <END_SECTION>. Lines before the first section tag (these
-- comments) belong to no section and are never run by a section. No statement holds a '?'
-- (AppDbCommand takes each one as a parameter marker): the '?' menu captions are CHAR(63).
--
-- First user: admin, password admin (administrator of every program).

<START_SECTION_CONTINUE_ON_ERROR> Drop DB Azienda

DROP DATABASE [<Database Name>]

<END_SECTION>

<START_SECTION_EXIT_ON_ERROR> Crea DB Azienda

CREATE DATABASE [<Database Name>]

<END_SECTION>

<START_SECTION_EXIT_ON_ERROR> Crea Tabelle

CREATE TABLE [<Database Name>].dbo.Aziende (
	Codice int NOT NULL,
	CodAzienda nvarchar(20) NULL,
	RagioneSociale nvarchar(100) NULL,
	CodiceEsterno nvarchar(50) NULL,
	PartitaIva nvarchar(20) NULL,
	Indirizzo nvarchar(100) NULL,
	Citta nvarchar(50) NULL,
	Cap nvarchar(10) NULL,
	Provincia nvarchar(30) NULL,
	Stato nvarchar(50) NULL,
	CapitaleSociale decimal(19,5) NULL,
	Quote int NULL,
	ValoreNominale decimal(19,5) NULL,
	TabellaGlobale char(1) NULL,
	StrutturaID int NULL,
	Tipo smallint NULL,
	EntitaLocale char(1) NULL,
	CONSTRAINT PK_Aziende PRIMARY KEY (Codice)
)

CREATE TABLE [<Database Name>].dbo.Aziende_ParametriBilancio (
	AziendaID int NOT NULL,
	ParametroID int NOT NULL,
	Predefinito char(1) NULL,
	CONSTRAINT PK_Aziende_ParametriBilancio PRIMARY KEY (AziendaID, ParametroID)
)

CREATE TABLE [<Database Name>].dbo.ParametriBilancio (
	Codice int NOT NULL,
	AziendaID int NOT NULL,
	Descrizione nvarchar(255) NULL,
	StrutturaBilancio int NULL,
	PrimaDivisa nvarchar(10) NULL,
	ArrotondaPD smallint NULL,
	DecimaliContoPD int NULL,
	DecimaliSottocontoPD int NULL,
	SecondaDivisa nvarchar(10) NULL,
	ArrotondaSD smallint NULL,
	DecimaliContoSD int NULL,
	DecimaliSottocontoSD int NULL,
	Intercompany char(1) NULL,
	SommaIntercompany char(1) NULL,
	TabellaGlobale char(1) NULL,
	CONSTRAINT PK_ParametriBilancio PRIMARY KEY (Codice, AziendaID)
)

CREATE TABLE [<Database Name>].dbo.Divise (
	Codice nvarchar(10) NOT NULL,
	Descrizione nvarchar(100) NULL,
	Simbolo nvarchar(10) NULL,
	NumeroDecimali int NULL,
	TabellaGlobale char(1) NULL,
	EntitaLocale char(1) NULL,
	CONSTRAINT PK_Divise PRIMARY KEY (Codice)
)

CREATE TABLE [<Database Name>].dbo.Cambi (
	PeriodoID int NOT NULL,
	DivisaID1 nvarchar(10) NOT NULL,
	DivisaID2 nvarchar(10) NOT NULL,
	Operatore char(1) NULL,
	CambioAP decimal(19,8) NULL,
	CambioN decimal(19,8) NULL,
	CambioE decimal(19,8) NULL,
	CambioO decimal(19,8) NULL,
	TabellaGlobale char(1) NULL,
	CONSTRAINT PK_Cambi PRIMARY KEY (PeriodoID, DivisaID1, DivisaID2)
)

CREATE TABLE [<Database Name>].dbo.CambioVariabili (
	Codice int NOT NULL,
	CodEsterno nvarchar(50) NULL,
	DivisaID1 nvarchar(10) NULL,
	DivisaID2 nvarchar(10) NULL,
	Descrizione nvarchar(255) NULL,
	Operatore char(1) NULL,
	CambioDefault decimal(19,8) NULL,
	TabellaGlobale char(1) NULL,
	CONSTRAINT PK_CambioVariabili PRIMARY KEY (Codice)
)

CREATE TABLE [<Database Name>].dbo.CambioVariabiliTasso (
	PeriodoID int NOT NULL,
	Codice int NOT NULL,
	Cambio decimal(19,8) NULL,
	CONSTRAINT PK_CambioVariabiliTasso PRIMARY KEY (PeriodoID, Codice)
)

CREATE TABLE [<Database Name>].dbo.Traduzioni (
	Codice int NOT NULL,
	Sigla nvarchar(10) NULL,
	Descrizione nvarchar(100) NULL,
	TabellaGlobale char(1) NULL,
	EntitaLocale char(1) NULL,
	CONSTRAINT PK_Traduzioni PRIMARY KEY (Codice)
)

CREATE TABLE [<Database Name>].dbo.Periodi (
	Codice int NOT NULL,
	TipoPeriodo int NULL,
	Mese smallint NULL,
	Esercizio smallint NULL,
	DataFine datetime NULL,
	CONSTRAINT PK_Periodi PRIMARY KEY (Codice)
)

CREATE TABLE [<Database Name>].dbo.GestionePeriodi (
	PeriodoGestito nvarchar(10) NOT NULL,
	Descrizione nvarchar(100) NULL,
	CONSTRAINT PK_GestionePeriodi PRIMARY KEY (PeriodoGestito)
)

CREATE TABLE [<Database Name>].dbo.PeriodiGestiti (
	PeriodoGestito nvarchar(10) NOT NULL,
	CodEsterno nvarchar(50) NULL,
	Descrizione nvarchar(100) NULL,
	CONSTRAINT PK_PeriodiGestiti PRIMARY KEY (PeriodoGestito)
)

CREATE TABLE [<Database Name>].dbo.UtentiPeriodiValori (
	Utente int NOT NULL,
	PeriodoGestito nvarchar(10) NOT NULL,
	PeriodoID int NULL,
	CONSTRAINT PK_UtentiPeriodiValori PRIMARY KEY (Utente, PeriodoGestito)
)

CREATE TABLE [<Database Name>].dbo.Stili (
	Codice int NOT NULL,
	Nome nvarchar(50) NULL,
	NomeFont nvarchar(100) NULL,
	SizeFont real NULL,
	Grassetto char(1) NULL,
	Corsivo char(1) NULL,
	Sottolineato char(1) NULL,
	Barrato char(1) NULL,
	BackColor varchar(20) NULL,
	ForeColor varchar(20) NULL,
	TabellaGlobale char(1) NULL,
	EntitaLocale char(1) NULL,
	CONSTRAINT PK_Stili PRIMARY KEY (Codice)
)

CREATE TABLE [<Database Name>].dbo.TipoBilancio (
	Codice smallint NOT NULL,
	Descrizione nvarchar(100) NULL,
	TabellaGlobale char(1) NULL,
	CONSTRAINT PK_TipoBilancio PRIMARY KEY (Codice)
)

CREATE TABLE [<Database Name>].dbo.TipoConto (
	TipoConto char(1) NOT NULL,
	Descrizione nvarchar(100) NULL,
	Posizione int NULL,
	CONSTRAINT PK_TipoConto PRIMARY KEY (TipoConto)
)

CREATE TABLE [<Database Name>].dbo.Attributi (
	Codice int NOT NULL,
	CodInterno nvarchar(50) NULL,
	Descrizione nvarchar(255) NULL,
	Tipo smallint NULL,
	CONSTRAINT PK_Attributi PRIMARY KEY (Codice)
)

CREATE TABLE [<Database Name>].dbo.AttributiValori (
	CodiceAttributo int NOT NULL,
	Codice nvarchar(50) NOT NULL,
	Descrizione nvarchar(255) NULL,
	CONSTRAINT PK_AttributiValori PRIMARY KEY (CodiceAttributo, Codice)
)

CREATE TABLE [<Database Name>].dbo.FormulaSintassi (
	Codice int NOT NULL,
	Tipo nvarchar(50) NULL,
	Sintassi nvarchar(255) NULL,
	Descrizione nvarchar(255) NULL,
	Ordine int NULL,
	CONSTRAINT PK_FormulaSintassi PRIMARY KEY (Codice)
)

CREATE TABLE [<Database Name>].dbo.FormulaParametri (
	Codice int NOT NULL,
	Parametro nvarchar(100) NULL,
	Tipo int NULL,
	Descrizione nvarchar(255) NULL,
	CONSTRAINT PK_FormulaParametri PRIMARY KEY (Codice)
)

CREATE TABLE [<Database Name>].dbo.FormuleParametri (
	CodFormula int NOT NULL,
	CodParametro int NOT NULL,
	Posizione int NULL,
	CONSTRAINT PK_FormuleParametri PRIMARY KEY (CodFormula, CodParametro)
)

CREATE TABLE [<Database Name>].dbo.FormuleVociConto (
	Conto nvarchar(20) NOT NULL,
	Sottoconto nvarchar(20) NOT NULL,
	Tipo int NOT NULL,
	Formula ntext NULL,
	CONSTRAINT PK_FormuleVociConto PRIMARY KEY (Conto, Sottoconto, Tipo)
)

CREATE TABLE [<Database Name>].dbo.ParametriVociConto (
	Tipo int NOT NULL,
	CodiceDb int NOT NULL,
	Descrizione nvarchar(255) NULL,
	Categoria int NULL,
	UsaInConto char(1) NULL,
	UsaInSottoconto char(1) NULL,
	TipoCE int NULL,
	CONSTRAINT PK_ParametriVociConto PRIMARY KEY (Tipo, CodiceDb)
)

CREATE TABLE [<Database Name>].dbo.RettificheGruppi (
	Tipo int NOT NULL,
	Gruppo int NOT NULL,
	CONSTRAINT PK_RettificheGruppi PRIMARY KEY (Tipo, Gruppo)
)

CREATE TABLE [<Database Name>].dbo.RettificheTipi (
	Tipo int NOT NULL,
	Descrizione nvarchar(255) NULL,
	StileID int NULL,
	CONSTRAINT PK_RettificheTipi PRIMARY KEY (Tipo)
)

CREATE TABLE [<Database Name>].dbo.RettificheTipiTraduzioni (
	Tipo int NOT NULL,
	CodLingua int NOT NULL,
	Descrizione nvarchar(255) NULL,
	CONSTRAINT PK_RettificheTipiTraduzioni PRIMARY KEY (Tipo, CodLingua)
)

CREATE TABLE [<Database Name>].dbo.Tracciati_Teste (
	Codice int NOT NULL,
	Sequenza int NOT NULL,
	Descrizione nvarchar(255) NULL,
	NomeTabella nvarchar(50) NULL,
	TipoFileExt int NULL,
	TipoFlusso int NULL,
	SeparatoreCampo nvarchar(5) NULL,
	DelimitStringa nvarchar(5) NULL,
	SeparatoreDecimali nvarchar(5) NULL,
	SeparatoreMigliaia nvarchar(5) NULL,
	NonImportareRigaSeErrore char(1) NULL,
	Utilizzabile char(1) NULL,
	Ambito int NULL,
	TabellaLocale char(1) NULL,
	TabellaGlobale char(1) NULL,
	CONSTRAINT PK_Tracciati_Teste PRIMARY KEY (Codice, Sequenza)
)

CREATE TABLE [<Database Name>].dbo.Tracciati_Righe (
	Codice int NOT NULL,
	Sequenza int NOT NULL,
	NomeCampoExt nvarchar(50) NOT NULL,
	CampoExtDa int NULL,
	CampoExtA int NULL,
	NomeCampoInt nvarchar(50) NULL,
	TipoCampoInt smallint NULL,
	Chiave char(1) NULL,
	ValoriNull char(1) NULL,
	ValoreDefault nvarchar(100) NULL,
	Descrizione nvarchar(255) NULL,
	TabellaGlobale char(1) NULL,
	CONSTRAINT PK_Tracciati_Righe PRIMARY KEY (Codice, Sequenza, NomeCampoExt)
)

CREATE TABLE [<Database Name>].dbo.Tracciati_Righe_Parametri (
	Codice int NOT NULL,
	Sequenza int NOT NULL,
	NomeCampoInt nvarchar(50) NOT NULL,
	Valore nvarchar(255) NULL,
	TabellaGlobale char(1) NULL,
	CONSTRAINT PK_Tracciati_Righe_Parametri PRIMARY KEY (Codice, Sequenza, NomeCampoInt)
)

CREATE TABLE [<Database Name>].dbo.TracciatiDefTabelle (
	Codice int NOT NULL,
	Nome nvarchar(50) NULL,
	Descrizione nvarchar(255) NULL,
	CONSTRAINT PK_TracciatiDefTabelle PRIMARY KEY (Codice)
)

CREATE TABLE [<Database Name>].dbo.TracciatiDefParam (
	Codice int NOT NULL,
	Nome nvarchar(50) NOT NULL,
	Descrizione nvarchar(255) NULL,
	Tipo smallint NULL,
	Necessario char(1) NULL,
	CONSTRAINT PK_TracciatiDefParam PRIMARY KEY (Codice, Nome)
)

CREATE TABLE [<Database Name>].dbo.TracciatiDefCampi (
	Codice int NOT NULL,
	Nome nvarchar(50) NOT NULL,
	Descrizione nvarchar(255) NULL,
	Tipo smallint NULL,
	Necessario char(1) NULL,
	Chiave char(1) NULL,
	ValoriNull char(1) NULL,
	NomeCampoExt nvarchar(50) NULL,
	CONSTRAINT PK_TracciatiDefCampi PRIMARY KEY (Codice, Nome)
)

CREATE TABLE [<Database Name>].dbo.DefinizioneDatiExt (
	Codice int NOT NULL,
	Descrizione nvarchar(255) NULL,
	Tipo char(1) NULL,
	CodTracciato int NULL,
	Sequenza int NULL,
	NomeFile nvarchar(255) NULL,
	Data datetime NULL,
	Periodo int NULL,
	CifreDecSimulate int NULL,
	Manuale char(1) NULL,
	CONSTRAINT PK_DefinizioneDatiExt PRIMARY KEY (Codice)
)

CREATE TABLE [<Database Name>].dbo.StruttureTeste (
	Codice int NOT NULL,
	CodStruttura nvarchar(20) NULL,
	DescStruttura nvarchar(255) NULL,
	TipoCE int NULL,
	CodTradDef int NULL,
	StruttCompatibile int NULL,
	TabellaGlobale char(1) NULL,
	EntitaLocale char(1) NULL,
	TipoStruttura int NULL,
	CodTassonomia int NULL,
	CONSTRAINT PK_StruttureTeste PRIMARY KEY (Codice)
)

CREATE TABLE [<Database Name>].dbo.StruttureRighe (
	Codice int NOT NULL,
	Conto nvarchar(20) NOT NULL,
	Sottoconto nvarchar(20) NOT NULL,
	NaturaConto char(1) NULL,
	TipoConto char(1) NULL,
	Parametro int NULL,
	Escludi char(1) NULL,
	Rettifiche char(1) NULL,
	Somma char(1) NULL,
	CodStile int NULL,
	ContoEsterno nvarchar(50) NULL,
	Decimali int NULL,
	DecimaliSD int NULL,
	ColonnaStampa smallint NULL,
	GruppoStampa nvarchar(50) NULL,
	VediInConsolid char(1) NULL,
	CONSTRAINT PK_StruttureRighe PRIMARY KEY (Codice, Conto, Sottoconto)
)

CREATE TABLE [<Database Name>].dbo.StruttureRigheTrad (
	Codice int NOT NULL,
	Conto nvarchar(20) NOT NULL,
	SottoConto nvarchar(20) NOT NULL,
	CodTraduzione int NOT NULL,
	Descrizione nvarchar(255) NULL,
	CONSTRAINT PK_StruttureRigheTrad PRIMARY KEY (Codice, Conto, SottoConto, CodTraduzione)
)

CREATE TABLE [<Database Name>].dbo.StruttureRigheTradEcc (
	Codice int NOT NULL,
	Conto nvarchar(20) NOT NULL,
	SottoConto nvarchar(20) NOT NULL,
	CodTraduzione int NOT NULL,
	Descrizione nvarchar(255) NULL,
	CONSTRAINT PK_StruttureRigheTradEcc PRIMARY KEY (Codice, Conto, SottoConto, CodTraduzione)
)

CREATE TABLE [<Database Name>].dbo.StruttureRigheForm (
	Codice int NOT NULL,
	Conto nvarchar(20) NOT NULL,
	SottoConto nvarchar(20) NOT NULL,
	Tipo int NOT NULL,
	Formula ntext NULL,
	CONSTRAINT PK_StruttureRigheForm PRIMARY KEY (Codice, Conto, SottoConto, Tipo)
)

CREATE TABLE [<Database Name>].dbo.StruttureRiclassificheTeste (
	Codice int NOT NULL,
	Descrizione nvarchar(255) NULL,
	StrutturaSrc int NULL,
	StrutturaDest int NULL,
	UsaSecondaDivisa char(1) NULL,
	CONSTRAINT PK_StruttureRiclassificheTeste PRIMARY KEY (Codice)
)

CREATE TABLE [<Database Name>].dbo.StruttureRiclassifiche (
	Codice int NOT NULL,
	ContoSrc nvarchar(20) NOT NULL,
	SottocontoSrc nvarchar(20) NOT NULL,
	ContoDest nvarchar(20) NOT NULL,
	SottocontoDest nvarchar(20) NOT NULL,
	Segno smallint NULL,
	Regola smallint NULL,
	AppRegolaSuSottoConto char(1) NULL,
	CONSTRAINT PK_StruttureRiclassifiche PRIMARY KEY (Codice, ContoSrc, SottocontoSrc, ContoDest, SottocontoDest)
)

CREATE TABLE [<Database Name>].dbo.StampaTemplateTeste (
	Codice int NOT NULL,
	CodInterno nvarchar(50) NULL,
	CodStruttura int NULL,
	Descrizione nvarchar(255) NULL,
	TipoConto nvarchar(20) NULL,
	StileStruttura char(1) NULL,
	NomeFile nvarchar(255) NULL,
	CONSTRAINT PK_StampaTemplateTeste PRIMARY KEY (Codice)
)

CREATE TABLE [<Database Name>].dbo.StampaTemplateColonne (
	Codice int NOT NULL,
	Conto nvarchar(20) NOT NULL,
	Sottoconto nvarchar(20) NOT NULL,
	Posizione int NOT NULL,
	TipoContenuto int NULL,
	NoContenuto char(1) NULL,
	TipoBilancio smallint NULL,
	Divisa int NULL,
	Periodo nvarchar(5) NULL,
	Bordo int NULL,
	Stile int NULL,
	Allineamento smallint NULL,
	CONSTRAINT PK_StampaTemplateColonne PRIMARY KEY (Codice, Conto, Sottoconto, Posizione)
)

CREATE TABLE [<Database Name>].dbo.BilanciTeste (
	Codice int NOT NULL,
	DescBilancio nvarchar(255) NULL,
	CodStruttura int NULL,
	TipoCE int NULL,
	CodTradDef int NULL,
	Tipo smallint NULL,
	Periodo int NULL,
	CodPrimaDivisa nvarchar(10) NULL,
	ArrotondaPD smallint NULL,
	DecimaliContoPD int NULL,
	DecimaliSottocontoPD int NULL,
	CodSecondaDivisa nvarchar(10) NULL,
	ArrotondaSD smallint NULL,
	DecimaliContoSD int NULL,
	DecimaliSottocontoSD int NULL,
	DivisaPercRif smallint NULL,
	DecimaliPerc int NULL,
	Intercompany char(1) NULL,
	SommaIntercompany char(1) NULL,
	Predefinito char(1) NULL,
	Origine int NULL,
	CodHolding int NULL,
	Ambito int NULL,
	PerConsolidare char(1) NULL,
	RiclassificaBilSrc int NULL,
	CodRiclassifica int NULL,
	BloccaBilancio char(1) NULL,
	ArrotondaDatiBilancio char(1) NULL,
	CONSTRAINT PK_BilanciTeste PRIMARY KEY (Codice)
)

CREATE TABLE [<Database Name>].dbo.BilanciRighe (
	BilancioID int NOT NULL,
	Conto nvarchar(20) NOT NULL,
	Sottoconto nvarchar(20) NOT NULL,
	NaturaConto char(1) NULL,
	TipoConto char(1) NULL,
	Parametro int NULL,
	Importo decimal(19,5) NULL,
	ImportoSD decimal(19,5) NULL,
	Cambio decimal(19,8) NULL,
	Decimali int NULL,
	DecimaliSD int NULL,
	Percentuale decimal(19,5) NULL,
	Escludi char(1) NULL,
	Rettifiche char(1) NULL,
	Somma char(1) NULL,
	CodStile int NULL,
	ContoEsterno nvarchar(50) NULL,
	ColonnaStampa smallint NULL,
	GruppoStampa nvarchar(50) NULL,
	VediInConsolid char(1) NULL,
	RettificaImporto decimal(19,5) NULL DEFAULT 0,
	RettificaImportoSD decimal(19,5) NULL DEFAULT 0,
	CONSTRAINT PK_BilanciRighe PRIMARY KEY (BilancioID, Conto, Sottoconto)
)

CREATE TABLE [<Database Name>].dbo.BilanciTraduzioni (
	BilancioID int NOT NULL,
	Conto nvarchar(20) NOT NULL,
	SottoConto nvarchar(20) NOT NULL,
	CodTraduzione int NOT NULL,
	Descrizione nvarchar(255) NULL,
	CONSTRAINT PK_BilanciTraduzioni PRIMARY KEY (BilancioID, Conto, SottoConto, CodTraduzione)
)

CREATE TABLE [<Database Name>].dbo.BilanciFormule (
	BilancioID int NOT NULL,
	Conto nvarchar(20) NOT NULL,
	SottoConto nvarchar(20) NOT NULL,
	Tipo int NOT NULL,
	Formula ntext NULL,
	CONSTRAINT PK_BilanciFormule PRIMARY KEY (BilancioID, Conto, SottoConto, Tipo)
)

CREATE TABLE [<Database Name>].dbo.BilanciRigheRettificate (
	BilancioID int NOT NULL,
	Conto nvarchar(20) NOT NULL,
	Sottoconto nvarchar(20) NOT NULL,
	Importo decimal(19,5) NULL,
	ImportoSD decimal(19,5) NULL,
	Percentuale decimal(19,5) NULL,
	CONSTRAINT PK_BilanciRigheRettificate PRIMARY KEY (BilancioID, Conto, Sottoconto)
)

CREATE TABLE [<Database Name>].dbo.BilanciRigheTemp (
	BilancioID int NULL,
	Conto nvarchar(20) NOT NULL,
	Sottoconto nvarchar(20) NOT NULL,
	NaturaConto char(1) NULL,
	TipoConto char(1) NULL,
	Parametro int NULL,
	Importo decimal(19,5) NULL,
	ImportoSD decimal(19,5) NULL,
	Cambio decimal(19,8) NULL,
	Decimali int NULL,
	DecimaliSD int NULL,
	Percentuale decimal(19,5) NULL,
	Escludi char(1) NULL,
	Rettifiche char(1) NULL,
	Somma char(1) NULL,
	CodStile int NULL,
	ContoEsterno nvarchar(50) NULL,
	ColonnaStampa smallint NULL,
	GruppoStampa nvarchar(50) NULL,
	VediInConsolid char(1) NULL,
	StatoAggiornamento int NULL,
	CONSTRAINT PK_BilanciRigheTemp PRIMARY KEY (Conto, Sottoconto)
)

CREATE TABLE [<Database Name>].dbo.BilanciTraduzioniTemp (
	BilancioID int NULL,
	Conto nvarchar(20) NOT NULL,
	SottoConto nvarchar(20) NOT NULL,
	CodTraduzione int NOT NULL,
	Descrizione nvarchar(255) NULL,
	StatoAggiornamento int NULL,
	CONSTRAINT PK_BilanciTraduzioniTemp PRIMARY KEY (Conto, SottoConto, CodTraduzione)
)

CREATE TABLE [<Database Name>].dbo.BilanciFormuleTemp (
	BilancioID int NULL,
	Conto nvarchar(20) NOT NULL,
	SottoConto nvarchar(20) NOT NULL,
	Tipo int NOT NULL,
	Formula ntext NULL,
	StatoAggiornamento int NULL,
	CONSTRAINT PK_BilanciFormuleTemp PRIMARY KEY (Conto, SottoConto, Tipo)
)

CREATE TABLE [<Database Name>].dbo.BilanciTesteCapoGruppo (
	Codice int NOT NULL,
	Tipo int NOT NULL,
	DescBilancio nvarchar(255) NULL,
	CodStruttura int NULL,
	TipoCE int NULL,
	CodTradDef int NULL,
	Periodo int NULL,
	CodPrimaDivisa nvarchar(10) NULL,
	CodSecondaDivisa nvarchar(10) NULL,
	DecimaliContoPD int NULL,
	DecimaliSottocontoPD int NULL,
	DecimaliSottocontoSD int NULL,
	ArrotondaDatiBilancio char(1) NULL,
	Intercompany char(1) NULL,
	SommaIntercompany char(1) NULL,
	CONSTRAINT PK_BilanciTesteCapoGruppo PRIMARY KEY (Codice, Tipo)
)

CREATE TABLE [<Database Name>].dbo.BilanciRigheCapoGruppo (
	BilancioID int NOT NULL,
	Conto nvarchar(20) NOT NULL,
	Sottoconto nvarchar(20) NOT NULL,
	Tipo int NOT NULL,
	NaturaConto char(1) NULL,
	TipoConto char(1) NULL,
	Parametro int NULL,
	Importo decimal(19,5) NULL,
	ImportoSD decimal(19,5) NULL,
	Cambio decimal(19,8) NULL,
	Decimali int NULL,
	DecimaliSD int NULL,
	Percentuale decimal(19,5) NULL,
	Escludi char(1) NULL,
	Rettifiche char(1) NULL,
	Somma char(1) NULL,
	CodStile int NULL,
	ContoEsterno nvarchar(50) NULL,
	ColonnaStampa smallint NULL,
	GruppoStampa nvarchar(50) NULL,
	VediInConsolid char(1) NULL,
	CONSTRAINT PK_BilanciRigheCapoGruppo PRIMARY KEY (BilancioID, Conto, Sottoconto, Tipo)
)

CREATE TABLE [<Database Name>].dbo.BilanciTraduzioniCapoGruppo (
	BilancioID int NOT NULL,
	Conto nvarchar(20) NOT NULL,
	SottoConto nvarchar(20) NOT NULL,
	CodTraduzione int NOT NULL,
	Tipo int NOT NULL,
	Descrizione nvarchar(255) NULL,
	CONSTRAINT PK_BilanciTraduzioniCapoGruppo PRIMARY KEY (BilancioID, Conto, SottoConto, CodTraduzione, Tipo)
)

CREATE TABLE [<Database Name>].dbo.BilanciFormuleCapoGruppo (
	BilancioID int NOT NULL,
	Conto nvarchar(20) NOT NULL,
	SottoConto nvarchar(20) NOT NULL,
	Tipo int NOT NULL,
	Formula ntext NULL,
	CONSTRAINT PK_BilanciFormuleCapoGruppo PRIMARY KEY (BilancioID, Conto, SottoConto, Tipo)
)

CREATE TABLE [<Database Name>].dbo.BilanciRiclassifiche (
	Codice int NOT NULL,
	ContoSrc nvarchar(20) NOT NULL,
	SottocontoSrc nvarchar(20) NOT NULL,
	ContoDest nvarchar(20) NOT NULL,
	SottocontoDest nvarchar(20) NOT NULL,
	Segno smallint NULL,
	Regola smallint NULL,
	AppRegolaSuSottoConto char(1) NULL,
	CONSTRAINT PK_BilanciRiclassifiche PRIMARY KEY (Codice, ContoSrc, SottocontoSrc, ContoDest, SottocontoDest)
)

CREATE TABLE [<Database Name>].dbo.BilanciCambi (
	BilancioID int NOT NULL,
	Operatore char(1) NULL,
	CambioAP decimal(19,8) NULL,
	CambioN decimal(19,8) NULL,
	CambioE decimal(19,8) NULL,
	CambioO decimal(19,8) NULL,
	CONSTRAINT PK_BilanciCambi PRIMARY KEY (BilancioID)
)

CREATE TABLE [<Database Name>].dbo.BilanciMemo (
	Codice int NOT NULL,
	NotaID int NULL,
	Contenuto ntext NULL,
	CONSTRAINT PK_BilanciMemo PRIMARY KEY (Codice)
)

CREATE TABLE [<Database Name>].dbo.BilanciDatiBilancio (
	BilancioID int NOT NULL,
	DatiBilancioID int NOT NULL,
	CONSTRAINT PK_BilanciDatiBilancio PRIMARY KEY (BilancioID, DatiBilancioID)
)

CREATE TABLE [<Database Name>].dbo.BilanciDatiEsterni (
	BilancioID int NOT NULL,
	DatiEsterniID int NOT NULL,
	CONSTRAINT PK_BilanciDatiEsterni PRIMARY KEY (BilancioID, DatiEsterniID)
)

CREATE TABLE [<Database Name>].dbo.BilanciDatiExtra (
	BilancioID int NOT NULL,
	DatiExtraID int NOT NULL,
	CONSTRAINT PK_BilanciDatiExtra PRIMARY KEY (BilancioID, DatiExtraID)
)

CREATE TABLE [<Database Name>].dbo.BilanciDatiTabelle (
	BilancioID int NOT NULL,
	DatiTabelleID int NOT NULL,
	CodInternoTab nvarchar(50) NOT NULL,
	CONSTRAINT PK_BilanciDatiTabelle PRIMARY KEY (BilancioID, DatiTabelleID, CodInternoTab)
)

CREATE TABLE [<Database Name>].dbo.DatiBilancio (
	CodDefinizione int NOT NULL,
	CodInterno int NOT NULL,
	CodConto nvarchar(50) NULL,
	Descrizione nvarchar(255) NULL,
	Importo decimal(19,5) NULL,
	SocietaExt nvarchar(50) NULL,
	CONSTRAINT PK_DatiBilancio PRIMARY KEY (CodDefinizione, CodInterno)
)

CREATE TABLE [<Database Name>].dbo.DatiBilancioSospesi (
	CodDefinizione int NOT NULL,
	CodConto nvarchar(50) NOT NULL,
	SocietaExt nvarchar(50) NOT NULL,
	Riferimento nvarchar(50) NOT NULL,
	Descrizione nvarchar(255) NULL,
	Importo decimal(19,5) NULL,
	CONSTRAINT PK_DatiBilancioSospesi PRIMARY KEY (CodDefinizione, CodConto, SocietaExt, Riferimento)
)

CREATE TABLE [<Database Name>].dbo.DatiEsterni (
	CodDefinizione int NOT NULL,
	CodTabella nvarchar(50) NOT NULL,
	PosRiga int NOT NULL,
	Colonna nvarchar(50) NOT NULL,
	Valore decimal(19,5) NULL,
	Testo nvarchar(255) NULL,
	CONSTRAINT PK_DatiEsterni PRIMARY KEY (CodDefinizione, CodTabella, PosRiga, Colonna)
)

CREATE TABLE [<Database Name>].dbo.DatiExtra (
	CodDefinizione int NOT NULL,
	CodInterno int NOT NULL,
	Codice nvarchar(100) NULL,
	Descrizione nvarchar(255) NULL,
	Valore decimal(19,5) NULL,
	Testo nvarchar(255) NULL,
	CONSTRAINT PK_DatiExtra PRIMARY KEY (CodDefinizione, CodInterno)
)

CREATE TABLE [<Database Name>].dbo.DatiEsterniErroriImp (
	CodDefinizione int NOT NULL,
	Riga int NOT NULL,
	CodiceErrore int NOT NULL,
	Descrizione nvarchar(255) NOT NULL,
	Importo decimal(19,5) NULL,
	TipoErrore int NULL,
	CONSTRAINT PK_DatiEsterniErroriImp PRIMARY KEY (CodDefinizione, Riga, CodiceErrore, Descrizione)
)

CREATE TABLE [<Database Name>].dbo.DatiExtErroriImp (
	CodDefinizione int NOT NULL,
	Riga int NOT NULL,
	CodiceErrore int NOT NULL,
	Descrizione nvarchar(255) NOT NULL,
	Importo decimal(19,5) NULL,
	TipoErrore int NULL,
	CONSTRAINT PK_DatiExtErroriImp PRIMARY KEY (CodDefinizione, Riga, CodiceErrore, Descrizione)
)

CREATE TABLE [<Database Name>].dbo.Trascodifica (
	CodiceBilancio int NOT NULL,
	ContoDatiBil nvarchar(50) NOT NULL,
	Conto nvarchar(20) NOT NULL,
	SottoConto nvarchar(20) NOT NULL,
	CapoConto char(1) NULL,
	Segno smallint NULL,
	Regola smallint NULL,
	AppRegolaSuSottoConto char(1) NULL,
	CodSocietaPoste int NULL,
	CONSTRAINT PK_Trascodifica PRIMARY KEY (CodiceBilancio, ContoDatiBil, Conto, SottoConto)
)

CREATE TABLE [<Database Name>].dbo.RegoleAggregazione (
	BilancioID int NOT NULL,
	CodAzienda int NOT NULL,
	CodBilancio int NOT NULL,
	TipoFiltro int NULL,
	Filtro nvarchar(255) NULL,
	Fattore decimal(19,8) NULL,
	CONSTRAINT PK_RegoleAggregazione PRIMARY KEY (BilancioID, CodAzienda, CodBilancio)
)

CREATE TABLE [<Database Name>].dbo.Intercompany (
	BilancioID int NOT NULL,
	Conto nvarchar(20) NOT NULL,
	Sottoconto nvarchar(20) NOT NULL,
	TipoConto char(1) NULL,
	AziendaSrcID int NOT NULL,
	AziendaDestID int NOT NULL,
	TipoIntercompany int NOT NULL,
	Origine int NULL,
	DiArea char(1) NULL,
	Escludi char(1) NULL,
	Importo decimal(19,5) NULL,
	ImportoSD decimal(19,5) NULL,
	ImportoRettificheD decimal(19,5) NULL,
	ImportoRettificheA decimal(19,5) NULL,
	DivisaID nvarchar(10) NULL,
	ImportoInValuta decimal(19,5) NULL,
	PercCompetenza decimal(19,5) NULL,
	DescrRettificaImporto nvarchar(255) NULL,
	RettificaImporto decimal(19,5) NULL,
	CONSTRAINT PK_Intercompany PRIMARY KEY (BilancioID, Conto, Sottoconto, AziendaSrcID, AziendaDestID, TipoIntercompany)
)

CREATE TABLE [<Database Name>].dbo.RettificheTeste (
	BilancioID int NOT NULL,
	Numero int NOT NULL,
	Tipo int NULL,
	Descrizione nvarchar(255) NULL,
	TotaleDare decimal(19,5) NULL,
	TotaleAvere decimal(19,5) NULL,
	EffettoSuPN decimal(19,5) NULL,
	EffettoSuU decimal(19,5) NULL,
	EffettoSuPNTotale decimal(19,5) NULL,
	EffettoSuUTotale decimal(19,5) NULL,
	Abilita char(1) NULL,
	Note ntext NULL,
	CONSTRAINT PK_RettificheTeste PRIMARY KEY (BilancioID, Numero)
)

CREATE TABLE [<Database Name>].dbo.RettificheRighe (
	Codice int NOT NULL,
	BilancioID int NULL,
	Numero int NULL,
	Conto nvarchar(20) NULL,
	Sottoconto nvarchar(20) NULL,
	TipoConto char(1) NULL,
	Dare decimal(19,5) NULL,
	Avere decimal(19,5) NULL,
	Escludi char(1) NULL,
	CodAziendaDa int NULL,
	CodAziendaA int NULL,
	Note ntext NULL,
	CONSTRAINT PK_RettificheRighe PRIMARY KEY (Codice)
)

CREATE TABLE [<Database Name>].dbo.CambioStoricoTeste (
	Codice int NOT NULL,
	AziendaID int NULL,
	StrutturaBilancioID int NULL,
	PrimaDivisaID nvarchar(10) NULL,
	SecondaDivisaID nvarchar(10) NULL,
	CONSTRAINT PK_CambioStoricoTeste PRIMARY KEY (Codice)
)

CREATE TABLE [<Database Name>].dbo.CambioStoricoMasterRow (
	Codice int NOT NULL,
	Conto nvarchar(20) NOT NULL,
	Sottoconto nvarchar(20) NOT NULL,
	CONSTRAINT PK_CambioStoricoMasterRow PRIMARY KEY (Codice, Conto, Sottoconto)
)

CREATE TABLE [<Database Name>].dbo.CambioStoricoRighe (
	Codice int NOT NULL,
	Conto nvarchar(20) NOT NULL,
	Sottoconto nvarchar(20) NOT NULL,
	PeriodoID int NOT NULL,
	Importo decimal(19,5) NULL,
	Operatore char(1) NULL,
	Cambio decimal(19,8) NULL,
	Valore decimal(19,5) NULL,
	ImportoPD decimal(19,5) NULL,
	ImportoSD decimal(19,5) NULL,
	CONSTRAINT PK_CambioStoricoRighe PRIMARY KEY (Codice, Conto, Sottoconto, PeriodoID)
)

CREATE TABLE [<Database Name>].dbo.ParametriTerziPart (
	CodHolding int NOT NULL,
	CodPeriodo int NOT NULL,
	CodCapoArea int NOT NULL,
	CodAzienda int NOT NULL,
	CONSTRAINT PK_ParametriTerziPart PRIMARY KEY (CodHolding, CodPeriodo, CodCapoArea, CodAzienda)
)

CREATE TABLE [<Database Name>].dbo.ParametriTerziPartContiDiffCons (
	CodHolding int NOT NULL,
	CodPeriodo int NOT NULL,
	CodAzienda int NOT NULL,
	CodAzPartecipata int NOT NULL,
	Conto nvarchar(20) NOT NULL,
	Sottoconto nvarchar(20) NOT NULL,
	CONSTRAINT PK_ParametriTerziPartContiDiffCons PRIMARY KEY (CodHolding, CodPeriodo, CodAzienda, CodAzPartecipata, Conto, Sottoconto)
)

CREATE TABLE [<Database Name>].dbo.ParametriTerziPartContiEsclusi (
	CodHolding int NOT NULL,
	CodPeriodo int NOT NULL,
	CodCapoArea int NOT NULL,
	CodAzienda int NOT NULL,
	Conto nvarchar(20) NOT NULL,
	Sottoconto nvarchar(20) NOT NULL,
	CONSTRAINT PK_ParametriTerziPartContiEsclusi PRIMARY KEY (CodHolding, CodPeriodo, CodCapoArea, CodAzienda, Conto, Sottoconto)
)

CREATE TABLE [<Database Name>].dbo.ParametriTerziPartContiPartecip (
	CodHolding int NOT NULL,
	CodPeriodo int NOT NULL,
	CodAzienda int NOT NULL,
	CodAzPartecipata int NOT NULL,
	CodAzProprietaria int NOT NULL,
	Conto nvarchar(20) NOT NULL,
	Sottoconto nvarchar(20) NOT NULL,
	CONSTRAINT PK_ParametriTerziPartContiPartecip PRIMARY KEY (CodHolding, CodPeriodo, CodAzienda, CodAzPartecipata, CodAzProprietaria, Conto, Sottoconto)
)

CREATE TABLE [<Database Name>].dbo.PercPossesso (
	CodHolding int NOT NULL,
	CodPeriodo int NOT NULL,
	CodAzienda int NOT NULL,
	CodAzPosseduta int NOT NULL,
	Percentuale decimal(19,5) NULL,
	CONSTRAINT PK_PercPossesso PRIMARY KEY (CodHolding, CodPeriodo, CodAzienda, CodAzPosseduta)
)

CREATE TABLE [<Database Name>].dbo.StruttureHolding (
	CodHolding int NOT NULL,
	CodPeriodo int NOT NULL,
	CodStrutturaBilConsolidamento int NULL,
	CONSTRAINT PK_StruttureHolding PRIMARY KEY (CodHolding, CodPeriodo)
)

CREATE TABLE [<Database Name>].dbo.Nota (
	Codice int NOT NULL,
	Descrizione nvarchar(255) NULL,
	CodEntitaColl int NULL,
	NomeFile nvarchar(255) NULL,
	Tipo int NULL,
	TipoBilRif smallint NULL,
	DivisaTabRif smallint NULL,
	CodNotaColl int NULL,
	BilancioID int NULL,
	CONSTRAINT PK_Nota PRIMARY KEY (Codice)
)

CREATE TABLE [<Database Name>].dbo.NotaCapitoli (
	NotaID int NOT NULL,
	Capitolo nvarchar(50) NOT NULL,
	Descrizione nvarchar(255) NULL,
	CONSTRAINT PK_NotaCapitoli PRIMARY KEY (NotaID, Capitolo)
)

CREATE TABLE [<Database Name>].dbo.TabelleTesta (
	Codice int NOT NULL,
	CodInterno nvarchar(50) NULL,
	CodEntitaColl int NULL,
	Descrizione nvarchar(255) NULL,
	Tipo int NULL,
	Natura int NULL,
	NumRighe int NULL,
	NumColonne int NULL,
	Larghezza int NULL,
	Stile int NULL,
	RiduzioneCifre int NULL,
	TraduzioneDefault int NULL,
	CodEsterno nvarchar(50) NULL,
	TracciatoID int NULL,
	Sequenza int NULL,
	TipoVisibilita int NULL,
	TipoBilRif smallint NULL,
	AltezzaRighe int NULL,
	RuotaInStampa char(1) NULL,
	EtichettaMax int NULL,
	CONSTRAINT PK_TabelleTesta PRIMARY KEY (Codice)
)

CREATE TABLE [<Database Name>].dbo.TabelleRigheCol (
	Codice int NOT NULL,
	Tipo char(1) NOT NULL,
	Posizione int NOT NULL,
	CodStile int NULL,
	Dimensione int NULL,
	NumeroDecimali int NULL,
	Sezione int NULL,
	TipoVisibilita int NULL,
	TipoContenuto smallint NULL,
	IndiceOrdinamento int NULL,
	AppCambioRidDec char(1) NULL,
	Bordo int NULL,
	Allineamento smallint NULL,
	CONSTRAINT PK_TabelleRigheCol PRIMARY KEY (Codice, Tipo, Posizione)
)

CREATE TABLE [<Database Name>].dbo.TabelleCelle (
	Codice int NOT NULL,
	PosRiga int NOT NULL,
	PosCol smallint NOT NULL,
	TipoContenuto smallint NULL,
	CodStile int NULL,
	NumeroDecimali int NULL,
	AppCambioRidDec char(1) NULL,
	Bordo int NULL,
	Allineamento smallint NULL,
	CONSTRAINT PK_TabelleCelle PRIMARY KEY (Codice, PosRiga, PosCol)
)

CREATE TABLE [<Database Name>].dbo.TabelleCelleContNum (
	Codice int NOT NULL,
	PosRiga int NOT NULL,
	PosCol smallint NOT NULL,
	Valore1 decimal(19,5) NULL,
	Valore2 decimal(19,5) NULL,
	CONSTRAINT PK_TabelleCelleContNum PRIMARY KEY (Codice, PosRiga, PosCol)
)

CREATE TABLE [<Database Name>].dbo.TabelleCelleContTesto (
	Codice int NOT NULL,
	PosRiga int NOT NULL,
	PosCol smallint NOT NULL,
	CodTraduzione int NOT NULL,
	Contenuto ntext NULL,
	CONSTRAINT PK_TabelleCelleContTesto PRIMARY KEY (Codice, PosRiga, PosCol, CodTraduzione)
)

CREATE TABLE [<Database Name>].dbo.TabelleCelleForm (
	Codice int NOT NULL,
	PosRiga int NOT NULL,
	PosCol smallint NOT NULL,
	TipoFormula int NOT NULL,
	Formula ntext NULL,
	CONSTRAINT PK_TabelleCelleForm PRIMARY KEY (Codice, PosRiga, PosCol, TipoFormula)
)

CREATE TABLE [<Database Name>].dbo.TabelleCelleUnione (
	Codice int NOT NULL,
	PosRiga int NOT NULL,
	PosCol smallint NOT NULL,
	Larghezza int NULL,
	Lunghezza int NULL,
	CONSTRAINT PK_TabelleCelleUnione PRIMARY KEY (Codice, PosRiga, PosCol)
)

CREATE TABLE [<Database Name>].dbo.TabelleCelleEtichette (
	Codice int NOT NULL,
	PosRiga int NOT NULL,
	PosCol smallint NOT NULL,
	Etichetta nvarchar(50) NULL,
	CONSTRAINT PK_TabelleCelleEtichette PRIMARY KEY (Codice, PosRiga, PosCol)
)

CREATE TABLE [<Database Name>].dbo.TabelleCelleContNumRettifiche (
	Codice int NOT NULL,
	PosRiga int NOT NULL,
	PosCol smallint NOT NULL,
	Numero int NOT NULL,
	Valore1 decimal(19,5) NULL,
	Valore2 decimal(19,5) NULL,
	CONSTRAINT PK_TabelleCelleContNumRettifiche PRIMARY KEY (Codice, PosRiga, PosCol, Numero)
)

CREATE TABLE [<Database Name>].dbo.TabelleCelleHolding (
	Codice int NOT NULL,
	PosRiga int NOT NULL,
	PosCol smallint NOT NULL,
	TipoEntitaRif int NOT NULL,
	CodEntitaRif int NOT NULL,
	Etichetta nvarchar(50) NULL,
	CONSTRAINT PK_TabelleCelleHolding PRIMARY KEY (Codice, PosRiga, PosCol, TipoEntitaRif, CodEntitaRif)
)

CREATE TABLE [<Database Name>].dbo.TabelleCelleHoldingRettifiche (
	Codice int NOT NULL,
	PosRiga int NOT NULL,
	PosCol smallint NOT NULL,
	Numero int NOT NULL,
	Valore1 decimal(19,5) NULL,
	Valore2 decimal(19,5) NULL,
	CONSTRAINT PK_TabelleCelleHoldingRettifiche PRIMARY KEY (Codice, PosRiga, PosCol, Numero)
)

CREATE TABLE [<Database Name>].dbo.TabelleCelleFormHolding (
	Codice int NOT NULL,
	PosRiga int NOT NULL,
	PosCol smallint NOT NULL,
	TipoFormula int NOT NULL,
	TipoEntitaRif int NOT NULL,
	CodEntitaRif int NOT NULL,
	Formula ntext NULL,
	CONSTRAINT PK_TabelleCelleFormHolding PRIMARY KEY (Codice, PosRiga, PosCol, TipoFormula, TipoEntitaRif, CodEntitaRif)
)

CREATE TABLE [<Database Name>].dbo.TabelleTassonomieNI (
	Codice int NOT NULL,
	CodTassonomia int NOT NULL,
	ID int NOT NULL,
	TassonomiaID nvarchar(255) NOT NULL,
	CodStruttura int NULL,
	ColonnaOffset int NULL,
	CONSTRAINT PK_TabelleTassonomieNI PRIMARY KEY (Codice, CodTassonomia, ID, TassonomiaID)
)

CREATE TABLE [<Database Name>].dbo.TabelleCelleTassonomieNI (
	Codice int NOT NULL,
	PosRiga int NOT NULL,
	PosCol smallint NOT NULL,
	CodTassonomia int NULL,
	ID int NULL,
	TassonomiaID nvarchar(255) NULL,
	CONSTRAINT PK_TabelleCelleTassonomieNI PRIMARY KEY (Codice, PosRiga, PosCol)
)

CREATE TABLE [<Database Name>].dbo.TabelleCelleTassonomieNITrad (
	CodTassonomia int NOT NULL,
	ID int NOT NULL,
	TassonomiaID nvarchar(255) NOT NULL,
	PosRiga int NOT NULL,
	PosCol smallint NOT NULL,
	CodTraduzione int NOT NULL,
	Descrizione nvarchar(255) NULL,
	CONSTRAINT PK_TabelleCelleTassonomieNITrad PRIMARY KEY (CodTassonomia, ID, TassonomiaID, PosRiga, PosCol, CodTraduzione)
)

CREATE TABLE [<Database Name>].dbo.XBRLTassonomieTeste (
	Codice int NOT NULL,
	DescTassonomia nvarchar(255) NULL,
	Descrizione nvarchar(255) NULL,
	Versione nvarchar(50) NULL,
	Tipo nvarchar(50) NULL,
	TipoDati int NULL,
	CodTradDef int NULL,
	Tassonomia nvarchar(100) NULL,
	NameSpace nvarchar(255) NULL,
	DataRilascio datetime NULL,
	Unit nvarchar(50) NULL,
	NomeFileSchema nvarchar(255) NULL,
	CONSTRAINT PK_XBRLTassonomieTeste PRIMARY KEY (Codice)
)

CREATE TABLE [<Database Name>].dbo.XBRLTassonomieSezioni (
	SezioneID int NOT NULL,
	Ordine int NULL,
	Descrizione nvarchar(255) NULL,
	CONSTRAINT PK_XBRLTassonomieSezioni PRIMARY KEY (SezioneID)
)

CREATE TABLE [<Database Name>].dbo.XBRLTassonomieRighe (
	Codice int NOT NULL,
	TassonomiaID nvarchar(255) NOT NULL,
	Descrizione nvarchar(255) NULL,
	Ordine int NULL,
	TipoDati int NULL,
	TipoContenuto char(1) NULL,
	TipoConto nvarchar(20) NULL,
	TipoPeriodo nvarchar(20) NULL,
	AnagraficaAssociata nvarchar(50) NULL,
	CONSTRAINT PK_XBRLTassonomieRighe PRIMARY KEY (Codice, TassonomiaID)
)

CREATE TABLE [<Database Name>].dbo.XBRLTassonomieRigheTrad (
	Codice int NOT NULL,
	TassonomiaID nvarchar(255) NOT NULL,
	CodTraduzione int NOT NULL,
	Descrizione nvarchar(1000) NULL,
	ID int NOT NULL,
	CONSTRAINT PK_XBRLTassonomieRigheTrad PRIMARY KEY (Codice, ID, TassonomiaID, CodTraduzione)
)

CREATE TABLE [<Database Name>].dbo.XBRLTassonomieRigheNI (
	Codice int NOT NULL,
	ID int NOT NULL,
	TassonomiaID nvarchar(255) NOT NULL,
	Sezione int NULL,
	Tipo nvarchar(50) NULL,
	Link nvarchar(255) NULL,
	TipoProspetto nvarchar(50) NULL,
	CodiceProspetto nvarchar(50) NULL,
	TipoPeriodo nvarchar(20) NULL,
	PeriodoRiferimento nvarchar(20) NULL,
	Sequenza int NULL,
	TipoContenuto char(1) NULL,
	CONSTRAINT PK_XBRLTassonomieRigheNI PRIMARY KEY (Codice, ID, TassonomiaID)
)

CREATE TABLE [<Database Name>].dbo.XBRLTassonomieRigheForm (
	Codice int NOT NULL,
	TassonomiaIDRisultato nvarchar(255) NOT NULL,
	TassonomiaID nvarchar(255) NOT NULL,
	Peso int NULL,
	CONSTRAINT PK_XBRLTassonomieRigheForm PRIMARY KEY (Codice, TassonomiaIDRisultato, TassonomiaID)
)

CREATE TABLE [<Database Name>].dbo.XBRLTassonomieProspetti (
	Codice int NOT NULL,
	ID int NOT NULL,
	TassonomiaID nvarchar(255) NOT NULL,
	Descrizione nvarchar(255) NULL,
	CONSTRAINT PK_XBRLTassonomieProspetti PRIMARY KEY (Codice, ID, TassonomiaID)
)

CREATE TABLE [<Database Name>].dbo.XBRLTassonomieDatiAnagrafici (
	AziendaID int NOT NULL,
	Codice int NOT NULL,
	TassonomiaID nvarchar(255) NOT NULL,
	TipoContenuto char(1) NULL,
	Valore nvarchar(255) NULL,
	CONSTRAINT PK_XBRLTassonomieDatiAnagrafici PRIMARY KEY (AziendaID, Codice, TassonomiaID)
)

CREATE TABLE [<Database Name>].dbo.XBRLNotaRighe (
	NotaID int NOT NULL,
	CodTassonomia int NOT NULL,
	ID int NOT NULL,
	TassonomiaID nvarchar(255) NOT NULL,
	Colonna int NOT NULL,
	Sezione int NULL,
	TipoTassonomia nvarchar(50) NULL,
	Link nvarchar(255) NULL,
	Contenuto ntext NULL,
	LinkTabella nvarchar(50) NULL,
	TipoProspetto nvarchar(50) NULL,
	UsaValoriManuali char(1) NULL,
	TipoValore int NULL,
	TipoPeriodo nvarchar(20) NULL,
	PeriodoRiferimento nvarchar(20) NULL,
	CONSTRAINT PK_XBRLNotaRighe PRIMARY KEY (NotaID, CodTassonomia, ID, TassonomiaID, Colonna)
)

CREATE TABLE [<Database Name>].dbo.XBRLTabelleCelle (
	NotaID int NOT NULL,
	CodTassonomia int NOT NULL,
	ID int NOT NULL,
	TassonomiaID nvarchar(255) NOT NULL,
	CodInterno nvarchar(50) NOT NULL,
	PosRiga int NOT NULL,
	PosCol smallint NOT NULL,
	CONSTRAINT PK_XBRLTabelleCelle PRIMARY KEY (NotaID, CodTassonomia, ID, TassonomiaID, CodInterno, PosRiga, PosCol)
)

<END_SECTION>

<START_SECTION_CONTINUE_ON_ERROR> Record Rettifiche

INSERT INTO [<Database Name>].dbo.RettificheTipi (Tipo, Descrizione, StileID) VALUES (0, 'Scrittura di giro scorte', NULL)

INSERT INTO [<Database Name>].dbo.RettificheTipi (Tipo, Descrizione, StileID) VALUES (1, 'Rettifica di bilancio', NULL)

INSERT INTO [<Database Name>].dbo.RettificheTipi (Tipo, Descrizione, StileID) VALUES (2, 'Eliminazione partite reciproche', NULL)

INSERT INTO [<Database Name>].dbo.RettificheTipi (Tipo, Descrizione, StileID) VALUES (3, 'Riclassifica', NULL)

INSERT INTO [<Database Name>].dbo.RettificheTipi (Tipo, Descrizione, StileID) VALUES (8, 'Conti d''ordine', NULL)

INSERT INTO [<Database Name>].dbo.RettificheTipi (Tipo, Descrizione, StileID) VALUES (100, 'Storno intercompany', NULL)

INSERT INTO [<Database Name>].dbo.RettificheTipi (Tipo, Descrizione, StileID) VALUES (101, 'Storno intercompany conti d''ordine', NULL)

INSERT INTO [<Database Name>].dbo.RettificheTipiTraduzioni (Tipo, CodLingua, Descrizione) VALUES (0, 1, 'Scrittura di giro scorte')

INSERT INTO [<Database Name>].dbo.RettificheTipiTraduzioni (Tipo, CodLingua, Descrizione) VALUES (1, 1, 'Rettifica di bilancio')

INSERT INTO [<Database Name>].dbo.RettificheTipiTraduzioni (Tipo, CodLingua, Descrizione) VALUES (2, 1, 'Eliminazione partite reciproche')

INSERT INTO [<Database Name>].dbo.RettificheTipiTraduzioni (Tipo, CodLingua, Descrizione) VALUES (3, 1, 'Riclassifica')

INSERT INTO [<Database Name>].dbo.RettificheTipiTraduzioni (Tipo, CodLingua, Descrizione) VALUES (8, 1, 'Conti d''ordine')

INSERT INTO [<Database Name>].dbo.RettificheTipiTraduzioni (Tipo, CodLingua, Descrizione) VALUES (100, 1, 'Storno intercompany')

INSERT INTO [<Database Name>].dbo.RettificheTipiTraduzioni (Tipo, CodLingua, Descrizione) VALUES (101, 1, 'Storno intercompany conti d''ordine')

INSERT INTO [<Database Name>].dbo.RettificheTipiTraduzioni (Tipo, CodLingua, Descrizione) VALUES (0, 2, 'Inventory entry')

INSERT INTO [<Database Name>].dbo.RettificheTipiTraduzioni (Tipo, CodLingua, Descrizione) VALUES (1, 2, 'Balance adjustment')

INSERT INTO [<Database Name>].dbo.RettificheTipiTraduzioni (Tipo, CodLingua, Descrizione) VALUES (2, 2, 'Elimination of reciprocal items')

INSERT INTO [<Database Name>].dbo.RettificheTipiTraduzioni (Tipo, CodLingua, Descrizione) VALUES (3, 2, 'Reclassification')

INSERT INTO [<Database Name>].dbo.RettificheTipiTraduzioni (Tipo, CodLingua, Descrizione) VALUES (8, 2, 'Memorandum accounts')

INSERT INTO [<Database Name>].dbo.RettificheTipiTraduzioni (Tipo, CodLingua, Descrizione) VALUES (100, 2, 'Intercompany elimination')

INSERT INTO [<Database Name>].dbo.RettificheTipiTraduzioni (Tipo, CodLingua, Descrizione) VALUES (101, 2, 'Intercompany memorandum elimination')

INSERT INTO [<Database Name>].dbo.RettificheGruppi (Tipo, Gruppo) VALUES (0, 0)

INSERT INTO [<Database Name>].dbo.RettificheGruppi (Tipo, Gruppo) VALUES (0, 5)

INSERT INTO [<Database Name>].dbo.RettificheGruppi (Tipo, Gruppo) VALUES (1, 0)

INSERT INTO [<Database Name>].dbo.RettificheGruppi (Tipo, Gruppo) VALUES (1, 5)

INSERT INTO [<Database Name>].dbo.RettificheGruppi (Tipo, Gruppo) VALUES (2, 0)

INSERT INTO [<Database Name>].dbo.RettificheGruppi (Tipo, Gruppo) VALUES (2, 5)

INSERT INTO [<Database Name>].dbo.RettificheGruppi (Tipo, Gruppo) VALUES (3, 0)

INSERT INTO [<Database Name>].dbo.RettificheGruppi (Tipo, Gruppo) VALUES (3, 5)

INSERT INTO [<Database Name>].dbo.RettificheGruppi (Tipo, Gruppo) VALUES (8, 4)

INSERT INTO [<Database Name>].dbo.RettificheGruppi (Tipo, Gruppo) VALUES (8, 5)

INSERT INTO [<Database Name>].dbo.RettificheGruppi (Tipo, Gruppo) VALUES (100, 6)

INSERT INTO [<Database Name>].dbo.RettificheGruppi (Tipo, Gruppo) VALUES (101, 7)

<END_SECTION>

<START_SECTION_EXIT_ON_ERROR> Crea Tabelle Archivi Base

CREATE TABLE [<Database Name>].dbo.Utenti (
	UserID int NOT NULL,
	UserName nvarchar(50) NULL,
	Password nvarchar(50) NULL,
	EntitaLocale char(1) NULL,
	CONSTRAINT PK_Utenti PRIMARY KEY (UserID)
)

CREATE TABLE [<Database Name>].dbo.Utenti_ACL (
	CodApp int NOT NULL,
	UserId int NOT NULL,
	GruppoID int NULL,
	Area char(1) NULL,
	CONSTRAINT PK_Utenti_ACL PRIMARY KEY (CodApp, UserId)
)

CREATE TABLE [<Database Name>].dbo.Gruppi (
	CodApp int NOT NULL,
	GruppoID int NOT NULL,
	Codice int NULL,
	Gruppo nvarchar(50) NULL,
	Descrizione nvarchar(255) NULL,
	CONSTRAINT PK_Gruppi PRIMARY KEY (CodApp, GruppoID)
)

CREATE TABLE [<Database Name>].dbo.GruppiMenu (
	CodApp int NOT NULL,
	GruppoID int NOT NULL,
	MenuID int NULL,
	CONSTRAINT PK_GruppiMenu PRIMARY KEY (CodApp, GruppoID)
)

CREATE TABLE [<Database Name>].dbo.Menu (
	MenuID int NOT NULL,
	MenuItem int NOT NULL,
	ItemParent int NULL,
	ItemType int NULL,
	Name varchar(50) NULL,
	MenuCaption nvarchar(100) NULL,
	MenuItemOrder int NULL,
	Enabled char(1) NULL,
	BeginGroup char(1) NULL,
	CONSTRAINT PK_Menu PRIMARY KEY (MenuID, MenuItem)
)

CREATE TABLE [<Database Name>].dbo.MenuDefs (
	MenuID int NOT NULL,
	ItemIndex int NOT NULL,
	ItemParent int NULL,
	ItemType int NULL,
	MenuCaption nvarchar(100) NULL,
	MenuItemOrder int NULL,
	Enabled char(1) NULL,
	BeginGroup char(1) NULL,
	CONSTRAINT PK_MenuDefs PRIMARY KEY (MenuID, ItemIndex)
)

CREATE TABLE [<Database Name>].dbo.UtentiConfigurazioni (
	CodApp int NOT NULL,
	UserID int NOT NULL,
	HoldingID int NULL,
	AziendaID int NULL,
	PeriodoA int NULL,
	MeseA int NULL,
	EsercizioA int NULL,
	PeriodoB int NULL,
	MeseB int NULL,
	EsercizioB int NULL,
	PeriodoC int NULL,
	MeseC int NULL,
	EsercizioC int NULL,
	PeriodoD int NULL,
	PeriodoE int NULL,
	CONSTRAINT PK_UtentiConfigurazioni PRIMARY KEY (CodApp, UserID)
)

CREATE TABLE [<Database Name>].dbo.UtentiAziende (
	UserID int NOT NULL,
	AziendaID int NOT NULL,
	CONSTRAINT PK_UtentiAziende PRIMARY KEY (UserID, AziendaID)
)

CREATE TABLE [<Database Name>].dbo.UtentiStrutture (
	UserID int NOT NULL,
	StrutturaID int NOT NULL,
	CONSTRAINT PK_UtentiStrutture PRIMARY KEY (UserID, StrutturaID)
)

CREATE TABLE [<Database Name>].dbo.Configurazione (
	CodApp int NOT NULL,
	Path nvarchar(255) NULL,
	PathBackup nvarchar(255) NULL,
	CriterioArrotondamento int NULL,
	DBCapoGruppo char(1) NULL,
	EsportazioneExtra char(1) NULL,
	VersioneDB varchar(20) NULL,
	VersionePRG varchar(20) NULL,
	CONSTRAINT PK_Configurazione PRIMARY KEY (CodApp)
)

CREATE TABLE [<Database Name>].dbo.Contatori (
	ID int NOT NULL,
	Valore int NULL,
	Descrizione nvarchar(100) NULL,
	CONSTRAINT PK_Contatori PRIMARY KEY (ID)
)

CREATE TABLE [<Database Name>].dbo.Contatori_Modifica_Tabella (
	TabellaID int NOT NULL,
	Valore int NULL,
	Descrizione nvarchar(100) NULL,
	CONSTRAINT PK_Contatori_Modifica_Tabella PRIMARY KEY (TabellaID)
)

<END_SECTION>

<START_SECTION_CONTINUE_ON_ERROR> Record Archivi Base

INSERT INTO [<Database Name>].dbo.Gruppi (CodApp, GruppoID, Codice, Gruppo, Descrizione) VALUES (0, 0, 0, 'Administrators', 'Amministratori')

INSERT INTO [<Database Name>].dbo.Gruppi (CodApp, GruppoID, Codice, Gruppo, Descrizione) VALUES (0, 1, 1, 'Users', 'Utenti')

INSERT INTO [<Database Name>].dbo.Gruppi (CodApp, GruppoID, Codice, Gruppo, Descrizione) VALUES (0, 2, 2, 'Power_Users', 'Utenti avanzati')

INSERT INTO [<Database Name>].dbo.Utenti (UserID, UserName, Password, EntitaLocale) VALUES (1, 'admin', 'admin', 'T')

INSERT INTO [<Database Name>].dbo.Utenti_ACL (CodApp, UserId, GruppoID, Area) VALUES (27, 1, 0, 'T')

INSERT INTO [<Database Name>].dbo.Utenti_ACL (CodApp, UserId, GruppoID, Area) VALUES (3, 1, 0, 'T')

INSERT INTO [<Database Name>].dbo.Utenti_ACL (CodApp, UserId, GruppoID, Area) VALUES (9, 1, 0, 'T')

INSERT INTO [<Database Name>].dbo.GruppiMenu (CodApp, GruppoID, MenuID) VALUES (27, 0, 1)

INSERT INTO [<Database Name>].dbo.GruppiMenu (CodApp, GruppoID, MenuID) VALUES (27, 1, 1)

INSERT INTO [<Database Name>].dbo.GruppiMenu (CodApp, GruppoID, MenuID) VALUES (27, 2, 1)

INSERT INTO [<Database Name>].dbo.GruppiMenu (CodApp, GruppoID, MenuID) VALUES (3, 0, 2)

INSERT INTO [<Database Name>].dbo.GruppiMenu (CodApp, GruppoID, MenuID) VALUES (3, 1, 2)

INSERT INTO [<Database Name>].dbo.GruppiMenu (CodApp, GruppoID, MenuID) VALUES (3, 2, 2)

INSERT INTO [<Database Name>].dbo.UtentiConfigurazioni (CodApp, UserID, HoldingID, AziendaID, PeriodoA, MeseA, EsercizioA, PeriodoB, MeseB, EsercizioB, PeriodoC, MeseC, EsercizioC, PeriodoD, PeriodoE) VALUES (27, 1, -1, -1, -1, -1, -1, -1, -1, -1, -1, -1, -1, -1, -1)

INSERT INTO [<Database Name>].dbo.UtentiConfigurazioni (CodApp, UserID, HoldingID, AziendaID, PeriodoA, MeseA, EsercizioA, PeriodoB, MeseB, EsercizioB, PeriodoC, MeseC, EsercizioC, PeriodoD, PeriodoE) VALUES (3, 1, -1, -1, -1, -1, -1, -1, -1, -1, -1, -1, -1, -1, -1)

INSERT INTO [<Database Name>].dbo.UtentiConfigurazioni (CodApp, UserID, HoldingID, AziendaID, PeriodoA, MeseA, EsercizioA, PeriodoB, MeseB, EsercizioB, PeriodoC, MeseC, EsercizioC, PeriodoD, PeriodoE) VALUES (9, 1, -1, -1, -1, -1, -1, -1, -1, -1, -1, -1, -1, -1, -1)

INSERT INTO [<Database Name>].dbo.Configurazione (CodApp, Path, PathBackup, CriterioArrotondamento, DBCapoGruppo, EsportazioneExtra, VersioneDB, VersionePRG) VALUES (27, '.', NULL, 0, 'T', 'F', '1.0.0', NULL)

INSERT INTO [<Database Name>].dbo.Configurazione (CodApp, Path, PathBackup, CriterioArrotondamento, DBCapoGruppo, EsportazioneExtra, VersioneDB, VersionePRG) VALUES (3, '.', NULL, 0, 'T', 'F', '1.0.0', NULL)

INSERT INTO [<Database Name>].dbo.Configurazione (CodApp, Path, PathBackup, CriterioArrotondamento, DBCapoGruppo, EsportazioneExtra, VersioneDB, VersionePRG) VALUES (9, '.', NULL, 0, 'T', 'F', '1.0.0', NULL)

INSERT INTO [<Database Name>].dbo.Contatori (ID, Valore, Descrizione) VALUES (1, 0, 'Definizione Dati')

INSERT INTO [<Database Name>].dbo.Contatori (ID, Valore, Descrizione) VALUES (2, 0, 'Strutture')

INSERT INTO [<Database Name>].dbo.Contatori (ID, Valore, Descrizione) VALUES (3, 0, 'Parametri Bilancio')

INSERT INTO [<Database Name>].dbo.Contatori (ID, Valore, Descrizione) VALUES (4, 0, 'Aziende')

INSERT INTO [<Database Name>].dbo.Contatori (ID, Valore, Descrizione) VALUES (5, 0, 'Periodi')

INSERT INTO [<Database Name>].dbo.Contatori (ID, Valore, Descrizione) VALUES (6, 0, 'Bilancio')

INSERT INTO [<Database Name>].dbo.Contatori (ID, Valore, Descrizione) VALUES (7, 0, 'Righe Rettifiche')

INSERT INTO [<Database Name>].dbo.Contatori (ID, Valore, Descrizione) VALUES (8, 2, 'Traduzioni')

INSERT INTO [<Database Name>].dbo.Contatori (ID, Valore, Descrizione) VALUES (9, 0, 'Tracciati Teste')

INSERT INTO [<Database Name>].dbo.Contatori (ID, Valore, Descrizione) VALUES (10, 0, 'Nota')

INSERT INTO [<Database Name>].dbo.Contatori (ID, Valore, Descrizione) VALUES (11, 0, 'Tabelle Teste')

INSERT INTO [<Database Name>].dbo.Contatori (ID, Valore, Descrizione) VALUES (12, 1, 'Utenti')

INSERT INTO [<Database Name>].dbo.Contatori (ID, Valore, Descrizione) VALUES (13, 0, 'Stile')

INSERT INTO [<Database Name>].dbo.Contatori (ID, Valore, Descrizione) VALUES (14, 1, 'Template')

INSERT INTO [<Database Name>].dbo.Contatori (ID, Valore, Descrizione) VALUES (16, 0, 'Riclassifiche')

INSERT INTO [<Database Name>].dbo.Contatori (ID, Valore, Descrizione) VALUES (17, 0, 'Attributi')

INSERT INTO [<Database Name>].dbo.Contatori (ID, Valore, Descrizione) VALUES (18, 3, 'XBRL Tassonomie')

INSERT INTO [<Database Name>].dbo.Contatori (ID, Valore, Descrizione) VALUES (19, 0, 'Cambio Storico')

INSERT INTO [<Database Name>].dbo.Contatori_Modifica_Tabella (TabellaID, Valore, Descrizione) VALUES (0, 0, 'Aziende')

INSERT INTO [<Database Name>].dbo.Contatori_Modifica_Tabella (TabellaID, Valore, Descrizione) VALUES (1, 0, 'Divise')

INSERT INTO [<Database Name>].dbo.Contatori_Modifica_Tabella (TabellaID, Valore, Descrizione) VALUES (2, 0, 'Tracciati')

INSERT INTO [<Database Name>].dbo.Contatori_Modifica_Tabella (TabellaID, Valore, Descrizione) VALUES (3, 0, 'StruttureTeste')

INSERT INTO [<Database Name>].dbo.Contatori_Modifica_Tabella (TabellaID, Valore, Descrizione) VALUES (4, 0, 'Periodi')

INSERT INTO [<Database Name>].dbo.Contatori_Modifica_Tabella (TabellaID, Valore, Descrizione) VALUES (5, 0, 'Traduzioni')

INSERT INTO [<Database Name>].dbo.Contatori_Modifica_Tabella (TabellaID, Valore, Descrizione) VALUES (6, 0, 'Stili')

INSERT INTO [<Database Name>].dbo.Contatori_Modifica_Tabella (TabellaID, Valore, Descrizione) VALUES (7, 0, 'Rettifiche')

INSERT INTO [<Database Name>].dbo.Traduzioni (Codice, Sigla, Descrizione, TabellaGlobale, EntitaLocale) VALUES (1, 'I', 'Italiano', 'T', 'T')

INSERT INTO [<Database Name>].dbo.Traduzioni (Codice, Sigla, Descrizione, TabellaGlobale, EntitaLocale) VALUES (2, 'E', 'English', 'T', 'T')

INSERT INTO [<Database Name>].dbo.TipoBilancio (Codice, Descrizione, TabellaGlobale) VALUES (1, 'Standard', 'T')

INSERT INTO [<Database Name>].dbo.TipoBilancio (Codice, Descrizione, TabellaGlobale) VALUES (2, 'Consuntivo', 'T')

INSERT INTO [<Database Name>].dbo.TipoBilancio (Codice, Descrizione, TabellaGlobale) VALUES (3, 'Previsionale', 'T')

INSERT INTO [<Database Name>].dbo.TipoConto (TipoConto, Descrizione, Posizione) VALUES ('A', 'Attività', 1)

INSERT INTO [<Database Name>].dbo.TipoConto (TipoConto, Descrizione, Posizione) VALUES ('P', 'Passività', 2)

INSERT INTO [<Database Name>].dbo.TipoConto (TipoConto, Descrizione, Posizione) VALUES ('N', 'Patrimonio netto', 3)

INSERT INTO [<Database Name>].dbo.TipoConto (TipoConto, Descrizione, Posizione) VALUES ('C', 'Costi', 4)

INSERT INTO [<Database Name>].dbo.TipoConto (TipoConto, Descrizione, Posizione) VALUES ('R', 'Ricavi', 5)

INSERT INTO [<Database Name>].dbo.TipoConto (TipoConto, Descrizione, Posizione) VALUES ('O', 'Conti d''ordine', 6)

INSERT INTO [<Database Name>].dbo.Divise (Codice, Descrizione, Simbolo, NumeroDecimali, TabellaGlobale, EntitaLocale) VALUES ('EUR', 'Euro', 'EUR', 2, 'T', 'T')

INSERT INTO [<Database Name>].dbo.Stili (Codice, Nome, NomeFont, SizeFont, Grassetto, Corsivo, Sottolineato, Barrato, BackColor, ForeColor, TabellaGlobale, EntitaLocale) VALUES (0, 'Standard', 'Microsoft Sans Serif', 8.25, 'F', 'F', 'F', 'F', '255,255,255', '0,0,0', 'T', 'T')

INSERT INTO [<Database Name>].dbo.Stili (Codice, Nome, NomeFont, SizeFont, Grassetto, Corsivo, Sottolineato, Barrato, BackColor, ForeColor, TabellaGlobale, EntitaLocale) VALUES (-1, 'Obbligatorio', 'Microsoft Sans Serif', 8.25, 'T', 'F', 'F', 'F', NULL, '192,0,0', 'T', 'T')

INSERT INTO [<Database Name>].dbo.Stili (Codice, Nome, NomeFont, SizeFont, Grassetto, Corsivo, Sottolineato, Barrato, BackColor, ForeColor, TabellaGlobale, EntitaLocale) VALUES (-2, 'Cancellato', 'Microsoft Sans Serif', 8.25, 'F', 'F', 'F', 'T', NULL, '192,0,0', 'T', 'T')

INSERT INTO [<Database Name>].dbo.Stili (Codice, Nome, NomeFont, SizeFont, Grassetto, Corsivo, Sottolineato, Barrato, BackColor, ForeColor, TabellaGlobale, EntitaLocale) VALUES (-3, 'Capitolo', 'Microsoft Sans Serif', 8.25, 'T', 'F', 'F', 'F', NULL, NULL, 'T', 'T')

INSERT INTO [<Database Name>].dbo.Stili (Codice, Nome, NomeFont, SizeFont, Grassetto, Corsivo, Sottolineato, Barrato, BackColor, ForeColor, TabellaGlobale, EntitaLocale) VALUES (-4, 'Prospetto', 'Microsoft Sans Serif', 8.25, 'F', 'F', 'F', 'F', NULL, '0,0,192', 'T', 'T')

INSERT INTO [<Database Name>].dbo.Stili (Codice, Nome, NomeFont, SizeFont, Grassetto, Corsivo, Sottolineato, Barrato, BackColor, ForeColor, TabellaGlobale, EntitaLocale) VALUES (-5, 'Testo', 'Microsoft Sans Serif', 8.25, 'F', 'T', 'F', 'F', NULL, NULL, 'T', 'T')

INSERT INTO [<Database Name>].dbo.Stili (Codice, Nome, NomeFont, SizeFont, Grassetto, Corsivo, Sottolineato, Barrato, BackColor, ForeColor, TabellaGlobale, EntitaLocale) VALUES (-10, 'Cancellato valorizzato', NULL, NULL, 'F', 'F', 'F', 'F', '255,192,192', NULL, 'T', 'T')

INSERT INTO [<Database Name>].dbo.Stili (Codice, Nome, NomeFont, SizeFont, Grassetto, Corsivo, Sottolineato, Barrato, BackColor, ForeColor, TabellaGlobale, EntitaLocale) VALUES (-11, 'Nuovo', NULL, NULL, 'F', 'F', 'F', 'F', NULL, '0,128,0', 'T', 'T')

INSERT INTO [<Database Name>].dbo.Stili (Codice, Nome, NomeFont, SizeFont, Grassetto, Corsivo, Sottolineato, Barrato, BackColor, ForeColor, TabellaGlobale, EntitaLocale) VALUES (-12, 'Modificato', NULL, NULL, 'F', 'F', 'F', 'F', NULL, '0,0,192', 'T', 'T')

INSERT INTO [<Database Name>].dbo.XBRLTassonomieTeste (Codice, DescTassonomia, Descrizione, Versione, Tipo, TipoDati, CodTradDef, Tassonomia, NameSpace, DataRilascio, Unit, NomeFileSchema) VALUES (1, 'Bilancio', 'Bilancio d''esercizio', 'itcc-ci-2018-11-04', 'ese', 1, 1, 'itcc-ci', 'http://www.infocamere.it/itnn/fr/itcc/ci/', '20181104', 'iso4217', 'itcc-ci-ese-2018-11-04.xsd')

INSERT INTO [<Database Name>].dbo.XBRLTassonomieTeste (Codice, DescTassonomia, Descrizione, Versione, Tipo, TipoDati, CodTradDef, Tassonomia, NameSpace, DataRilascio, Unit, NomeFileSchema) VALUES (2, 'Nota integrativa', 'Nota integrativa', 'itcc-ci-2018-11-04', 'ese', 3, 1, 'itcc-ci', 'http://www.infocamere.it/itnn/fr/itcc/ci/', '20181104', 'iso4217', 'itcc-ci-ese-2018-11-04.xsd')

INSERT INTO [<Database Name>].dbo.XBRLTassonomieTeste (Codice, DescTassonomia, Descrizione, Versione, Tipo, TipoDati, CodTradDef, Tassonomia, NameSpace, DataRilascio, Unit, NomeFileSchema) VALUES (3, 'Informazioni', 'Dati anagrafici', 'itcc-ci-2018-11-04', 'info', 2, 1, 'itcc-ci', 'http://www.infocamere.it/itnn/fr/itcc/ci/', '20181104', 'iso4217', 'itcc-ci-ese-2018-11-04.xsd')

INSERT INTO [<Database Name>].dbo.XBRLTassonomieRighe (Codice, TassonomiaID, Descrizione, Ordine, TipoDati, TipoContenuto, TipoConto, TipoPeriodo, AnagraficaAssociata) VALUES (1, 'itcc-ci_CreditiVersoClienti', 'Crediti verso clienti', 1, 1, 'M', 'A', 'i', NULL)

INSERT INTO [<Database Name>].dbo.XBRLTassonomieRighe (Codice, TassonomiaID, Descrizione, Ordine, TipoDati, TipoContenuto, TipoConto, TipoPeriodo, AnagraficaAssociata) VALUES (1, 'itcc-ci_DisponibilitaLiquide', 'Disponibilità liquide', 2, 1, 'M', 'A', 'i', NULL)

INSERT INTO [<Database Name>].dbo.XBRLTassonomieRighe (Codice, TassonomiaID, Descrizione, Ordine, TipoDati, TipoContenuto, TipoConto, TipoPeriodo, AnagraficaAssociata) VALUES (1, 'itcc-ci_Capitale', 'Capitale', 3, 1, 'M', 'N', 'i', NULL)

INSERT INTO [<Database Name>].dbo.XBRLTassonomieRighe (Codice, TassonomiaID, Descrizione, Ordine, TipoDati, TipoContenuto, TipoConto, TipoPeriodo, AnagraficaAssociata) VALUES (1, 'itcc-ci_DebitiVersoFornitori', 'Debiti verso fornitori', 4, 1, 'M', 'P', 'i', NULL)

INSERT INTO [<Database Name>].dbo.XBRLTassonomieRighe (Codice, TassonomiaID, Descrizione, Ordine, TipoDati, TipoContenuto, TipoConto, TipoPeriodo, AnagraficaAssociata) VALUES (1, 'itcc-ci_RicaviVenditePrestazioni', 'Ricavi delle vendite e delle prestazioni', 5, 1, 'M', 'R', 'd', NULL)

INSERT INTO [<Database Name>].dbo.XBRLTassonomieRighe (Codice, TassonomiaID, Descrizione, Ordine, TipoDati, TipoContenuto, TipoConto, TipoPeriodo, AnagraficaAssociata) VALUES (1, 'itcc-ci_UtilePerditaEsercizio', 'Utile (perdita) dell''esercizio', 6, 1, 'M', 'N', 'd', NULL)

INSERT INTO [<Database Name>].dbo.XBRLTassonomieRighe (Codice, TassonomiaID, Descrizione, Ordine, TipoDati, TipoContenuto, TipoConto, TipoPeriodo, AnagraficaAssociata) VALUES (3, 'itcc-ci_DatiAnagraficiDenominazione', 'Denominazione', 1, 2, 'S', NULL, 'i', 'RagioneSociale')

INSERT INTO [<Database Name>].dbo.XBRLTassonomieRighe (Codice, TassonomiaID, Descrizione, Ordine, TipoDati, TipoContenuto, TipoConto, TipoPeriodo, AnagraficaAssociata) VALUES (3, 'itcc-ci_DatiAnagraficiSede', 'Sede', 2, 2, 'S', NULL, 'i', 'Citta')

INSERT INTO [<Database Name>].dbo.XBRLTassonomieRighe (Codice, TassonomiaID, Descrizione, Ordine, TipoDati, TipoContenuto, TipoConto, TipoPeriodo, AnagraficaAssociata) VALUES (3, 'itcc-ci_DatiAnagraficiPartitaIva', 'Partita IVA', 3, 2, 'S', NULL, 'i', 'PartitaIva')

INSERT INTO [<Database Name>].dbo.XBRLTassonomieRighe (Codice, TassonomiaID, Descrizione, Ordine, TipoDati, TipoContenuto, TipoConto, TipoPeriodo, AnagraficaAssociata) VALUES (3, 'itcc-ci_DatiAnagraficiCapitaleSociale', 'Capitale sociale', 4, 2, 'M', NULL, 'i', 'CapitaleSociale')

INSERT INTO [<Database Name>].dbo.XBRLTassonomieRigheTrad (Codice, TassonomiaID, CodTraduzione, Descrizione, ID) VALUES (1, 'itcc-ci_CreditiVersoClienti', 1, 'Crediti verso clienti', 0)

INSERT INTO [<Database Name>].dbo.XBRLTassonomieRigheTrad (Codice, TassonomiaID, CodTraduzione, Descrizione, ID) VALUES (1, 'itcc-ci_DisponibilitaLiquide', 1, 'Disponibilità liquide', 0)

INSERT INTO [<Database Name>].dbo.XBRLTassonomieRigheTrad (Codice, TassonomiaID, CodTraduzione, Descrizione, ID) VALUES (1, 'itcc-ci_Capitale', 1, 'Capitale', 0)

INSERT INTO [<Database Name>].dbo.XBRLTassonomieRigheTrad (Codice, TassonomiaID, CodTraduzione, Descrizione, ID) VALUES (1, 'itcc-ci_DebitiVersoFornitori', 1, 'Debiti verso fornitori', 0)

INSERT INTO [<Database Name>].dbo.XBRLTassonomieRigheTrad (Codice, TassonomiaID, CodTraduzione, Descrizione, ID) VALUES (1, 'itcc-ci_RicaviVenditePrestazioni', 1, 'Ricavi delle vendite e delle prestazioni', 0)

INSERT INTO [<Database Name>].dbo.XBRLTassonomieRigheTrad (Codice, TassonomiaID, CodTraduzione, Descrizione, ID) VALUES (1, 'itcc-ci_UtilePerditaEsercizio', 1, 'Utile (perdita) dell''esercizio', 0)

INSERT INTO [<Database Name>].dbo.XBRLTassonomieRigheTrad (Codice, TassonomiaID, CodTraduzione, Descrizione, ID) VALUES (3, 'itcc-ci_DatiAnagraficiDenominazione', 1, 'Denominazione', 0)

INSERT INTO [<Database Name>].dbo.XBRLTassonomieRigheTrad (Codice, TassonomiaID, CodTraduzione, Descrizione, ID) VALUES (3, 'itcc-ci_DatiAnagraficiSede', 1, 'Sede', 0)

INSERT INTO [<Database Name>].dbo.XBRLTassonomieRigheTrad (Codice, TassonomiaID, CodTraduzione, Descrizione, ID) VALUES (3, 'itcc-ci_DatiAnagraficiPartitaIva', 1, 'Partita IVA', 0)

INSERT INTO [<Database Name>].dbo.XBRLTassonomieRigheTrad (Codice, TassonomiaID, CodTraduzione, Descrizione, ID) VALUES (3, 'itcc-ci_DatiAnagraficiCapitaleSociale', 1, 'Capitale sociale', 0)

INSERT INTO [<Database Name>].dbo.XBRLTassonomieSezioni (SezioneID, Ordine, Descrizione) VALUES (1, 1, 'Parte iniziale')

INSERT INTO [<Database Name>].dbo.XBRLTassonomieSezioni (SezioneID, Ordine, Descrizione) VALUES (2, 2, 'Attivo')

INSERT INTO [<Database Name>].dbo.XBRLTassonomieSezioni (SezioneID, Ordine, Descrizione) VALUES (3, 3, 'Parte finale')

INSERT INTO [<Database Name>].dbo.XBRLTassonomieRigheNI (Codice, ID, TassonomiaID, Sezione, Tipo, Link, TipoProspetto, CodiceProspetto, TipoPeriodo, PeriodoRiferimento, Sequenza, TipoContenuto) VALUES (2, 1, 'itcc-ci_NotaIntegrativaParteIniziale', 1, 'Introduzione', '', NULL, NULL, 'd', '0', 1, NULL)

INSERT INTO [<Database Name>].dbo.XBRLTassonomieRigheNI (Codice, ID, TassonomiaID, Sezione, Tipo, Link, TipoProspetto, CodiceProspetto, TipoPeriodo, PeriodoRiferimento, Sequenza, TipoContenuto) VALUES (2, 2, 'itcc-ci_CriteriValutazione', 1, 'Commento', '', NULL, NULL, 'd', '0', 2, NULL)

INSERT INTO [<Database Name>].dbo.XBRLTassonomieRigheNI (Codice, ID, TassonomiaID, Sezione, Tipo, Link, TipoProspetto, CodiceProspetto, TipoPeriodo, PeriodoRiferimento, Sequenza, TipoContenuto) VALUES (2, 3, 'itcc-ci_ImmobilizzazioniMateriali', 2, 'Prospetto', '', '', 'itcc-ci_ImmobilizzazioniMateriali', 'd', '0', 3, NULL)

INSERT INTO [<Database Name>].dbo.XBRLTassonomieRigheNI (Codice, ID, TassonomiaID, Sezione, Tipo, Link, TipoProspetto, CodiceProspetto, TipoPeriodo, PeriodoRiferimento, Sequenza, TipoContenuto) VALUES (2, 4, 'itcc-ci_ImmobilizzazioniMaterialiValoreBilancio', 2, 'Colonna', 'itcc-ci_ImmobilizzazioniMateriali', NULL, NULL, 'i', '0', 4, NULL)

INSERT INTO [<Database Name>].dbo.XBRLTassonomieRigheNI (Codice, ID, TassonomiaID, Sezione, Tipo, Link, TipoProspetto, CodiceProspetto, TipoPeriodo, PeriodoRiferimento, Sequenza, TipoContenuto) VALUES (2, 5, 'itcc-ci_TerreniFabbricati', 2, 'Cella', 'itcc-ci_ImmobilizzazioniMaterialiValoreBilancio', NULL, NULL, 'i', '0', 5, 'M')

INSERT INTO [<Database Name>].dbo.XBRLTassonomieRigheNI (Codice, ID, TassonomiaID, Sezione, Tipo, Link, TipoProspetto, CodiceProspetto, TipoPeriodo, PeriodoRiferimento, Sequenza, TipoContenuto) VALUES (2, 6, 'itcc-ci_ImpiantiMacchinario', 2, 'Cella', 'itcc-ci_ImmobilizzazioniMaterialiValoreBilancio', NULL, NULL, 'i', '0', 6, 'M')

INSERT INTO [<Database Name>].dbo.XBRLTassonomieRigheNI (Codice, ID, TassonomiaID, Sezione, Tipo, Link, TipoProspetto, CodiceProspetto, TipoPeriodo, PeriodoRiferimento, Sequenza, TipoContenuto) VALUES (2, 7, 'itcc-ci_NotaIntegrativaParteFinale', 3, 'Commento', '', NULL, NULL, 'd', '0', 7, NULL)

INSERT INTO [<Database Name>].dbo.XBRLTassonomieRigheTrad (Codice, TassonomiaID, CodTraduzione, Descrizione, ID) VALUES (2, 'itcc-ci_NotaIntegrativaParteIniziale', 1, 'Parte iniziale', 1)

INSERT INTO [<Database Name>].dbo.XBRLTassonomieRigheTrad (Codice, TassonomiaID, CodTraduzione, Descrizione, ID) VALUES (2, 'itcc-ci_CriteriValutazione', 1, 'Criteri di valutazione', 2)

INSERT INTO [<Database Name>].dbo.XBRLTassonomieRigheTrad (Codice, TassonomiaID, CodTraduzione, Descrizione, ID) VALUES (2, 'itcc-ci_ImmobilizzazioniMateriali', 1, 'Immobilizzazioni materiali', 3)

INSERT INTO [<Database Name>].dbo.XBRLTassonomieRigheTrad (Codice, TassonomiaID, CodTraduzione, Descrizione, ID) VALUES (2, 'itcc-ci_ImmobilizzazioniMaterialiValoreBilancio', 1, 'Valore di bilancio', 4)

INSERT INTO [<Database Name>].dbo.XBRLTassonomieRigheTrad (Codice, TassonomiaID, CodTraduzione, Descrizione, ID) VALUES (2, 'itcc-ci_TerreniFabbricati', 1, 'Terreni e fabbricati', 5)

INSERT INTO [<Database Name>].dbo.XBRLTassonomieRigheTrad (Codice, TassonomiaID, CodTraduzione, Descrizione, ID) VALUES (2, 'itcc-ci_ImpiantiMacchinario', 1, 'Impianti e macchinario', 6)

INSERT INTO [<Database Name>].dbo.XBRLTassonomieRigheTrad (Codice, TassonomiaID, CodTraduzione, Descrizione, ID) VALUES (2, 'itcc-ci_NotaIntegrativaParteFinale', 1, 'Parte finale', 7)

INSERT INTO [<Database Name>].dbo.StampaTemplateTeste (Codice, CodInterno, CodStruttura, Descrizione, TipoConto) VALUES (1, 'STD', 1, 'Layout di colonna', 'A,P,N,C,R,O')

INSERT INTO [<Database Name>].dbo.TracciatiDefTabelle (Codice, Nome, Descrizione) VALUES (1, 'DatiBilancio', 'Dati di bilancio')

INSERT INTO [<Database Name>].dbo.TracciatiDefTabelle (Codice, Nome, Descrizione) VALUES (2, 'DatiExtra', 'Dati extracontabili')

INSERT INTO [<Database Name>].dbo.TracciatiDefTabelle (Codice, Nome, Descrizione) VALUES (3, 'DatiEsterni', 'Dati esterni')

INSERT INTO [<Database Name>].dbo.TracciatiDefTabelle (Codice, Nome, Descrizione) VALUES (4, 'TabelleFisse', 'Tabelle a struttura fissa')

INSERT INTO [<Database Name>].dbo.TracciatiDefTabelle (Codice, Nome, Descrizione) VALUES (5, 'TabelleVariabili', 'Tabelle a struttura variabile')

INSERT INTO [<Database Name>].dbo.TracciatiDefParam (Codice, Nome, Descrizione, Tipo, Necessario) VALUES (1, 'CodDefinizione', 'Codice dei dati importati', 1, 'T')

INSERT INTO [<Database Name>].dbo.TracciatiDefParam (Codice, Nome, Descrizione, Tipo, Necessario) VALUES (2, 'CodDefinizione', 'Codice dei dati importati', 1, 'T')

INSERT INTO [<Database Name>].dbo.TracciatiDefParam (Codice, Nome, Descrizione, Tipo, Necessario) VALUES (3, 'CodDefinizione', 'Codice dei dati importati', 1, 'T')

INSERT INTO [<Database Name>].dbo.TracciatiDefCampi (Codice, Nome, Descrizione, Tipo, Necessario, Chiave, ValoriNull, NomeCampoExt) VALUES (1, 'CodExt', 'Codice esterno della società', 10, 'F', 'F', 'F', '1')

INSERT INTO [<Database Name>].dbo.TracciatiDefCampi (Codice, Nome, Descrizione, Tipo, Necessario, Chiave, ValoriNull, NomeCampoExt) VALUES (1, 'CodInterno', 'Numero di riga', 1, 'F', 'T', 'F', '6')

INSERT INTO [<Database Name>].dbo.TracciatiDefCampi (Codice, Nome, Descrizione, Tipo, Necessario, Chiave, ValoriNull, NomeCampoExt) VALUES (1, 'CodConto', 'Conto', 10, 'T', 'F', 'T', '2')

INSERT INTO [<Database Name>].dbo.TracciatiDefCampi (Codice, Nome, Descrizione, Tipo, Necessario, Chiave, ValoriNull, NomeCampoExt) VALUES (1, 'Descrizione', 'Descrizione', 10, 'T', 'F', 'T', '3')

INSERT INTO [<Database Name>].dbo.TracciatiDefCampi (Codice, Nome, Descrizione, Tipo, Necessario, Chiave, ValoriNull, NomeCampoExt) VALUES (1, 'Importo', 'Importo', 1, 'T', 'F', 'T', '4')

INSERT INTO [<Database Name>].dbo.TracciatiDefCampi (Codice, Nome, Descrizione, Tipo, Necessario, Chiave, ValoriNull, NomeCampoExt) VALUES (1, 'SocietaExt', 'Società esterna', 10, 'F', 'F', 'T', '5')

INSERT INTO [<Database Name>].dbo.TracciatiDefCampi (Codice, Nome, Descrizione, Tipo, Necessario, Chiave, ValoriNull, NomeCampoExt) VALUES (2, 'CodInterno', 'Numero di riga', 1, 'T', 'T', 'F', '1')

INSERT INTO [<Database Name>].dbo.TracciatiDefCampi (Codice, Nome, Descrizione, Tipo, Necessario, Chiave, ValoriNull, NomeCampoExt) VALUES (2, 'Codice', 'Codice', 10, 'T', 'F', 'T', '2')

INSERT INTO [<Database Name>].dbo.TracciatiDefCampi (Codice, Nome, Descrizione, Tipo, Necessario, Chiave, ValoriNull, NomeCampoExt) VALUES (2, 'Descrizione', 'Descrizione', 10, 'T', 'F', 'T', '3')

INSERT INTO [<Database Name>].dbo.TracciatiDefCampi (Codice, Nome, Descrizione, Tipo, Necessario, Chiave, ValoriNull, NomeCampoExt) VALUES (2, 'Valore', 'Valore', 1, 'F', 'F', 'T', '4')

INSERT INTO [<Database Name>].dbo.TracciatiDefCampi (Codice, Nome, Descrizione, Tipo, Necessario, Chiave, ValoriNull, NomeCampoExt) VALUES (2, 'Testo', 'Testo', 10, 'F', 'F', 'T', '5')

INSERT INTO [<Database Name>].dbo.TracciatiDefCampi (Codice, Nome, Descrizione, Tipo, Necessario, Chiave, ValoriNull, NomeCampoExt) VALUES (3, 'CodTabella', 'Codice della tabella', 10, 'T', 'T', 'F', '1')

INSERT INTO [<Database Name>].dbo.TracciatiDefCampi (Codice, Nome, Descrizione, Tipo, Necessario, Chiave, ValoriNull, NomeCampoExt) VALUES (3, 'PosRiga', 'Riga', 1, 'T', 'T', 'F', '2')

INSERT INTO [<Database Name>].dbo.TracciatiDefCampi (Codice, Nome, Descrizione, Tipo, Necessario, Chiave, ValoriNull, NomeCampoExt) VALUES (3, 'Colonna', 'Colonna', 10, 'T', 'T', 'F', '3')

INSERT INTO [<Database Name>].dbo.TracciatiDefCampi (Codice, Nome, Descrizione, Tipo, Necessario, Chiave, ValoriNull, NomeCampoExt) VALUES (3, 'Valore', 'Valore', 1, 'F', 'F', 'T', '4')

INSERT INTO [<Database Name>].dbo.TracciatiDefCampi (Codice, Nome, Descrizione, Tipo, Necessario, Chiave, ValoriNull, NomeCampoExt) VALUES (3, 'Testo', 'Testo', 10, 'F', 'F', 'T', '5')

INSERT INTO [<Database Name>].dbo.TracciatiDefCampi (Codice, Nome, Descrizione, Tipo, Necessario, Chiave, ValoriNull, NomeCampoExt) VALUES (4, 'CodLocDB', 'Codice esterno della società', 10, 'T', 'T', 'F', '1')

INSERT INTO [<Database Name>].dbo.TracciatiDefCampi (Codice, Nome, Descrizione, Tipo, Necessario, Chiave, ValoriNull, NomeCampoExt) VALUES (4, 'CodTabella', 'Codice esterno della tabella', 10, 'T', 'T', 'F', '2')

INSERT INTO [<Database Name>].dbo.TracciatiDefCampi (Codice, Nome, Descrizione, Tipo, Necessario, Chiave, ValoriNull, NomeCampoExt) VALUES (4, 'PosRiga', 'Riga', 10, 'T', 'T', 'F', '3')

INSERT INTO [<Database Name>].dbo.TracciatiDefCampi (Codice, Nome, Descrizione, Tipo, Necessario, Chiave, ValoriNull, NomeCampoExt) VALUES (4, 'Descrizione', 'Descrizione della riga', 10, 'T', 'F', 'T', '4')

INSERT INTO [<Database Name>].dbo.TracciatiDefCampi (Codice, Nome, Descrizione, Tipo, Necessario, Chiave, ValoriNull, NomeCampoExt) VALUES (4, 'Valore', 'Valore', 1, 'T', 'F', 'T', '5')

INSERT INTO [<Database Name>].dbo.TracciatiDefCampi (Codice, Nome, Descrizione, Tipo, Necessario, Chiave, ValoriNull, NomeCampoExt) VALUES (5, 'CodLocDB', 'Codice esterno della società', 10, 'T', 'T', 'F', '1')

INSERT INTO [<Database Name>].dbo.TracciatiDefCampi (Codice, Nome, Descrizione, Tipo, Necessario, Chiave, ValoriNull, NomeCampoExt) VALUES (5, 'CodTabella', 'Codice esterno della tabella', 10, 'T', 'T', 'F', '2')

INSERT INTO [<Database Name>].dbo.TracciatiDefCampi (Codice, Nome, Descrizione, Tipo, Necessario, Chiave, ValoriNull, NomeCampoExt) VALUES (5, 'PosRiga', 'Riga', 10, 'T', 'T', 'F', '3')

INSERT INTO [<Database Name>].dbo.TracciatiDefCampi (Codice, Nome, Descrizione, Tipo, Necessario, Chiave, ValoriNull, NomeCampoExt) VALUES (5, 'Valore', 'Valore', 1, 'T', 'F', 'T', '4')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 10, -1, 0, 'Menu_File', 'File', 1, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 11, 10, 1, 'Configurazione', 'Configurazione', 2, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 12, 10, 1, 'BackUp_Database', 'Backup Database', 3, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 13, 10, 1, 'Importa_Dati', 'Importa Dati', 4, 'T', 'T')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 14, 10, 1, 'Importa_Tabelle', 'Importa Tabelle', 5, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 15, 10, 1, 'Parametri_Importazione', 'Parametri Importazione', 6, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 16, 10, 1, 'Generazione_Documenti', 'Generazione Documenti', 7, 'T', 'T')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 17, 10, 1, 'Uscita', 'Uscita', 8, 'T', 'T')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 20, -1, 0, 'Menu_Modifica', 'Modifica', 9, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 21, 20, 1, 'Anagrafica', 'Anagrafica Società', 10, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 22, 20, 1, 'Divise', 'Divise', 11, 'T', 'T')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 23, 20, 1, 'Cambi', 'Cambi', 12, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 24, 20, 1, 'Cambio_Storico', 'Cambio Storico', 13, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 25, 20, 1, 'Parametri_Bilancio', 'Parametri Bilancio', 14, 'T', 'T')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 26, 20, 1, 'Attributi', 'Attributi', 15, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 30, -1, 0, 'Menu_Bilancio', 'Bilancio', 16, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 31, 30, 1, 'Bilancio_Societa', 'Bilancio Società', 17, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 32, 30, 1, 'Bilancio_Rettificato', 'Bilancio Rettificato', 18, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 40, -1, 0, 'Menu_Impostazioni', 'Impostazioni', 19, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 41, 40, 1, 'Strutture_Bilancio', 'Strutture', 20, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 42, 40, 1, 'Riclassifiche', 'Riclassifiche', 21, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 43, 40, 1, 'Tassonomie_XBRL', 'Tassonomie XBRL', 22, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 44, 40, 1, 'Tracciati', 'Tracciati', 23, 'T', 'T')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 45, 40, 1, 'Stili', 'Stili', 24, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 46, 40, 1, 'Utenti', 'Utenti', 25, 'T', 'T')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 47, 40, 1, 'Periodi', 'Periodi', 26, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 50, -1, 0, 'Menu_Info', CHAR(63), 27, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 51, 50, 1, 'Informazioni', 'Informazioni', 28, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (11, 10, -1, 0, 'Menu_File', 'File', 1, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (11, 11, 10, 1, 'Configurazione', 'Configuration', 2, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (11, 12, 10, 1, 'BackUp_Database', 'Database Backup', 3, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (11, 13, 10, 1, 'Importa_Dati', 'Import Data', 4, 'T', 'T')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (11, 14, 10, 1, 'Importa_Tabelle', 'Import Tables', 5, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (11, 15, 10, 1, 'Parametri_Importazione', 'Import Parameters', 6, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (11, 16, 10, 1, 'Generazione_Documenti', 'Document Generation', 7, 'T', 'T')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (11, 17, 10, 1, 'Uscita', 'Exit', 8, 'T', 'T')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (11, 20, -1, 0, 'Menu_Modifica', 'Edit', 9, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (11, 21, 20, 1, 'Anagrafica', 'Companies', 10, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (11, 22, 20, 1, 'Divise', 'Currencies', 11, 'T', 'T')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (11, 23, 20, 1, 'Cambi', 'Exchange Rates', 12, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (11, 24, 20, 1, 'Cambio_Storico', 'Historical Exchange Rates', 13, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (11, 25, 20, 1, 'Parametri_Bilancio', 'Balance Parameters', 14, 'T', 'T')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (11, 26, 20, 1, 'Attributi', 'Attributes', 15, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (11, 30, -1, 0, 'Menu_Bilancio', 'Balance', 16, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (11, 31, 30, 1, 'Bilancio_Societa', 'Company Balance', 17, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (11, 32, 30, 1, 'Bilancio_Rettificato', 'Adjusted Balance', 18, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (11, 40, -1, 0, 'Menu_Impostazioni', 'Settings', 19, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (11, 41, 40, 1, 'Strutture_Bilancio', 'Structures', 20, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (11, 42, 40, 1, 'Riclassifiche', 'Reclassifications', 21, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (11, 43, 40, 1, 'Tassonomie_XBRL', 'XBRL Taxonomies', 22, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (11, 44, 40, 1, 'Tracciati', 'Import Layouts', 23, 'T', 'T')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (11, 45, 40, 1, 'Stili', 'Styles', 24, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (11, 46, 40, 1, 'Utenti', 'Users', 25, 'T', 'T')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (11, 47, 40, 1, 'Periodi', 'Periods', 26, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (11, 50, -1, 0, 'Menu_Info', CHAR(63), 27, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (11, 51, 50, 1, 'Informazioni', 'About', 28, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 10, -1, 0, 'Menu_File', 'File', 1, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 11, 10, 1, 'Configurazione', 'Configurazione', 2, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 12, 10, 1, 'BackUp_Database', 'Backup Database', 3, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 13, 10, 1, 'Importa_Dati_Rendiconto', 'Importa Dati', 4, 'T', 'T')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 14, 10, 1, 'Importa_Dati_Tabelle', 'Importa Tabelle', 5, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 15, 10, 1, 'Parametri_Importazione', 'Parametri Importazione', 6, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 16, 10, 1, 'Generazione_Documenti', 'Generazione Documenti', 7, 'T', 'T')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 17, 10, 1, 'Uscita', 'Uscita', 8, 'T', 'T')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 20, -1, 0, 'Menu_Modifica', 'Modifica', 9, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 21, 20, 1, 'Anagrafica', 'Anagrafica Fondi', 10, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 22, 20, 1, 'Divise', 'Divise', 11, 'T', 'T')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 23, 20, 1, 'Cambi', 'Cambi', 12, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 24, 20, 1, 'Cambio_Storico', 'Cambio Storico', 13, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 25, 20, 1, 'Parametri_Rendiconto', 'Parametri Rendiconto', 14, 'T', 'T')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 26, 20, 1, 'Attributi', 'Attributi', 15, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 30, -1, 0, 'Menu_Bilancio', 'Rendiconto', 16, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 31, 30, 1, 'Rendiconto_Societa', 'Rendiconto Fondo', 17, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 32, 30, 1, 'Rendiconto_Rettificato', 'Rendiconto Rettificato', 18, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 40, -1, 0, 'Menu_Impostazioni', 'Impostazioni', 19, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 41, 40, 1, 'Strutture_Rendiconto', 'Strutture', 20, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 42, 40, 1, 'Riclassifiche', 'Riclassifiche', 21, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 43, 40, 1, 'Tassonomie_XBRL', 'Tassonomie XBRL', 22, 'F', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 44, 40, 1, 'Tracciati', 'Tracciati', 23, 'T', 'T')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 45, 40, 1, 'Stili', 'Stili', 24, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 46, 40, 1, 'Utenti', 'Utenti', 25, 'T', 'T')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 47, 40, 1, 'Periodi', 'Periodi', 26, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 50, -1, 0, 'Menu_Info', CHAR(63), 27, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 51, 50, 1, 'Informazioni', 'Informazioni', 28, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (12, 10, -1, 0, 'Menu_File', 'File', 1, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (12, 11, 10, 1, 'Configurazione', 'Configuration', 2, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (12, 12, 10, 1, 'BackUp_Database', 'Database Backup', 3, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (12, 13, 10, 1, 'Importa_Dati_Rendiconto', 'Import Data', 4, 'T', 'T')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (12, 14, 10, 1, 'Importa_Dati_Tabelle', 'Import Tables', 5, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (12, 15, 10, 1, 'Parametri_Importazione', 'Import Parameters', 6, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (12, 16, 10, 1, 'Generazione_Documenti', 'Document Generation', 7, 'T', 'T')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (12, 17, 10, 1, 'Uscita', 'Exit', 8, 'T', 'T')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (12, 20, -1, 0, 'Menu_Modifica', 'Edit', 9, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (12, 21, 20, 1, 'Anagrafica', 'Funds', 10, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (12, 22, 20, 1, 'Divise', 'Currencies', 11, 'T', 'T')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (12, 23, 20, 1, 'Cambi', 'Exchange Rates', 12, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (12, 24, 20, 1, 'Cambio_Storico', 'Historical Exchange Rates', 13, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (12, 25, 20, 1, 'Parametri_Rendiconto', 'Statement Parameters', 14, 'T', 'T')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (12, 26, 20, 1, 'Attributi', 'Attributes', 15, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (12, 30, -1, 0, 'Menu_Bilancio', 'Statement', 16, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (12, 31, 30, 1, 'Rendiconto_Societa', 'Fund Statement', 17, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (12, 32, 30, 1, 'Rendiconto_Rettificato', 'Adjusted Statement', 18, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (12, 40, -1, 0, 'Menu_Impostazioni', 'Settings', 19, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (12, 41, 40, 1, 'Strutture_Rendiconto', 'Structures', 20, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (12, 42, 40, 1, 'Riclassifiche', 'Reclassifications', 21, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (12, 43, 40, 1, 'Tassonomie_XBRL', 'XBRL Taxonomies', 22, 'F', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (12, 44, 40, 1, 'Tracciati', 'Import Layouts', 23, 'T', 'T')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (12, 45, 40, 1, 'Stili', 'Styles', 24, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (12, 46, 40, 1, 'Utenti', 'Users', 25, 'T', 'T')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (12, 47, 40, 1, 'Periodi', 'Periods', 26, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (12, 50, -1, 0, 'Menu_Info', CHAR(63), 27, 'T', 'F')

INSERT INTO [<Database Name>].dbo.Menu (MenuID, MenuItem, ItemParent, ItemType, Name, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (12, 51, 50, 1, 'Informazioni', 'About', 28, 'T', 'F')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 0, -1, 0, 'File', 1, 'T', 'F')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 1, 0, 1, 'Configurazione', 2, 'T', 'F')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 3, 0, 1, 'Backup Database', 3, 'T', 'F')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 2, 0, 1, 'Creazione Archivi Base', 4, 'T', 'F')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 4, 0, 1, 'Importa Dati', 5, 'T', 'T')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 11, 0, 1, 'Importa Tabelle', 6, 'T', 'F')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 12, 0, 1, 'Parametri Importazione', 7, 'T', 'F')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 38, 0, 1, 'Genera Documenti', 8, 'T', 'T')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 13, 0, 1, 'Uscita', 9, 'T', 'T')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 18, -1, 0, 'Modifica', 10, 'T', 'F')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 14, 18, 1, 'Anagrafica Società', 11, 'T', 'F')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 15, 18, 1, 'Divise', 12, 'T', 'T')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 16, 18, 1, 'Cambi', 13, 'T', 'F')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 17, 18, 1, 'Parametri Bilancio', 14, 'T', 'T')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 19, -1, 0, 'Bilancio', 15, 'T', 'F')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 31, 19, 1, 'Bilancio Società', 16, 'T', 'F')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 34, 19, 1, 'Bilancio Rettificato', 17, 'T', 'F')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 20, -1, 0, 'Impostazioni', 18, 'T', 'F')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 33, 20, 1, 'Strutture', 19, 'T', 'F')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 6, 20, 1, 'Riclassifiche', 20, 'T', 'F')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 32, 20, 1, 'Tracciati', 21, 'T', 'T')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 35, 20, 1, 'Stili', 22, 'T', 'F')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 36, 20, 1, 'Utenti', 23, 'T', 'T')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 37, 20, 1, 'Periodi', 24, 'T', 'F')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 21, -1, 0, CHAR(63), 25, 'T', 'F')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (1, 22, 21, 1, 'Informazioni', 26, 'T', 'F')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 0, -1, 0, 'File', 1, 'T', 'F')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 1, 0, 1, 'Configurazione', 2, 'T', 'F')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 3, 0, 1, 'Backup Database', 3, 'T', 'F')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 2, 0, 1, 'Creazione Archivi Base', 4, 'T', 'F')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 4, 0, 1, 'Importa Dati', 5, 'T', 'T')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 11, 0, 1, 'Importa Tabelle', 6, 'T', 'F')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 12, 0, 1, 'Parametri Importazione', 7, 'T', 'F')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 38, 0, 1, 'Genera Documenti', 8, 'T', 'T')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 13, 0, 1, 'Uscita', 9, 'T', 'T')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 18, -1, 0, 'Modifica', 10, 'T', 'F')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 14, 18, 1, 'Anagrafica Fondi', 11, 'T', 'F')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 15, 18, 1, 'Divise', 12, 'T', 'T')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 16, 18, 1, 'Cambi', 13, 'T', 'F')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 17, 18, 1, 'Parametri Rendiconto', 14, 'T', 'T')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 19, -1, 0, 'Rendiconto', 15, 'T', 'F')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 31, 19, 1, 'Rendiconto Fondo', 16, 'T', 'F')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 34, 19, 1, 'Rendiconto Rettificato', 17, 'T', 'F')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 20, -1, 0, 'Impostazioni', 18, 'T', 'F')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 33, 20, 1, 'Strutture', 19, 'T', 'F')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 6, 20, 1, 'Riclassifiche', 20, 'T', 'F')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 32, 20, 1, 'Tracciati', 21, 'T', 'T')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 35, 20, 1, 'Stili', 22, 'T', 'F')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 36, 20, 1, 'Utenti', 23, 'T', 'T')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 37, 20, 1, 'Periodi', 24, 'T', 'F')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 21, -1, 0, CHAR(63), 25, 'T', 'F')

INSERT INTO [<Database Name>].dbo.MenuDefs (MenuID, ItemIndex, ItemParent, ItemType, MenuCaption, MenuItemOrder, Enabled, BeginGroup) VALUES (2, 22, 21, 1, 'Informazioni', 26, 'T', 'F')

INSERT INTO [<Database Name>].dbo.FormulaParametri (Codice, Parametro, Tipo, Descrizione) VALUES (1, 'Conto', 1, 'Conto del bilancio')

INSERT INTO [<Database Name>].dbo.FormulaParametri (Codice, Parametro, Tipo, Descrizione) VALUES (2, 'Sottoconto', 1, 'Sottoconto del bilancio')

INSERT INTO [<Database Name>].dbo.FormulaParametri (Codice, Parametro, Tipo, Descrizione) VALUES (3, 'Periodo', 10, 'Periodo gestito (A, B, C)')

INSERT INTO [<Database Name>].dbo.FormulaParametri (Codice, Parametro, Tipo, Descrizione) VALUES (4, 'Mese', 3, 'Mese')

INSERT INTO [<Database Name>].dbo.FormulaParametri (Codice, Parametro, Tipo, Descrizione) VALUES (5, 'Esercizio', 5, 'Esercizio')

INSERT INTO [<Database Name>].dbo.FormulaParametri (Codice, Parametro, Tipo, Descrizione) VALUES (6, 'Azienda', 13, 'Codice della società')

INSERT INTO [<Database Name>].dbo.FormulaParametri (Codice, Parametro, Tipo, Descrizione) VALUES (7, 'Riga', 15, 'Numero di riga')

INSERT INTO [<Database Name>].dbo.FormulaParametri (Codice, Parametro, Tipo, Descrizione) VALUES (8, 'Colonna', 15, 'Numero di colonna')

INSERT INTO [<Database Name>].dbo.FormulaParametri (Codice, Parametro, Tipo, Descrizione) VALUES (9, 'Tabella', 16, 'Codice interno della tabella')

INSERT INTO [<Database Name>].dbo.FormulaParametri (Codice, Parametro, Tipo, Descrizione) VALUES (10, 'Cella iniziale', 0, 'Prima cella dellintervallo (es. A1)')

INSERT INTO [<Database Name>].dbo.FormulaParametri (Codice, Parametro, Tipo, Descrizione) VALUES (11, 'Cella finale', 0, 'Ultima cella dellintervallo (es. C5)')

INSERT INTO [<Database Name>].dbo.FormulaParametri (Codice, Parametro, Tipo, Descrizione) VALUES (12, 'Importo', 0, 'Importo o espressione')

INSERT INTO [<Database Name>].dbo.FormulaParametri (Codice, Parametro, Tipo, Descrizione) VALUES (13, 'Decimali', 9, 'Numero di decimali')

INSERT INTO [<Database Name>].dbo.FormulaParametri (Codice, Parametro, Tipo, Descrizione) VALUES (14, 'Valore', 0, 'Valore o espressione')

INSERT INTO [<Database Name>].dbo.FormulaParametri (Codice, Parametro, Tipo, Descrizione) VALUES (15, 'Secondo valore', 0, 'Valore o espressione')

INSERT INTO [<Database Name>].dbo.FormulaParametri (Codice, Parametro, Tipo, Descrizione) VALUES (16, 'Testo', 0, 'Testo')

INSERT INTO [<Database Name>].dbo.FormulaParametri (Codice, Parametro, Tipo, Descrizione) VALUES (17, 'Secondo testo', 12, 'Testo')

INSERT INTO [<Database Name>].dbo.FormulaParametri (Codice, Parametro, Tipo, Descrizione) VALUES (18, 'Formato', 12, 'Formato (es. #,##0.00)')

INSERT INTO [<Database Name>].dbo.FormulaParametri (Codice, Parametro, Tipo, Descrizione) VALUES (19, 'Dato extra', 6, 'Codice del dato extra')

INSERT INTO [<Database Name>].dbo.FormulaParametri (Codice, Parametro, Tipo, Descrizione) VALUES (20, 'Valuta', 12, 'Codice della divisa')

INSERT INTO [<Database Name>].dbo.FormulaParametri (Codice, Parametro, Tipo, Descrizione) VALUES (21, 'Tipo cambio', 12, 'AP, N, E oppure O')

INSERT INTO [<Database Name>].dbo.FormulaParametri (Codice, Parametro, Tipo, Descrizione) VALUES (22, 'Nome colonna', 11, 'Colonna dei dati esterni')

INSERT INTO [<Database Name>].dbo.FormulaParametri (Codice, Parametro, Tipo, Descrizione) VALUES (23, 'Filtro', 12, 'Filtro sui dati esterni')

INSERT INTO [<Database Name>].dbo.FormulaParametri (Codice, Parametro, Tipo, Descrizione) VALUES (24, 'Codice Azienda', 17, 'Società della tabella')

INSERT INTO [<Database Name>].dbo.FormulaParametri (Codice, Parametro, Tipo, Descrizione) VALUES (25, 'Codice Bilancio', 0, 'Bilancio della tabella')

INSERT INTO [<Database Name>].dbo.FormulaParametri (Codice, Parametro, Tipo, Descrizione) VALUES (26, 'Codice Tabella', 0, 'Codice interno della tabella')

INSERT INTO [<Database Name>].dbo.FormulaSintassi (Codice, Tipo, Sintassi, Descrizione, Ordine) VALUES (1, 'Bilancio', 'CONTO(Conto)', 'Importo di un conto del bilancio', 1)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (1, 1, 1)

INSERT INTO [<Database Name>].dbo.FormulaSintassi (Codice, Tipo, Sintassi, Descrizione, Ordine) VALUES (2, 'Bilancio', 'CONTO(Periodo;Conto)', 'Importo di un conto del bilancio del periodo', 2)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (2, 3, 1)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (2, 1, 2)

INSERT INTO [<Database Name>].dbo.FormulaSintassi (Codice, Tipo, Sintassi, Descrizione, Ordine) VALUES (3, 'Bilancio', 'SOTTOCONTO(Conto;Sottoconto)', 'Importo di un sottoconto del bilancio', 3)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (3, 1, 1)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (3, 2, 2)

INSERT INTO [<Database Name>].dbo.FormulaSintassi (Codice, Tipo, Sintassi, Descrizione, Ordine) VALUES (4, 'Bilancio', 'SOTTOCONTO(Periodo;Conto;Sottoconto)', 'Importo di un sottoconto del bilancio del periodo', 4)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (4, 3, 1)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (4, 1, 2)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (4, 2, 3)

INSERT INTO [<Database Name>].dbo.FormulaSintassi (Codice, Tipo, Sintassi, Descrizione, Ordine) VALUES (5, 'Bilancio', 'DESCRCONTO(Conto)', 'Descrizione di un conto', 5)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (5, 1, 1)

INSERT INTO [<Database Name>].dbo.FormulaSintassi (Codice, Tipo, Sintassi, Descrizione, Ordine) VALUES (6, 'Bilancio', 'CONTOPERC(Conto)', 'Percentuale di un conto', 6)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (6, 1, 1)

INSERT INTO [<Database Name>].dbo.FormulaSintassi (Codice, Tipo, Sintassi, Descrizione, Ordine) VALUES (7, 'Bilancio', 'INTERCOMPANY(Azienda;Conto)', 'Importo intercompany verso una società', 7)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (7, 6, 1)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (7, 1, 2)

INSERT INTO [<Database Name>].dbo.FormulaSintassi (Codice, Tipo, Sintassi, Descrizione, Ordine) VALUES (20, 'Tabelle', 'CELLA(Riga;Colonna)', 'Valore di una cella della tabella', 1)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (20, 7, 1)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (20, 8, 2)

INSERT INTO [<Database Name>].dbo.FormulaSintassi (Codice, Tipo, Sintassi, Descrizione, Ordine) VALUES (21, 'Tabelle', 'CELLATRC(Tabella;Riga;Colonna)', 'Valore di una cella di un''altra tabella del bilancio', 2)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (21, 9, 1)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (21, 7, 2)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (21, 8, 3)

INSERT INTO [<Database Name>].dbo.FormulaSintassi (Codice, Tipo, Sintassi, Descrizione, Ordine) VALUES (22, 'Tabelle', 'CELLATRC(Codice Azienda;Codice Bilancio;Codice Tabella;Riga;Colonna)', 'Valore di una cella della tabella di un altro bilancio', 3)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (22, 24, 1)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (22, 25, 2)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (22, 26, 3)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (22, 7, 4)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (22, 8, 5)

INSERT INTO [<Database Name>].dbo.FormulaSintassi (Codice, Tipo, Sintassi, Descrizione, Ordine) VALUES (23, 'Tabelle', 'SOMMACOL(Cella iniziale;Cella finale)', 'Somma di un intervallo di celle per colonne', 4)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (23, 10, 1)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (23, 11, 2)

INSERT INTO [<Database Name>].dbo.FormulaSintassi (Codice, Tipo, Sintassi, Descrizione, Ordine) VALUES (24, 'Tabelle', 'SOMMARIGA(Cella iniziale;Cella finale)', 'Somma di un intervallo di celle per righe', 5)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (24, 10, 1)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (24, 11, 2)

INSERT INTO [<Database Name>].dbo.FormulaSintassi (Codice, Tipo, Sintassi, Descrizione, Ordine) VALUES (30, 'Periodi', 'PERIODO(Mese;Esercizio)', 'Codice del periodo', 1)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (30, 4, 1)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (30, 5, 2)

INSERT INTO [<Database Name>].dbo.FormulaSintassi (Codice, Tipo, Sintassi, Descrizione, Ordine) VALUES (31, 'Periodi', 'MESE(Periodo)', 'Mese del periodo', 2)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (31, 3, 1)

INSERT INTO [<Database Name>].dbo.FormulaSintassi (Codice, Tipo, Sintassi, Descrizione, Ordine) VALUES (32, 'Periodi', 'ESERCIZIO(Periodo)', 'Esercizio del periodo', 3)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (32, 3, 1)

INSERT INTO [<Database Name>].dbo.FormulaSintassi (Codice, Tipo, Sintassi, Descrizione, Ordine) VALUES (33, 'Periodi', 'PERIODODATAFINE(Periodo)', 'Data di fine del periodo', 4)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (33, 3, 1)

INSERT INTO [<Database Name>].dbo.FormulaSintassi (Codice, Tipo, Sintassi, Descrizione, Ordine) VALUES (40, 'Cambi', 'CAMBIO(Periodo;Valuta)', 'Cambio di una divisa nel periodo', 1)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (40, 3, 1)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (40, 20, 2)

INSERT INTO [<Database Name>].dbo.FormulaSintassi (Codice, Tipo, Sintassi, Descrizione, Ordine) VALUES (41, 'Cambi', 'TASSOCAMBIO(Periodo;Tipo cambio)', 'Tasso di cambio fra le divise del bilancio', 2)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (41, 3, 1)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (41, 21, 2)

INSERT INTO [<Database Name>].dbo.FormulaSintassi (Codice, Tipo, Sintassi, Descrizione, Ordine) VALUES (50, 'Funzioni', 'ARROTONDA(Importo;Decimali)', 'Importo arrotondato', 1)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (50, 12, 1)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (50, 13, 2)

INSERT INTO [<Database Name>].dbo.FormulaSintassi (Codice, Tipo, Sintassi, Descrizione, Ordine) VALUES (51, 'Funzioni', 'SEPOSITIVO(Valore)', 'Il valore se positivo, altrimenti zero', 2)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (51, 14, 1)

INSERT INTO [<Database Name>].dbo.FormulaSintassi (Codice, Tipo, Sintassi, Descrizione, Ordine) VALUES (52, 'Funzioni', 'SENEGATIVO(Valore)', 'Il valore se negativo, altrimenti zero', 3)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (52, 14, 1)

INSERT INTO [<Database Name>].dbo.FormulaSintassi (Codice, Tipo, Sintassi, Descrizione, Ordine) VALUES (53, 'Funzioni', 'SOMMA(Valore;Secondo valore)', 'Somma di due valori', 4)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (53, 14, 1)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (53, 15, 2)

INSERT INTO [<Database Name>].dbo.FormulaSintassi (Codice, Tipo, Sintassi, Descrizione, Ordine) VALUES (54, 'Funzioni', 'CONCATENA(Testo;Secondo testo)', 'Unione di due testi', 5)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (54, 16, 1)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (54, 17, 2)

INSERT INTO [<Database Name>].dbo.FormulaSintassi (Codice, Tipo, Sintassi, Descrizione, Ordine) VALUES (55, 'Funzioni', 'FORMAT(Valore;Formato)', 'Valore formattato', 6)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (55, 14, 1)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (55, 18, 2)

INSERT INTO [<Database Name>].dbo.FormulaSintassi (Codice, Tipo, Sintassi, Descrizione, Ordine) VALUES (60, 'Dati Extra', 'EXTRA(Dato extra)', 'Valore di un dato extra del bilancio', 1)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (60, 19, 1)

INSERT INTO [<Database Name>].dbo.FormulaSintassi (Codice, Tipo, Sintassi, Descrizione, Ordine) VALUES (61, 'Dati Extra', 'EXTRA(Periodo;Dato extra)', 'Valore di un dato extra del bilancio del periodo', 2)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (61, 3, 1)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (61, 19, 2)

INSERT INTO [<Database Name>].dbo.FormulaSintassi (Codice, Tipo, Sintassi, Descrizione, Ordine) VALUES (70, 'Dati Esterni', 'DATIESTERNI(Nome colonna;Filtro)', 'Valore dei dati esterni', 1)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (70, 22, 1)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (70, 23, 2)

INSERT INTO [<Database Name>].dbo.FormulaSintassi (Codice, Tipo, Sintassi, Descrizione, Ordine) VALUES (71, 'Dati Esterni', 'SOMMADATIESTERNI(Nome colonna;Filtro)', 'Somma dei dati esterni', 2)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (71, 22, 1)

INSERT INTO [<Database Name>].dbo.FormuleParametri (CodFormula, CodParametro, Posizione) VALUES (71, 23, 2)

<END_SECTION>
