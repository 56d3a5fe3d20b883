' Holds the environment shared by one application: two database connections, login, menu, tab,
' holding, company, period and user objects, plus paths, rounding, number format, language and
' version data. The constructor first runs DefaultSettings, which fills the per-user registry
' settings from Settings.xml and from the executable's assembly version. It then builds both
' EnvConn objects and passes them to the dependent objects, and finally reads version, application
' type and password mode back from the registry. GetAppConfig, SetAppConfig, GetVersionDB and
' EnvLanguageCode query tables through EnvConnGlobal. EnvHolding and EnvAziende only hold the
' current holding and company selection.
Imports Microsoft.VisualBasic.Constants
Imports Microsoft.VisualBasic.DateAndTime

Imports System.Globalization
Imports System.Threading
Imports System.Data.OleDb
Imports System.Math
Imports System.Text
Imports System.IO
Imports System.Security.Cryptography

''' <summary>
''' One instance per application code; the constructor creates each public Env* field once, and
''' these objects share the same EnvConnGlobal/EnvConnLocal pair.
''' </summary>
Public Class AppEnv
    '--------------------------------------------------------------------------------
    'Costanti
    Public Const PATH_STRUTTURE_NOTA As String = "\Strutture Base\Strutture Nota"
    Public Const PATH_STRUTTURE_LAYOUT As String = "\Strutture Base\Strutture Layout"
    Public Const PATH_NOTA As String = "\Strutture Base\Nota"

    Public Const PATH_AZIENDE As String = "\Documenti"

    ''' <summary>
    ''' Values of EnvConn.EnvDBState: NonInstallato is the -1 set when no catalog is configured or
    ''' the open failed.
    ''' </summary>
    Public Enum DBState
        NonInstallato = -1
    End Enum

    'Ambiente
    Public EnvConnGlobal As EnvConn
    Public EnvConnLocal As EnvConn

    Public EnvLogin As EnvLogin
    Public EnvMenu As EnvMenu
    Public EnvTabManager As TabManager
    Public EnvHolding As EnvHolding
    Public EnvAziende As EnvAziende
    Public EnvPeriodi As EnvPeriodi
    Public EnvUser As EnvUser

    Public MenuID As Integer
    Public VersioneChkDB As String
    Private prvCodApp As EnvCodApp
    ''' <summary>
    ''' Only the first character is used by EnvLanguageCode, and SetAppConfig writes the whole value
    ''' to the registry.
    ''' </summary>
    Private prvEnvLanguage As String = "IT"
    Private prvPathApp As String = ""
    Private prvPathBck As String = ""
    ''' <summary>
    ''' Kept as "T"/"F" text rather than Boolean; it stays empty until GetAppConfig or the
    ''' IsLocalPath setter runs, and empty reads as False.
    ''' </summary>
    Private prvIsLocalPath As String = ""

    ''' <summary>
    ''' These three have no setters, so they keep these defaults regardless of the thread culture
    ''' exposed by SystemNumberFormat.
    ''' </summary>
    Private prvFormatoValuta As String = "#,##0.#####"
    Private prvSeparatoreDecimale As Char = "."
    Private prvRaggruppamentoCifre As Char = ","

    Private prvCriterioArrotondamento As CriterioArrotondamento
    Private prvTipoArrotondamento As TipoArrotondamento

    Private prvApplContainer As Form

    'Informazioni versione
    Private prvVersion As String
    Private prvVersionDB As String
    Private prvVersionRequest As String

    'Specifica gestionale 
    Private prvTypeApp As String
    'Password criptata/chiara
    Private prvEncryptedPwd As Boolean = False
    'Numero di personalizzazioni database gestite
    Private prvNumDBGestiti As Integer = 999999
    Private prvDBCapoGruppo As Boolean = True
    Private prvFonteDatiExtra As Boolean = False
    Private prvGestioneXBRL As Boolean = True
    Private prvEsportazioneExtra As Boolean = False

    ''' <summary>
    ''' EncryptPwd and DecryptPwd both take their key and IV from this string, so changing it leaves
    ''' stored encrypted passwords unreadable.
    ''' </summary>
    Private Shared prvChiaveCifratura As String = "ENCRYPTION_KEY_PLACEHOLDER_0123456789"

    ''' <summary>
    ''' An empty startup path makes DefaultSettings skip the XML import and only refresh the version
    ''' setting.
    ''' </summary>
    Public Sub New(ByVal CodiceApplicazione As EnvCodApp)
        Me.New(CodiceApplicazione, "")
    End Sub

    Public Sub New(ByVal CodiceApplicazione As EnvCodApp, ByVal PathStartup As String)
        prvCodApp = CodiceApplicazione

        ' This must run before the GetSetting calls below, so that they read the values it has
        ' just imported.
        DefaultSettings(PathStartup)

        EnvConnGlobal = New EnvConn(prvCodApp)
        EnvConnLocal = New EnvConn(prvCodApp)

        EnvLogin = New EnvLogin
        EnvMenu = New EnvMenu
        EnvTabManager = New TabManager(EnvConnGlobal, EnvConnLocal)
        EnvHolding = New EnvHolding(EnvConnGlobal)
        EnvAziende = New EnvAziende(EnvConnGlobal)
        EnvPeriodi = New EnvPeriodi(EnvConnGlobal, EnvConnLocal)
        ' The consolidation application uses the EnvUser overload that also receives the holding
        ' object.
        If CodiceApplicazione = EnvCodApp.APP_CONSOLIDATO Then
            EnvUser = New EnvUser(EnvConnGlobal, EnvAziende, EnvHolding, EnvPeriodi, EnvLogin)
        Else
            EnvUser = New EnvUser(EnvConnGlobal, EnvAziende, EnvPeriodi, EnvLogin)
        End If

        ' If the executable was found, DefaultSettings has just overwritten Versione with its
        ' assembly version. Otherwise this is the value from Settings.xml or from an earlier run.
        prvVersion = GetSetting(GetAppName(prvCodApp), "Settings", "Versione", "")
        prvTypeApp = GetSetting(GetAppName(prvCodApp), "Settings", "Applicazione", "")

        ' True only when the setting is exactly "1"; a missing or other value means plain
        ' passwords.
        prvEncryptedPwd = IIf(GetSetting(GetAppName(prvCodApp), "Settings", "EncryptedPwd", "") = "1", True, False)
    End Sub

    Private Sub DefaultSettings(ByVal Path As String)
        Dim Xmlr As Xml.XmlTextReader
        'Azione eseguita una sola volta
        If Path <> "" And GetSetting(AppObject.AppEnv.GetAppName(prvCodApp), "Connessione", "Data Source", "") = "" Then
            Xmlr = Nothing
            Try
                Xmlr = New Xml.XmlTextReader(Path & "\Settings.xml")
                ' No resolver, so external resources such as DTDs are not fetched while parsing.
                Xmlr.XmlResolver = Nothing
                ' With whitespace skipped, the single Read after a start tag lands directly on its
                ' text node.
                Xmlr.WhitespaceHandling = Xml.WhitespaceHandling.None

                Do While Xmlr.Read()
                    Select Case Xmlr.NodeType
                        Case Xml.XmlNodeType.Element
                            Select Case Xmlr.Name
                                Case "DataSource"
                                    ' Steps onto the element's content and stores its Value; each
                                    ' element is expected to hold plain text.
                                    Xmlr.Read()
                                    SaveSetting(AppObject.AppEnv.GetAppName(prvCodApp), "Connessione", "Data Source", Xmlr.Value)
                                Case "InitialCatalog"
                                    Xmlr.Read()
                                    SaveSetting(AppObject.AppEnv.GetAppName(prvCodApp), "Connessione", "Initial Catalog", Xmlr.Value)
                                Case "IntegratedSecurity"
                                    Xmlr.Read()
                                    SaveSetting(AppObject.AppEnv.GetAppName(prvCodApp), "Connessione", "Integrated Security", Xmlr.Value)
                                Case "Password"
                                    Xmlr.Read()
                                    SaveSetting(AppObject.AppEnv.GetAppName(prvCodApp), "Connessione", "Password", Xmlr.Value)
                                Case "Provider"
                                    Xmlr.Read()
                                    SaveSetting(AppObject.AppEnv.GetAppName(prvCodApp), "Connessione", "Provider", Xmlr.Value)
                                Case "UserID"
                                    Xmlr.Read()
                                    SaveSetting(AppObject.AppEnv.GetAppName(prvCodApp), "Connessione", "User ID", Xmlr.Value)
                                Case "EncryptedPwd"
                                    Xmlr.Read()
                                    SaveSetting(AppObject.AppEnv.GetAppName(prvCodApp), "Settings", "EncryptedPwd", Xmlr.Value)
                                Case "Language"
                                    Xmlr.Read()
                                    SaveSetting(AppObject.AppEnv.GetAppName(prvCodApp), "Settings", "Language", Xmlr.Value)
                                Case "Versione"
                                    Xmlr.Read()
                                    SaveSetting(AppObject.AppEnv.GetAppName(prvCodApp), "Settings", "Versione", Xmlr.Value)
                            End Select
                    End Select
                Loop
            Catch ex As SystemException
                ' A missing Settings.xml is ignored silently; a message appears only when the file
                ' exists but reading it raised an error.
                If File.Exists(Path & "\Settings.xml") Then MsgBox("Errore durante la lettura del file Settings.xml", Microsoft.VisualBasic.MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical)
            Finally
                If Not (Xmlr Is Nothing) Then Xmlr.Close()
            End Try
        End If

        'Setta la versione della specifica
        Dim strPath As String = System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, AppEnv.GetExecName(prvCodApp))
        Dim asm As Reflection.Assembly

        If File.Exists(strPath) Then
            ' Reflection-only load reads the assembly metadata without running its code, which is
            ' enough to get the version.
            asm = System.Reflection.Assembly.ReflectionOnlyLoadFrom(strPath)
            Dim asmName As Reflection.AssemblyName = asm.GetName()

            ' Replaces any Versione imported from Settings.xml.
            SaveSetting(AppEnv.GetAppName(prvCodApp), "Settings", "Versione", asmName.Version.ToString())
        End If
    End Sub

    Public Property NumeroDBGestiti() As Integer
        Get
            NumeroDBGestiti = prvNumDBGestiti
        End Get
        Set(ByVal Value As Integer)
            prvNumDBGestiti = Value
        End Set
    End Property

    Public Property FonteDatiEsterna() As Boolean
        Get
            FonteDatiEsterna = prvFonteDatiExtra
        End Get
        Set(ByVal Value As Boolean)
            prvFonteDatiExtra = Value
        End Set
    End Property

    ''' <summary>
    ''' Only GetAppConfig changes this, from the DBCapoGruppo column; it defaults to True.
    ''' </summary>
    Public ReadOnly Property DBCapoGruppo() As Boolean
        Get
            DBCapoGruppo = prvDBCapoGruppo
        End Get
    End Property

    Public ReadOnly Property CodiceApplicazione() As EnvCodApp
        Get
            CodiceApplicazione = prvCodApp
        End Get
    End Property

    Public ReadOnly Property EncryptedPwd() As Boolean
        Get
            EncryptedPwd = prvEncryptedPwd
        End Get
    End Property

    Public ReadOnly Property Version() As String
        Get
            Version = prvVersion
        End Get
    End Property
    Public ReadOnly Property VersionRequest() As String
        Get
            VersionRequest = prvVersionRequest
        End Get
    End Property
    Public ReadOnly Property VersionDB() As String
        Get
            VersionDB = prvVersionDB
        End Get
    End Property

    ''' <summary>
    ''' Only the consolidation code has subtypes, chosen by the Applicazione registry value
    ''' "Bilancio" or "Sito"; any other code gets -1 converted to the enum.
    ''' </summary>
    Public ReadOnly Property TipoApplicazione() As EnvTypeApp
        Get
            If prvCodApp = EnvCodApp.APP_CONSOLIDATO Then
                Select Case prvTypeApp
                    Case "Bilancio"
                        TipoApplicazione = EnvTypeApp.APP_CONSOLIDATO_BILANCIO
                    Case "Sito"
                        TipoApplicazione = EnvTypeApp.APP_CONSOLIDATO_SITO
                    Case Else
                        TipoApplicazione = EnvTypeApp.APP_CONSOLIDATO
                End Select
            Else
                TipoApplicazione = -1
            End If
        End Get
    End Property

    Public ReadOnly Property FormatoValuta() As String
        Get
            FormatoValuta = prvFormatoValuta
        End Get
    End Property
    Public ReadOnly Property SeparatoreDecimale() As Char
        Get
            SeparatoreDecimale = prvSeparatoreDecimale
        End Get
    End Property
    Public ReadOnly Property RaggruppamentoCifre() As Char
        Get
            RaggruppamentoCifre = prvRaggruppamentoCifre
        End Get
    End Property

    ''' <summary>
    ''' Read live from the current thread culture on each call.
    ''' </summary>
    Public ReadOnly Property SystemNumberFormat() As NumberFormatInfo
        Get
            SystemNumberFormat = Thread.CurrentThread.CurrentCulture.NumberFormat
        End Get
    End Property

    Public Property ApplContainer() As Form
        Get
            ApplContainer = prvApplContainer
        End Get
        Set(ByVal Value As Form)
            ' Only the first form assigned is kept; later assignments are ignored while one is
            ' held.
            If prvApplContainer Is Nothing Then prvApplContainer = Value
        End Set
    End Property

    Public Property EnvLanguage() As String
        Get
            EnvLanguage = prvEnvLanguage
        End Get
        Set(ByVal Value As String)
            prvEnvLanguage = Value
        End Set
    End Property

    ''' <summary>
    ''' Queries the Traduzioni table on every read; an empty language throws in Substring, and no
    ''' matching row gives 0.
    ''' </summary>
    Public ReadOnly Property EnvLanguageCode() As Integer
        Get
            Dim EnvLanguageCd As Integer
            Dim AdoTraduzioni As New AppDBBaseClass.Traduzioni(EnvConnGlobal.Conn, "Traduzioni")
            ' Matches on the first letter only, e.g. "IT" becomes Sigla='I'; single quotes are
            ' doubled for the SQL literal.
            AdoTraduzioni.WhereString = "Sigla='" & prvEnvLanguage.Substring(0, 1).Replace("'", "''") & "'"
            AdoTraduzioni.GetTable()
            If AdoTraduzioni.GetDataTable.Rows.Count > 0 Then
                EnvLanguageCd = AdoTraduzioni.GetDataTable.Rows(0)("Codice")
            End If
            EnvLanguageCode = EnvLanguageCd
        End Get
    End Property

    Public Property Path() As String
        Get
            Path = prvPathApp
        End Get
        Set(ByVal Value As String)
            prvPathApp = Value
        End Set
    End Property
    Public Property PathBck() As String
        Get
            PathBck = prvPathBck
        End Get
        Set(ByVal Value As String)
            prvPathBck = Value
        End Set
    End Property
    ''' <summary>
    ''' True only for "T", so an unset value reads as False.
    ''' </summary>
    Public Property IsLocalPath() As Boolean
        Get
            IsLocalPath = IIf(prvIsLocalPath = "T", True, False)
        End Get
        Set(ByVal Value As Boolean)
            prvIsLocalPath = IIf(Value = True, "T", "F")
        End Set
    End Property
    Public Property EnvCriterioArrotondamento() As CriterioArrotondamento
        Get
            EnvCriterioArrotondamento = prvCriterioArrotondamento
        End Get
        Set(ByVal Value As CriterioArrotondamento)
            prvCriterioArrotondamento = Value
        End Set
    End Property
    Public Property EnvTipoArrotondamento() As TipoArrotondamento
        Get
            EnvTipoArrotondamento = prvTipoArrotondamento
        End Get
        Set(ByVal Value As TipoArrotondamento)
            prvTipoArrotondamento = Value
        End Set
    End Property
    Public Property GestioneXBRL() As Boolean
        Get
            GestioneXBRL = prvGestioneXBRL
        End Get
        Set(ByVal Value As Boolean)
            prvGestioneXBRL = Value
        End Set
    End Property
    Public Property EsportazioneExtra() As Boolean
        Get
            EsportazioneExtra = prvEsportazioneExtra
        End Get
        Set(ByVal Value As Boolean)
            prvEsportazioneExtra = Value
        End Set
    End Property

    ''' <summary>
    ''' Gives the registry application name that every GetSetting/SaveSetting call here uses;
    ''' unknown codes give an empty string.
    ''' </summary>
    Public Shared Function GetAppName(ByVal prvCodApp As EnvCodApp) As String
        Select Case prvCodApp
            Case EnvCodApp.APP_BILANCIO
                GetAppName = "Merger.NET"
            Case EnvCodApp.APP_RENDICONTO
                GetAppName = "Rendiconto.NET"
            Case EnvCodApp.APP_CONSOLIDATO
                GetAppName = "Consolidato.NET"
            Case Else
                GetAppName = ""
        End Select
    End Function

    ''' <summary>
    ''' Gives the executable file name whose assembly version DefaultSettings records; unknown codes
    ''' give an empty string.
    ''' </summary>
    Public Shared Function GetExecName(ByVal prvCodApp As EnvCodApp) As String
        Select Case prvCodApp
            Case EnvCodApp.APP_BILANCIO
                GetExecName = "NotaUE.NET.exe"
            Case EnvCodApp.APP_RENDICONTO
                GetExecName = "Rendiconto.NET.exe"
            Case EnvCodApp.APP_CONSOLIDATO
                GetExecName = "Merger.NET.exe"
            Case Else
                GetExecName = ""
        End Select
    End Function

    ''' <summary>
    ''' Loads the AppConfigurazione row for this application code; appending "" turns DBNull into an
    ''' empty string. The per-user registry then decides whether Path is replaced by a local one,
    ''' while PathBck always keeps the database value.
    ''' </summary>
    Public Function GetAppConfig()
        Dim AdoAppConfig As AppDBBaseClass.Configurazione = New AppDBBaseClass.Configurazione(EnvConnGlobal.Conn, "AppConfigurazione", CodiceApplicazione)
        AdoAppConfig.GetTable()

        If Not AdoAppConfig.NoMoreRows Then
            prvPathApp = AdoAppConfig("Path") & ""
            prvPathBck = AdoAppConfig("PathBackup") & ""
            prvCriterioArrotondamento = CType(AdoAppConfig("CriterioArrotondamento"), CriterioArrotondamento)
            ' "T" is the only value read as True for both flags.
            prvDBCapoGruppo = IIf(AdoAppConfig("DBCapoGruppo") = "T", True, False)
            prvEsportazioneExtra = IIf(AdoAppConfig("EsportazioneExtra") & "" = "T", True, False)
        End If

        prvIsLocalPath = IIf(GetSetting(GetAppName(prvCodApp), "Utente", "IsLocalPath", "0") = "1", "T", "F")
        ' A local path overrides the shared database path for this user only.
        If prvIsLocalPath = "T" Then prvPathApp = GetSetting(GetAppName(prvCodApp), "Utente", "Path", "")
    End Function

    ''' <summary>
    ''' Writes back what GetAppConfig loaded. The database Path and PathBackup are updated only when
    ''' the path is not local, so a per-user path never overwrites the shared one, and the rounding
    ''' criterion is saved whenever the row exists.
    ''' </summary>
    Public Function SetAppConfig()
        Dim AdoAppConfig As AppDBBaseClass.Configurazione = New AppDBBaseClass.Configurazione(EnvConnGlobal.Conn, "AppConfigurazione", CodiceApplicazione)
        AdoAppConfig.GetTable()

        If Not AdoAppConfig.NoMoreRows Then
            If prvIsLocalPath = "F" Then
                AdoAppConfig("Path") = prvPathApp
                AdoAppConfig("PathBackup") = prvPathBck
            End If
            AdoAppConfig("CriterioArrotondamento") = prvCriterioArrotondamento
            AdoAppConfig.Update()
        End If

        ' The local-path choice, the local path itself and the language are stored in the user's
        ' registry, even when no configuration row was found.
        SaveSetting(GetAppName(prvCodApp), "Utente", "IsLocalPath", IIf(prvIsLocalPath = "T", "1", "0"))
        If prvIsLocalPath = "T" Then SaveSetting(GetAppName(prvCodApp), "Utente", "Path", prvPathApp)

        SaveSetting(GetAppName(prvCodApp), "Settings", "Language", prvEnvLanguage)
    End Function

    ''' <summary>
    ''' Loads the database version and the minimum program version from the Configurazione table;
    ''' both keep their previous values when there is no row.
    ''' </summary>
    Public Function GetVersionDB()
        Dim AdoConfig As AppDBBaseClass.Configurazione = New AppDBBaseClass.Configurazione(EnvConnGlobal.Conn, "Configurazione", CodiceApplicazione)
        AdoConfig.GetTable()
        If Not AdoConfig.NoMoreRows Then
            prvVersionDB = AdoConfig("VersioneDB") & ""
            prvVersionRequest = AdoConfig("VersionePRG") & ""
        End If
    End Function

    ''' <summary>
    ''' With no requirement the check passes. Otherwise both strings are compared as System.Version,
    ''' e.g. "2.10.0" against "2.9.0" gives True because 10 &gt; 9.
    ''' </summary>
    Public Function CheckVersion() As Boolean
        If prvVersionRequest & "" = "" Then Return True

        Try
            Return New System.Version(prvVersion).CompareTo(New System.Version(prvVersionRequest)) >= 0
        Catch ex As SystemException
            ' If either string is not a valid version, plain string comparison is used, where
            ' "2.10" sorts before "2.9".
            Return prvVersion >= prvVersionRequest
        End Try
    End Function

    ''' <summary>
    ''' Rounds to an integer, away from zero when the fraction is large enough; Dato - (Dato -
    ''' Fix(Dato)) is just the truncated value. For 2.5, Maggiore05 gives 2 and MaggioreUguale05
    ''' gives 3; for -2.7 both give -2 + Sign(-2.7) = -3.
    ''' </summary>
    Public Function Arrotonda(ByRef CriterioArrotondamento As CriterioArrotondamento, ByVal Dato As Decimal) As Decimal
        Select Case CriterioArrotondamento
            Case CriterioArrotondamento.Maggiore05
                If Abs(Dato - Fix(Dato)) > 0.5 Then
                    Arrotonda = Dato - (Dato - Fix(Dato)) + (1 * Math.Sign(Dato))
                Else
                    Arrotonda = Dato - (Dato - Fix(Dato))
                End If
            Case CriterioArrotondamento.MaggioreUguale05
                If Abs(Dato - Fix(Dato)) >= 0.5 Then
                    Arrotonda = Dato - (Dato - Fix(Dato)) + (1 * Math.Sign(Dato))
                Else
                    Arrotonda = Dato - (Dato - Fix(Dato))
                End If
        End Select
    End Function

    ''' <summary>
    ''' Scales to an integer, rounds, then scales back, e.g. 2.45 with 1 decimal under
    ''' MaggioreUguale05: 24.5 becomes 25, then 2.5.
    ''' </summary>
    Public Function Arrotonda(ByRef CriterioArrotondamento As CriterioArrotondamento, ByVal Dato As Decimal, ByVal NumeroDecimali As Integer) As Decimal
        Return Me.Arrotonda(CriterioArrotondamento, Dato * 10 ^ NumeroDecimali) / (10 ^ NumeroDecimali)
    End Function

    ''' <summary>
    ''' Converts an analyzer result only when the error is NO_ERROR or OBJECT_NOT_FOUND; any other
    ''' error, or a value CDec cannot convert, gives 0.
    ''' </summary>
    Public Function ToDec(ByVal Risultato As Object, ByVal Errore As Analizzatore.ErrorType) As Decimal
        If Errore = Analizzatore.ErrorType.NO_ERROR Then
            Try
                ToDec = CDec(Risultato)
            Catch
                ToDec = 0
            End Try
        ElseIf Errore = Analizzatore.ErrorType.OBJECT_NOT_FOUND Then
            Try
                ToDec = CDec(Risultato)
            Catch
                ToDec = 0
            End Try
        Else
            ToDec = 0
        End If
    End Function

    ''' <summary>
    ''' Replaces only the first case-insensitive match; InStr is 1-based, so subtracting 1 gives the
    ''' 0-based index that Remove and Insert need.
    ''' </summary>
    Private Function strReplace(ByVal strSource As String, ByVal strSearch As String, ByVal strValue As String) As String
        If InStr(strSource, strSearch, CompareMethod.Text) > 0 Then
            Dim intPos As Integer = InStr(strSource, strSearch, CompareMethod.Text) - 1

            strSource = strSource.Remove(intPos, strSearch.Length)
            strSource = strSource.Insert(intPos, strValue)
        End If

        Return strSource
    End Function

    ''' <summary>
    ''' Each non-empty argument fills the first remaining "%?", e.g. ("%? di %?", "A", "B") gives "A
    ''' di B". Empty arguments are skipped, so ("%? di %?", "", "B") gives "B di %?". A value that
    ''' itself contains "%?" would be filled by the next argument.
    ''' </summary>
    Public Function ReplaceSTR(ByVal strSource As String, ByVal ParamArray Args() As String) As String
        Dim Param As Object = "%?"
        Dim strRet As String = strSource

        For i As Integer = 0 To UBound(Args)
            If Args(i) <> "" Then strRet = strReplace(strRet, Param, Args(i))
        Next i

        Return strRet
    End Function

    ''' <summary>
    ''' Returns Nothing for null or empty input. Otherwise the text is encrypted with RC2 in ASCII
    ''' bytes, so non-ASCII characters become "?", and the result is returned as Base64.
    ''' </summary>
    Public Shared Function EncryptPwd(ByVal Value As String) As String
        Dim tdes As New RC2CryptoServiceProvider()
        Dim bKey(16) As Byte
        Dim bIV(16) As Byte
        Dim txtUTF7 As System.Text.Encoding = System.Text.Encoding.ASCII

        If Value Is Nothing OrElse Value.Length = 0 Then Return Nothing

        ' Key and IV are 16 ASCII characters each, taken from positions 5 and 10 of the shared key
        ' string; 16 bytes match the 128-bit key size set below.
        bKey = txtUTF7.GetBytes(prvChiaveCifratura.ToCharArray(5, 16))
        bIV = txtUTF7.GetBytes(prvChiaveCifratura.ToCharArray(10, 16))
        tdes.KeySize = 128
        ' Zero padding adds no length marker, which is why DecryptPwd cuts the result at the first
        ' zero character.
        tdes.Padding = PaddingMode.Zeros

        Dim trnsfrm As ICryptoTransform = tdes.CreateEncryptor(bKey, bIV)
        Dim ms As New MemoryStream
        Dim cs As CryptoStream = New CryptoStream(ms, trnsfrm, CryptoStreamMode.Write)

        Try
            cs.Write(txtUTF7.GetBytes(Value), 0, txtUTF7.GetBytes(Value).Length)
        Catch ex As Exception
            MsgBox("Errore durante la cifratura dati", Microsoft.VisualBasic.MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical)
        Finally
            ' FlushFinalBlock emits the last padded block; it runs in Finally, so output is
            ' produced even after a failed write.
            cs.FlushFinalBlock()
            cs.Close()
        End Try

        Return Convert.ToBase64String(ms.ToArray)
    End Function

    ''' <summary>
    ''' Reverses EncryptPwd with the same key, IV and padding. The input must be Base64 produced by
    ''' it, and Nothing is returned for null or empty input.
    ''' </summary>
    Public Shared Function DecryptPwd(ByVal Value As String) As String
        Dim tdes As New RC2CryptoServiceProvider()
        Dim bKey(512) As Byte
        Dim bIV(16) As Byte
        Dim txtUTF7 As System.Text.Encoding = System.Text.Encoding.ASCII

        If Value Is Nothing OrElse Value.Length = 0 Then Return Nothing

        bKey = txtUTF7.GetBytes(prvChiaveCifratura.ToCharArray(5, 16))
        bIV = txtUTF7.GetBytes(prvChiaveCifratura.ToCharArray(10, 16))
        tdes.KeySize = 128
        tdes.Padding = PaddingMode.Zeros

        Dim trnsfrm As ICryptoTransform = tdes.CreateDecryptor(bKey, bIV)
        Dim ms As New MemoryStream
        Dim cs As CryptoStream = New CryptoStream(ms, trnsfrm, CryptoStreamMode.Write)

        Try
            cs.Write(Convert.FromBase64String(Value), 0, Convert.FromBase64String(Value).Length)
        Catch ex As Exception
            MsgBox("Errore durante la cifratura dati", Microsoft.VisualBasic.MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical)
        Finally
            cs.FlushFinalBlock()
            cs.Close()
        End Try

        ' The zero padding is removed by cutting at the first Chr(0); when there is none, IndexOf
        ' gives -1 and the whole text is returned.
        Dim Pos As Integer = txtUTF7.GetString(ms.ToArray).IndexOf(Chr(0))

        If Pos > 0 Then
            Return txtUTF7.GetString(ms.ToArray).Substring(0, Pos)
        Else
            Return txtUTF7.GetString(ms.ToArray).Substring(0)
        End If
    End Function
    ''' <summary>
    ''' The ASCII bytes are hashed with MD5 and returned as Base64; the 16-byte digest always gives
    ''' 24 characters, and equal input gives equal output, so stored hashes can be compared
    ''' directly.
    ''' </summary>
    Public Shared Function HashPwd(ByVal Value As String) As String
        Dim txtUTF7 As System.Text.Encoding = System.Text.Encoding.ASCII
        Dim chiperService As New MD5CryptoServiceProvider
        HashPwd = Convert.ToBase64String(chiperService.ComputeHash(txtUTF7.GetBytes(Value)))
    End Function
    ''' <summary>
    ''' Creates nothing: DefaultSettings is not run, and the Env* objects and connections stay
    ''' Nothing.
    ''' </summary>
    Public Sub New()
    End Sub
