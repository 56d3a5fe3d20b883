' Holds the layout description used when importing external records, plus the event arguments and
' exception types that import code works with. DettaglioTracciatoDati is built from a layout
' header and its row definitions. It copies the rows into a sorted view and, depending on the flow
' type, records either the source column of each known internal field or the from/to span of every
' field. InfoTrovatiDatiEventArgs carries local database codes and existing data to an event
' handler. ImportException wraps the table, row and original error of a failed step, and its
' subclasses cover invalid codes.
Imports AppDb
Imports AppDbBaseClass
Imports ST = ImpExpData.ExtSrcTxt

Class DettaglioTracciatoDati
    Public TipoTracciato As ST.TypeIE
    Public TipoTabella As String
    Public FieldSeparator As String
    Public FieldFromTo(,) As Integer ' da come base zero, a come base zero
    Public FieldExtName() As Integer ' l'i-esimo elemento (dell'array) (base zero) mi da la posizione
    '                                ' in base zero del record che c'e' da mappare
    Public NumFieldExpected As Integer
    ''' <summary>
    ''' Positions of the five known internal fields. For separated files they come from CampoExtDa
    ''' of the matching row and stay 0 when no row names that field; for fixed-length files they are
    ''' constants.
    ''' </summary>
    Public CodExtPos As Integer
    Public CodContoPos As Integer
    Public DescrizionePos As Integer
    Public ImportoPos As Integer
    Public SocietaExtPos As Integer
    Public StructureRowDT As DataTable
    Public StructureRowOrd As DataView
    Public SaltaRigaSeErrore As Boolean
    Public DecimalSeparator As String
    Public GroupSeparator As String

    Public Sub New(ByVal StructureHead As AppDbBaseClass.TracciatoTeste, ByVal StructureRow As AppDbBaseClass.TracciatoRighe)
        Dim n As Integer

        NumFieldExpected = StructureRow.RecordCount
        TipoTracciato = CType(StructureHead("TipoFlusso"), ST.TypeIE)
        TipoTabella = StructureHead("NomeTabella")
        ' True only when the header's NonImportareRigaSeErrore is not null and differs from "F"; a
        ' null value or "F" gives False.
        SaltaRigaSeErrore = (If(IsDBNull(StructureHead("NonImportareRigaSeErrore")) = False AndAlso StructureHead("NonImportareRigaSeErrore") <> "F", 0, 1) = 0)
        ' cerco separatore decimale e gruppo
        If IsDBNull(StructureHead("SeparatoreDecimali")) Then
            ' With no separator in the header, the currency separators of the application's
            ' current culture are used, so the same file can parse differently under different
            ' regional settings.
            DecimalSeparator = System.Windows.Forms.Application.CurrentCulture.NumberFormat.CurrencyDecimalSeparator
        Else
            DecimalSeparator = StructureHead("SeparatoreDecimali")
        End If
        If IsDBNull(StructureHead("SeparatoreMigliaia")) Then
            GroupSeparator = System.Windows.Forms.Application.CurrentCulture.NumberFormat.CurrencyGroupSeparator
        Else
            GroupSeparator = StructureHead("SeparatoreMigliaia")
        End If
        ' copio la tabella del tracciato record 
        ' in memoria per eventuali modifiche
        ' o selezioni
        StructureRowDT = StructureRow.GetDataTable.Copy
        ' creo une nuova vista della tabella
        ' che ordina per codice, sequenza e nome campo, la uso
        ' per l'ordine del file
        StructureRowOrd = New DataView(StructureRowDT)
        ' The sort applies to the in-memory copy, so the fixed-length spans follow Codice,
        ' Sequenza, NomeCampoExt order rather than the order in which the rows are read.
        StructureRowOrd.Sort = "Codice,Sequenza,NomeCampoExt"
        ' preparo gli elementi informativi privilegiati delle posizioni che mi 
        ' interessano
        If TipoTracciato = ST.TypeIE.Separator Then
            FieldSeparator = CStr(StructureHead("SeparatoreCampo"))
            ' Walks StructureRow itself, not the sorted view: each pass reads the current row,
            ' then moves on with GetNextRow. Names are compared after UCase, so letter case does
            ' not matter. If two rows name the same internal field, the later one wins.
            For n = 0 To NumFieldExpected - 1
                Select Case UCase(StructureRow("NomeCampoInt"))
                    Case "CODEXT"
                        CodExtPos = CInt(StructureRow("CampoExtDa"))
                    Case "CODCONTO"
                        CodContoPos = CInt(StructureRow("CampoExtDa"))
                    Case "DESCRIZIONE"
                        DescrizionePos = CInt(StructureRow("CampoExtDa"))
                    Case "IMPORTO"
                        ImportoPos = CInt(StructureRow("CampoExtDa"))
                    Case "SOCIETAEXT"
                        SocietaExtPos = CInt(StructureRow("CampoExtDa"))
                End Select
                StructureRow.GetNextRow()
            Next
        Else ' FixLen
            ' Row n holds the from and to columns of the n-th field in sorted order. For example,
            ' if the sorted rows span 0–4 and 5–9, then FieldFromTo(1,0)=5 and FieldFromTo(1,1)=9.
            ReDim FieldFromTo(NumFieldExpected - 1, 1)
            For n = 0 To NumFieldExpected - 1
                FieldFromTo(n, 0) = CInt(StructureRowOrd(n)("CampoExtDa"))
                FieldFromTo(n, 1) = CInt(StructureRowOrd(n)("CampoExtA"))
            Next
            ' Unlike the separated case, these positions are fixed numbers and are not read from
            ' the layout rows.
            CodExtPos = 1
            CodContoPos = 2
            DescrizionePos = 3
            ImportoPos = 4
            SocietaExtPos = 5
        End If
    End Sub
End Class

''' <summary>
''' Event payload whose two codes are set once at construction. The connection, definition code and
''' existing-data table are writable properties that are filled in afterwards.
''' </summary>
Public Class InfoTrovatiDatiEventArgs
    Inherits EventArgs

    Sub New(ByVal CodDBLoc As Integer, ByVal CodDBLocEst As String)
        prvCodDBLoc = CodDBLoc
        prvCodDBLocEst = CodDBLocEst
    End Sub

    Private prvCodDBLocEst As String
    Public ReadOnly Property CodDBLocEst() As String
        Get
            Return prvCodDBLocEst
        End Get
    End Property

    Private prvDBLocConn As AppDbConnection
    Public Property ConnessioneDBLoc() As AppDbConnection
        Get
            Return prvDBLocConn
        End Get
        Set(ByVal Value As AppDbConnection)
            prvDBLocConn = Value
        End Set
    End Property

    Private prvCodTabella As Integer

    Private prvCodDBLoc As Integer
    Public ReadOnly Property CodDBLoc() As Integer
        Get
            Return prvCodDBLoc
        End Get
    End Property

    Private prvCodDefinizione As Integer
    Public Property CodDefinizione() As Integer
        Get
            Return prvCodDefinizione
        End Get
        Set(ByVal Value As Integer)
            prvCodDefinizione = Value
        End Set
    End Property

    Private prvTestaStrutturaTabella As DataRow

    Private prvDatiBilEsistenti As DataTable
    Public Property DatiBilancioEsistenti() As DataTable
        Get
            Return prvDatiBilEsistenti
        End Get
        Set(ByVal Value As DataTable)
            prvDatiBilEsistenti = Value
        End Set
    End Property

    ''' <summary>
    ''' Public and writable, so an event handler can flag that the import should be skipped; it
    ''' starts as False.
    ''' </summary>
    Public SaltaImportazione As Boolean = False
End Class

''' <summary>
''' Records the table name and the row being processed when an import step failed, together with the
''' error that caused the failure.
''' </summary>
Public Class ImportException
    Inherits Exception

    Sub New(ByRef TableName As String, ByRef CurrentRow As DataRow, ByRef SrcException As Exception)
        prvTableName = TableName
        prvCurrentRow = CurrentRow
        prvSrcExc = SrcException
    End Sub

    ''' <summary>
    ''' Returns the wrapped source error directly instead of walking InnerException, so it yields
    ''' Nothing when no source error was passed, as the invalid-code subclasses do.
    ''' </summary>
    Public Overloads Overrides Function GetBaseException() As Exception
        Return prvSrcExc
    End Function

    Private prvTableName As String
    Public ReadOnly Property TableName() As String
        Get
            Return prvTableName
        End Get
    End Property
    Private prvCurrentRow As DataRow
    Public ReadOnly Property CurrentRow() As DataRow
        Get
            Return prvCurrentRow
        End Get
    End Property

    Private prvSrcExc As Exception
End Class


Public Class CodiceNonValidoSuFileException : Inherits ImportException

    ''' <summary>
    ''' Passes no source error to the base. The position is stored as an integer and exposed as text
    ''' by Posizione.
    ''' </summary>
    Public Sub New(ByRef TableName As String, ByRef CurrentRow As DataRow, ByVal Posizione As Integer)
        MyBase.New(TableName, CurrentRow, Nothing)
        prvPosizione = Posizione
    End Sub

    Private prvPosizione As Integer
    Public ReadOnly Property Posizione() As String
        Get
            Return CStr(prvPosizione)
        End Get
    End Property
End Class

''' <summary>
''' Builds on the file variant but hands the base a position of 0, so Posizione reads "0".
''' </summary>
Public Class CodiceNonValidoSuDatiEsistentiException : Inherits CodiceNonValidoSuFileException
    Public Sub New(ByRef TableName As String, ByRef CurrentRow As DataRow, ByVal Posizione As Integer, ByRef FileName As String)
        MyBase.New(TableName, CurrentRow, 0)
    End Sub

    Private prvFileName As String
End Class
