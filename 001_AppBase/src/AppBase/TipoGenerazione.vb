Namespace AppBase
    ''' <summary>
    ''' What the "Nuovo" button of GestioneBilancioForm does: a new balance, a copy of an existing
    ''' one, a reclassification of an existing one, or an import from a file.
    ''' </summary>
    Public Enum TipoGenerazione As Integer
        Bilancio = 0
        Copia = 1
        Riclassifica = 2
        Importa_Bilancio = 3
    End Enum
End Namespace
