Imports System
Imports System.Data
Imports AppDb

''' <summary>
''' Header rows of statement tables (TabelleTesta), keyed by Codice. Deleting a header here also
''' removes its cells, rows/columns and labels when Update runs.
''' </summary>
Public Class TabelleTeste : Inherits AppDbTable

    ''' <summary>
    ''' Stored in Natura. STRUTTURA_FISSA and STRUTTURA_VARIABILE are the only natures that need
    ''' a TracciatoID, and the only ones whose CodEsterno is checked.
    ''' </summary>
    Public Enum NaturaTabella
        STANDARD = 1
        STRUTTURA_FISSA = 2
        STRUTTURA_VARIABILE = 3
        VALORI_AGGREGATI = 4
        VALORI_UNITI = 5
        XBRL = 6
    End Enum

    ''' <summary>
    ''' Stored in Tipo and compared as its integer value by CheckTable and by the CodiceInterno
    ''' constraint.
    ''' </summary>
    Public Enum TipoTabella
        STRUTTURA_LAYOUT_STAMPA = -3
        STRUTTURA_BILANCIO = -2
        STRUTTURA_NOTA = -1
        NOTA = 1
        BILANCIO = 2
        LAYOUT_STAMPA = 3
        BILANCIO_AGGREGATO = 4
        BILANCIO_CONSOLIDATO = 5
    End Enum




    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)

        MyBase.New(DataAdapterConn, Name)


        MyBase.FromString = "TabelleTesta"
        MyBase.KeyFieldsList = "Codice"
        MyBase.LoadDefaultValue = True
        ' With LoadDefaultValue on, a new table starts as a 1x1 grid with RiduzioneCifre 0.
        MyBase.DefaultValues("NumRighe") = 1
        MyBase.DefaultValues("NumColonne") = 1
        MyBase.DefaultValues("RiduzioneCifre") = 0

    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

    Public Function GetConnection() As AppDbConnection
        Return Me.GetIntDataAdapter.SelectCommand.Connection
    End Function

    ''' <summary>
    ''' Returns True if statement BilancioID already has at least one table of this Tipo. It
    ''' runs on the connection passed in, not on this instance's adapter.
    ''' </summary>
    Public Function CheckTable(ByRef DataAdapterConn As AppDbConnection, _
                               ByVal BilancioID As Integer, _
                               ByVal Tipo As TipoTabella) As Boolean

        Dim cmdTemp As New AppDbCommand(DataAdapterConn.ProviderType)
        Dim TableSeed

        cmdTemp.Connection = DataAdapterConn
        'Cerco se è già presente una tabella dello stesso tipo
        'per lo stesso bilancio 
        cmdTemp.CommandText = "SELECT COUNT(Codice) AS NumeroTabelle FROM TabelleTesta WHERE CodEntitaColl = " & BilancioID & " And Tipo = " & CInt(Tipo)
        TableSeed = cmdTemp.ExecuteScalar
        ' A count of zero, with no matching rows, gives False.
        If TableSeed > 0 Then
            'Ho trovato una tabella dello stesso tipo
            Return True
        Else
            'Non ho trovato una tabella dello stesso tipo
            Return False
        End If

    End Function

    ''' <summary>
    ''' Same check narrowed to one CodInterno. Apostrophes are doubled so a code like O'B still
    ''' forms a valid SQL literal.
    ''' </summary>
    Public Shared Function CheckTable(ByRef DataAdapterConn As AppDbConnection, _
                               ByVal CodInterno As String, _
                               ByVal BilancioID As Integer, _
                               ByVal Tipo As TipoTabella) As Boolean

        Dim cmdTemp As New AppDbCommand(DataAdapterConn.ProviderType)
        Dim TableSeed

        cmdTemp.Connection = DataAdapterConn
        'Cerco se è già presente una tabella con lo stesso codice interno 
        'per lo stesso bilancio 
        cmdTemp.CommandText = "SELECT COUNT(Codice) AS NumeroTabelle FROM TabelleTesta" & _
            " WHERE CodInterno = '" & Replace(CodInterno, "'", "''") & "' And CodEntitaColl = " & BilancioID & _
            " And Tipo = " & CInt(Tipo)
        TableSeed = cmdTemp.ExecuteScalar
        If TableSeed > 0 Then
            'Ho trovato una tabella con lo stesso 
            Return True
        Else
            'Non ho trovato una tabella con lo stesso codice interno
            Return False
        End If

    End Function


    ''' <summary>
    ''' Stops at the first failed rule and sets ErrorCode 1 to 7 in the order checked. It sets 0
    ''' only when every rule passes.
    ''' </summary>
    Public Overrides Function Validating()
        ' With no current row (an empty list) there is nothing to check.
        If GetCurrentRow() Is Nothing Then Return True
        If IsDBNull(MyBase.Item("CodInterno")) OrElse MyBase.Item("CodInterno") = "" Then
            MyBase.ErrorCode = 1
            Return False
        End If
        If IsDBNull(MyBase.Item("Tipo")) Then
            MyBase.ErrorCode = 2
            Return False
        End If
        If IsDBNull(MyBase.Item("TraduzioneDefault")) Then
            MyBase.ErrorCode = 3
            Return False
        End If
        If IsDBNull(MyBase.Item("TipoBilRif")) Then
            MyBase.ErrorCode = 4
            Return False
        End If
        ' Natura must be present before the nature rules below and chkCodEsterno read it.
        If IsDBNull(MyBase.Item("Natura")) Then
            MyBase.ErrorCode = 5
            Return False
        End If

        If (MyBase.Item("Natura") = NaturaTabella.STRUTTURA_FISSA Or _
            MyBase.Item("Natura") = NaturaTabella.STRUTTURA_VARIABILE) And _
            IsDBNull(MyBase.Item("TracciatoID")) Then

            MyBase.ErrorCode = 6
            Return False
        End If

        ' chkCodEsterno returns True when there is a problem, so True means invalid.
        If chkCodEsterno() = True Then
            MyBase.ErrorCode = 7
            Return False
        End If

        MyBase.ErrorCode = 0
        Return True

    End Function

    ''' <summary>
    ''' Adds a client-side unique key on CodInterno, CodEntitaColl and Tipo. The Contains test
    ''' keeps a repeated GetTable from adding a second constraint with the same name. If the
    ''' loaded rows already repeat a combination, the Add itself throws.
    ''' </summary>
    Public Overrides Function GetTable()

        MyBase.GetTable()

        If Not Me.GetIntDataTable().Constraints.Contains("CodiceInterno") Then
            Me.GetIntDataTable().Constraints.Add(New UniqueConstraint("CodiceInterno", New DataColumn() { _
                Me.GetIntDataTable().Columns("CodInterno"), _
                Me.GetIntDataTable().Columns("CodEntitaColl"), _
                Me.GetIntDataTable.Columns("Tipo")}))

        End If

    End Function

    Public Function GetDataTable() As DataTable
        Return Me.GetIntDataTable()
    End Function

    ''' <summary>
    ''' True means an error. For structure natures an empty or null CodEsterno is an error.
    ''' Otherwise another loaded row with the same CodEsterno, CodEntitaColl and Tipo is an
    ''' error. Only rows already in the DataTable are searched, not the database.
    ''' </summary>
    Private Function chkCodEsterno() As Boolean

        If MyBase.Item("Natura") = NaturaTabella.STRUTTURA_FISSA Or _
            MyBase.Item("Natura") = NaturaTabella.STRUTTURA_VARIABILE Then
            'Controllo se ho inserito il cod esterno uguale ad un'altra tabella che ha lo
            'stesso tipo di struttura


            If IsDBNull(MyBase.Item("CodEsterno")) OrElse MyBase.Item("CodEsterno") = "" Then Return True


            If Not IsDBNull(MyBase.Item("TracciatoID")) AndAlso MyBase.Item("TracciatoID") <> -10 Then

                'TracciatoID=-10 vul dire che è la struttura di bilancio... e in questa tabella posso avere fino a tanti codici 
                'quante strutture ci sono quindi evito di fare il controllo altrimenti ho un'errore quando inserisco la seconda
                'struttura di bilancio

                Dim rwyTemp() As DataRow = Me.GetIntDataTable.Select("CodEsterno='" & Replace(CStr(MyBase.Item("CodEsterno")), "'", "''") & _
                                                            "' And CodEntitaColl=" & MyBase.Item("CodEntitaColl") & _
                                                            " And Tipo=" & MyBase.Item("Tipo"))

                ' One match is accepted only when it has this row's Codice, that is, when it
                ' is the row itself.
                If rwyTemp.Length = 1 Then
                    'Se ho trovato il codice interno uguale allora segnalo l'errore 
                    If MyBase.Item("Codice") <> rwyTemp(0)(0) Then Return True
                ElseIf rwyTemp.Length > 1 Then
                    'Se il select ha creato due righe esiste sicuramente un'errore...
                    Return True
                End If
            End If
        End If

        Return False

    End Function

    ''' <summary>
    ''' Children are deleted before MyBase.Update, while the deleted header rows are still in
    ''' the table to say which Codice to clear.
    ''' </summary>
    Public Overrides Function Update()

        'Prima di aggiornare cancello tutte le celle che sono state cancellate
        'in questo modo quando mi ritrovo una riga in deleted mi ci ritrovo
        'anche tutte le celle collegate, altrimenti devo prendere TUTTE le celle
        'che devo cancellare!!!!

        Dim rw As DataRow
        For Each rw In Me.GetIntDataTable().Select("", "", DataViewRowState.Deleted)
            ' A deleted row has no Current version, so reading Codice without
            ' DataRowVersion.Original would throw.
            CancellaCelle(CInt(rw("Codice", DataRowVersion.Original)))
            CancellaRigheCol(CInt(rw("Codice", DataRowVersion.Original)))
            CancellaCelleEtichette(CInt(rw("Codice", DataRowVersion.Original)))
        Next

        ' The child DELETEs have already executed as separate commands by the time the header
        ' rows are written.
        MyBase.Update()

    End Function

    ''' <summary>
    ''' Formulas, numeric and text contents and merges are removed first, then TabelleCelle
    ''' itself. Every step is keyed by the table Codice.
    ''' </summary>
    Public Sub CancellaCelle(ByVal Codice As Integer)

        'Cancello tutte le tabelle collegate
        CancellaCelleFormule(Codice)
        CancellaCelleContenuto(Codice)
        CancellaCelleUnione(Codice)
        'Cancello le celle 
        Dim cmd As New AppDbCommand(Me.GetIntDataAdapter.ProviderType)
        cmd.Connection = Me.GetIntDataAdapter.SelectCommand.Connection
        cmd.CommandText = "DELETE FROM TabelleCelle WHERE Codice=" & Codice.ToString
        cmd.ExecuteNonQuery()

    End Sub

    Private Sub CancellaCelleFormule(ByVal Codice As Integer)

        Dim cmd As New AppDbCommand(Me.GetIntDataAdapter.ProviderType)
        cmd.Connection = Me.GetIntDataAdapter.SelectCommand.Connection
        cmd.CommandText = "DELETE FROM TabelleCelleForm WHERE Codice=" & Codice.ToString
        cmd.ExecuteNonQuery()

    End Sub

    Private Sub CancellaCelleContenuto(ByVal Codice As Integer)

        Dim cmd As New AppDbCommand(Me.GetIntDataAdapter.ProviderType)
        cmd.Connection = Me.GetIntDataAdapter.SelectCommand.Connection
        cmd.CommandText = "DELETE FROM TabelleCelleContNum WHERE Codice=" & Codice.ToString
        cmd.ExecuteNonQuery()
        cmd.CommandText = "DELETE FROM TabelleCelleContTesto WHERE Codice=" & Codice.ToString
        cmd.ExecuteNonQuery()

    End Sub

    Private Sub CancellaCelleUnione(ByVal Codice As Integer)

        Dim cmd As New AppDbCommand(Me.GetIntDataAdapter.ProviderType)
        cmd.Connection = Me.GetIntDataAdapter.SelectCommand.Connection
        cmd.CommandText = "DELETE FROM TabelleCelleUnione WHERE Codice=" & Codice.ToString
        cmd.ExecuteNonQuery()

    End Sub

    Public Sub CancellaRigheCol(ByVal Codice As Integer)
        Dim cmd As New AppDbCommand(Me.GetIntDataAdapter.ProviderType)
        cmd.Connection = Me.GetIntDataAdapter.SelectCommand.Connection
        cmd.CommandText = "DELETE FROM TabelleRigheCol WHERE Codice=" & Codice.ToString
        cmd.ExecuteNonQuery()
    End Sub

    Public Sub CancellaCelleEtichette(ByVal Codice As Integer)
        Dim cmd As New AppDbCommand(Me.GetIntDataAdapter.ProviderType)
        cmd.Connection = Me.GetIntDataAdapter.SelectCommand.Connection
        cmd.CommandText = "DELETE FROM TabelleCelleEtichette WHERE Codice=" & Codice.ToString
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Writes EtichettaMax straight to the database. The loaded DataTable row keeps its old
    ''' value.
    ''' </summary>
    Public Sub UpdateMaxEtichette(ByVal Codice As Integer, ByVal MaxEtichette As Integer)
        Dim cmd As AppDbCommand = New AppDbCommand(Me.GetIntDataAdapter.ProviderType)
        cmd.Connection = Me.GetIntDataAdapter.SelectCommand.Connection
        cmd.CommandText = "UPDATE TabelleTesta SET EtichettaMax = " & MaxEtichette.ToString & " WHERE Codice = " & Codice.ToString
        cmd.ExecuteNonQuery()
    End Sub


End Class
