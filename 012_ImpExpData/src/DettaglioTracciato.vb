''' <summary>
''' Import layout settings, built once per layout from its header row and field rows.
''' </summary>
Friend Class DettaglioTracciato
    Public TipoTracciato As ExtSrcTxt.TypeIE   ' Tracciato originale
    Public TipoTabella As String
    Public FieldSeparator As String         ' Separatore di campo per i tracciati a separatori
    Public FieldFromTo(,) As Integer        ' Posizione dei campi su tracciati a lunghezza fissa
    Public FieldExtName() As Integer        ' Nome dei campi del tracciato
    Public NumFieldExpected As Integer      ' Numero di campi su ciascuna riga
    Public CodDBLocPos As Integer           ' Posizione del codice dl DBLoc
    Public CodTabellaPos As Integer         ' Posizione del codice tabella
    Public RigaIDPos As Integer             ' Posizione del progressivo di riga
    Public StructureRowDT As DataTable
    Public StructureRowOrd As DataView      ' Struttura delle colonne del tracciato per righe
    Public SaltaRigaSeErrore As Boolean
    Public DecimalSeparator As String   ' Separatore decimali utilizzato nel file di importazione
    Public GroupSeparator As String     ' Separatore delle migliaia usato nel file di importazione
    ''' <summary>
    ''' Costruttore della classe; viene passata in ingresso la descrizione del tracciato
    ''' e la descrizione delle colonne del tracciato in modo da ottenere tutte le informazioni
    ''' necessarie per leggere i dati effettivi dal file da importare
    ''' </summary>
    Public Sub New(ByVal StructureHead As AppDBBaseClass.TracciatoTeste, ByVal StructureRow As AppDBBaseClass.TracciatoRighe)
        ' *********************************************************
        '   PROCEDURE per inizializzare la classe con tutti i parametri
        '   necessari a decidere come effettuare la decodifica
        ' *********************************************************
        Dim i As Integer

        ' One field row per field, so the row count is the number of fields expected on each line.
        NumFieldExpected = StructureRow.RecordCount
        TipoTracciato = StructureHead.Item("TipoFlusso")
        TipoTabella = StructureHead.Item("NomeTabella")

        ' Only a null or "F" leaves row skipping off; any other value turns it on.
        SaltaRigaSeErrore = If(IsDBNull(StructureHead.Item("NonImportareRigaSeErrore")) _
                                OrElse StructureHead.Item("NonImportareRigaSeErrore") = "F", False, True)
        ' When the layout gives no separator, the current culture's currency separators are used,
        ' so the same file may parse differently on machines with other regional settings.
        If IsDBNull(StructureHead.Item("SeparatoreDecimali")) Then
            DecimalSeparator = System.Windows.Forms.Application.CurrentCulture.NumberFormat.CurrencyDecimalSeparator
        Else
            DecimalSeparator = StructureHead.Item("SeparatoreDecimali")
        End If
        If IsDBNull(StructureHead.Item("SeparatoreMigliaia")) Then
            GroupSeparator = System.Windows.Forms.Application.CurrentCulture.NumberFormat.CurrencyGroupSeparator
        Else
            GroupSeparator = StructureHead.Item("SeparatoreMigliaia")
        End If
        ' The view sorts a copy, leaving the StructureRow cursor used below where it is.
        StructureRowDT = StructureRow.GetDataTable.Copy
        StructureRowOrd = New DataView(StructureRowDT)
        ' This sort order fixes the order of FieldFromTo entries, whatever order StructureRow
        ' returns.
        StructureRowOrd.Sort = "Codice,Sequenza,NomeCampoExt"
        If TipoTracciato = ExtSrcTxt.TypeIE.Separator Then

            FieldSeparator = StructureHead.Item("SeparatoreCampo")

            ' Walks the StructureRow cursor from its current row, so it must start on the first
            ' row. Key fields not found keep position 0.
            For i = 0 To NumFieldExpected - 1
                ' Se il nome del campo interno è il numero riga allora imposta la posizione di riga
                If UCase(StructureRow.Item("NomeCampoInt")) = "CODLOCDB" Then
                    CodDBLocPos = StructureRow.Item("CampoExtDa")
                ElseIf UCase(StructureRow.Item("NomeCampoInt")) = "CODTABELLA" Then
                    CodTabellaPos = StructureRow.Item("CampoExtDa")
                ElseIf UCase(StructureRow.Item("NomeCampoInt")) = "POSRIGA" Then
                    RigaIDPos = StructureRow.Item("CampoExtDa")
                End If
                StructureRow.GetNextRow()
            Next i
        Else
            ' Imposta l'array delle posizioni dei campi
            ReDim FieldFromTo(NumFieldExpected - 1, 1)
            For i = 0 To NumFieldExpected - 1
                ' Column 0 holds the field's start and column 1 its end.
                FieldFromTo(i, 0) = StructureRowOrd(i)("CampoExtDa")
                FieldFromTo(i, 1) = StructureRowOrd(i)("CampoExtA")
            Next i
            ' Fixed-width layouts do not look up the key fields by name. Their positions are
            ' always 1, 2 and 3.
            CodDBLocPos = 1
            CodTabellaPos = 2
            RigaIDPos = 3
        End If
    End Sub

End Class