End Class

''' <summary>
''' Holds the current holding id, which only SetHolding changes; it starts at 0.
''' </summary>
Public Class EnvHolding
    Private prvHoldingCorrente As Integer
    Private prvEnvConn As EnvConn


    Public Sub New(ByRef EnvConn As EnvConn)
        prvEnvConn = EnvConn
    End Sub

    Public ReadOnly Property HoldingCorrente() As Integer
        Get
            HoldingCorrente = prvHoldingCorrente
        End Get
    End Property

    Public Sub SetHolding(ByVal Holding As Integer)
        prvHoldingCorrente = Holding
    End Sub
End Class

''' <summary>
''' Holds the selected company's id, code, name and role; each is changed only through its setter
''' method or property.
''' </summary>
Public Class EnvAziende
    ''' <summary>
    ''' Starts at 0, and Ruolo returns it as an Integer.
    ''' </summary>
    Private prvRuolo As AppDBBaseClass.StruttureHolding.RuoloSocieta = 0
    Private prvAziendaCorrente As Integer
    Private prvEnvConn As EnvConn
    Private prvRagioneSociale As String
    Private prvCodAzienda As String

    Public Sub New(ByRef EnvConn As EnvConn)
        prvEnvConn = EnvConn
    End Sub

    Public ReadOnly Property Ruolo() As Integer
        Get
            Ruolo = prvRuolo
        End Get
    End Property

    Public ReadOnly Property AziendaCorrente() As Integer
        Get
            AziendaCorrente = prvAziendaCorrente
        End Get
    End Property

    Public Property CodAzienda() As String
        Get
            CodAzienda = prvCodAzienda
        End Get
        Set(ByVal Value As String)
            prvCodAzienda = Value
        End Set
    End Property

    Public ReadOnly Property RagioneSociale() As String
        Get
            RagioneSociale = prvRagioneSociale
        End Get
    End Property
    Public Sub SetAzienda(ByVal Azienda As Integer)
        prvAziendaCorrente = Azienda
    End Sub

    ''' <summary>
    ''' Sets the id through the one-argument overload and then the name; calling that overload alone
    ''' leaves the previous name in place.
    ''' </summary>
    Public Sub SetAzienda(ByVal Azienda As Integer, ByVal RagioneSociale As String)
        SetAzienda(Azienda)
        prvRagioneSociale = RagioneSociale
    End Sub

    Public Sub SetRuolo(ByVal Value As AppDBBaseClass.StruttureHolding.RuoloSocieta)
        prvRuolo = Value
    End Sub

    ''' <summary>
    ''' Leaves prvEnvConn as Nothing; only the other constructor stores a connection.
    ''' </summary>
    Public Sub New()
    End Sub
End Class
