' Loads, edits and saves one layout made of three tables on one connection: head rows (Codice,
' Sequenza), field rows and field parameters. A GetStructure overload first filters the head, then
' loads rows and parameters for the same code. It records the code, and often the sequence, in
' prvCodice and prvSequenza, which StructureHead and DeleteStructure then rely on. UpdateStructure
' saves the head, then the rows, then the parameters.
Imports System
Imports AppDb


Public Class Tracciati

    Private prvStructureName As String  'Nome del tracciato richiesto
    Private prvDataConnection As AppDbConnection
    Private Teste As TracciatoTeste
    Private Righe As TracciatoRighe
    Private Parametri As TracciatoParametri
    ''' <summary>
    ''' Code of the loaded layout, set by each GetStructure overload; DeleteStructure compares
    ''' against it to choose between deleting the loaded row and deleting directly in the database.
    ''' </summary>
    Private prvCodice As Integer
    Private prvSequenza As Integer

    Public ReadOnly Property StructureName() As String
        Get
            Return prvStructureName
        End Get
    End Property

    ''' <summary>
    ''' Seeks the head row keyed (prvCodice, SequenceIndex) and reads or writes one column there, so
    ''' a GetStructure call must have set prvCodice first; the seek also moves the head's current
    ''' row.
    ''' </summary>
    Public Property StructureHead(ByVal SequenceIndex As Integer, ByVal ColumnName As String) As Object
        Get
            Dim ArrTemp(1) As Object
            ArrTemp(0) = prvCodice
            ArrTemp(1) = SequenceIndex
            Teste.SeekRow(ArrTemp)
            Return Teste(ColumnName)
        End Get
        Set(ByVal Value As Object)
            Dim ArrTemp(1) As Object
            ArrTemp(0) = prvCodice
            ArrTemp(1) = SequenceIndex
            Teste.SeekRow(ArrTemp)
            Teste(ColumnName) = Value
        End Set
    End Property

    Public ReadOnly Property StructureHead() As TracciatoTeste
        Get
            Return Teste
        End Get
    End Property

    Public ReadOnly Property StructureRow() As TracciatoRighe
        Get
            Return Righe
        End Get
    End Property

    Public ReadOnly Property StructureRowParameters() As TracciatoParametri
        Get
            Return Parametri
        End Get
    End Property

    Private ReadOnly Property SequenceCount() As Integer
        Get

        End Get
    End Property

    Private ReadOnly Property GetIntDataSet()
        Get

        End Get
    End Property


    Public Sub New(ByRef DataConnection As AppDbConnection)

        Teste = New TracciatoTeste(DataConnection, "Tracciati_Teste")
        Righe = New TracciatoRighe(DataConnection, "Tracciati_Righe")
        Parametri = New TracciatoParametri(DataConnection, "Tracciati_Righe_Parametri")
        prvDataConnection = DataConnection

    End Sub

    ''' <summary>
    ''' Looks the head up by Descrizione and takes Codice and Sequenza from the row the head is on
    ''' after loading, then loads only that sequence's rows and parameters.
    ''' </summary>
    Private Function GetStructure(ByVal NomeTracciato As String) As Boolean

        Teste.WhereString = "Descrizione=?"
        Teste.Param(0) = NomeTracciato
        Teste.GetTable()
        prvCodice = Teste("Codice")
        prvSequenza = Teste("Sequenza")
        GetStructureRP(prvCodice, prvSequenza)

    End Function

    Public Function GetStructure(ByVal Codice As Integer) As Boolean

        prvCodice = Codice
        Teste.WhereString = "Codice=?"
        Teste.Param(0) = Codice
        Teste.GetTable()
        'TracciatoRighe
        Righe.WhereString = Teste.WhereString
        Righe.Param(0) = Codice
        Righe.GetTable()
        'TracciatoParametri
        Parametri.WhereString = Teste.WhereString
        Parametri.Param(0) = Codice
        Parametri.GetTable()

    End Function

    Public Function GetStructure(ByVal Codice As Integer, ByVal Sequenza As Integer)

        prvCodice = Codice
        prvSequenza = Sequenza
        Teste.WhereString = "Codice=? AND Sequenza=?"
        Teste.Param(0) = Codice
        Teste.Param(1) = Sequenza
        Teste.GetTable()
        GetStructureRP(Codice, Sequenza)

    End Function

    ''' <summary>
    ''' Loads the rows and parameters of one sequence by Codice and Sequenza, whatever filter
    ''' loaded the head.
    ''' </summary>
    Private Function GetStructureRP(ByVal codice As Integer, ByVal sequenza As Integer)
        'TracciatoRighe
        Righe.WhereString = "Codice=? AND Sequenza=?"
        Righe.Param(0) = codice
        Righe.Param(1) = sequenza
        Righe.GetTable()
        'TracciatoParametri
        Parametri.WhereString = "Codice=? AND Sequenza=?"
        Parametri.Param(0) = codice
        Parametri.Param(1) = sequenza
        Parametri.GetTable()
    End Function

    Public Function UpdateStructure()
        Teste.Update()
        Righe.Update()
        Parametri.Update()
    End Function

    ''' <summary>
    ''' When Codice is the loaded layout, the head's current row is marked deleted and saved.
    ''' Otherwise a throwaway head table deletes every Tracciati_Teste row with that Codice in one
    ''' statement, without loading it, and is disposed even if the delete fails.
    ''' </summary>
    Public Function DeleteStructure(ByVal Codice As Integer)
        If prvCodice = Codice Then
            Teste.Delete()
            Teste.Update()
        Else
            Dim tbTemp As AppDbTable = New TracciatoTeste(prvDataConnection, "Tracciati_Teste_1")
            tbTemp.FromString = "Tracciati_Teste"
            tbTemp.WhereString = "Codice=?"
            tbTemp.Param(0) = Codice
            Try
            tbTemp.UseIndexForUpdate = False
            ' The delete is built from WhereString ("Codice=?") rather than from key columns.
            tbTemp.UseWhereForUpdate = True
            tbTemp.ExecDirectCommand(AppDbTable.AvaiableOperationType.DB_DELETE)
            Finally
                tbTemp.Dispose()
            End Try
            tbTemp = Nothing
        End If
    End Function

    Public Function PutStructure()
        'Aggiorno le tabelle 
        Me.UpdateStructure()
    End Function

End Class
