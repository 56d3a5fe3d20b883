Namespace AppBase
    ''' <summary>
    ''' What the "Nuovo" button of GestioneBilancioForm does: a new balance (filled from the
    ''' default balance parameters), a reclassification of an existing one, or an import from a file.
    ''' </summary>
    Public Enum TipoGenerazione As Integer
        Bilancio = 0
        Riclassifica = 2
        Importa_Bilancio = 3
    End Enum
End Namespace
