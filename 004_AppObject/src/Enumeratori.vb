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
End Enum

Public Enum EnvTypeApp
    APP_CONSOLIDATO = 9
    APP_CONSOLIDATO_BILANCIO = 81
    APP_CONSOLIDATO_SITO = 243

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
