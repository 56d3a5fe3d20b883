Public Interface ILog
    Sub WriteLog(ByVal strMsg As String, ByVal eLogType As EventLogEntryType)
End Interface

Public Enum TemplateTipoContenuto
    Null = 0
    Importo = 1
    Descrizione = 2
    Percentuale = 3
    Conto = 4
    Sottoconto = 5
End Enum

''' <summary>
''' Starts at 1, so an unset value of 0 names no rounding mode.
''' </summary>
Public Enum TipoArrotondamento
    Nessuno = 1
    Su_Conto = 2
    Su_Sottoconto = 3
End Enum

Public Enum UserGroup
    Administrators = 0
    Users = 1
    Power_Users = 2
    ' Groups 3 and 4 are not among the groups the base archives create.
    ViewerUtente = 3
    Assistenza = 4
End Enum

Public Enum EnvTypeApp
    ' A company's application without reclassified balances, a type that TipoApplicazione
    ' never returns: Bilancio.NET and Rendiconto.NET offer reclassifications.
    Azienda = 2187
    APP_CONSOLIDATO = 9
    APP_CONSOLIDATO_BILANCIO = 81
    APP_CONSOLIDATO_SITO = 243
    ' A type that TipoApplicazione never returns.
    CadServer = 729

End Enum

''' <summary>
''' Starts at 1 too; an unset 0 matches no member.
''' </summary>
Public Enum TipoFormula
    Indeterminata = 1
    [Null] = 2
    Numero = 3
    Stringa = 4
End Enum

''' <summary>
''' Slot indexes of EnvPeriodi: PeriodoA is slot 0 (letter "A") up to PeriodoE, slot 4 ("E").
''' </summary>
Public Enum EnvPeriodo
    PeriodoA = 0
    PeriodoB = 1
    PeriodoC = 2
    PeriodoD = 3
    PeriodoE = 4
End Enum

''' <summary>
''' EnvLogin.LoginState holds the user's ID after a login. AppClose is the -1 it holds when no user
''' is logged in: before any login and after a failed one.
''' </summary>
Public Enum EnvLoginState
    AppClose = -1
End Enum
