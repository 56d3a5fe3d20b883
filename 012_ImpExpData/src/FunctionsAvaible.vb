''' <summary>
''' Selects whether data moves from files into tables or back.
''' </summary>
Public Enum FunctionsAvaible As Integer
    [IMPORT] = 0  'importa dati da file dentro le tabelle
    [EXPORT] = 1  'esporta dati da tabelle creando file
End Enum
