Namespace AppBase
    ''' <summary>
    ''' How a balance (BilanciTeste.Origine) was made: from its company's data, composed
    ''' (aggregated) from other balances, reclassified from another balance, or imported from a file.
    ''' </summary>
    Public Enum Origine As Integer
        Bilancio = 0
        Bilancio_Composto = 1
        Bilancio_Riclassificato = 2
        Bilancio_Importato = 3
    End Enum
End Namespace
