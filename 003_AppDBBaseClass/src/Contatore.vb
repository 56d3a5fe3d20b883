' Hands out values from the Contatori table. GetCounter loads one counter and remembers its ID.
' GetCounterValue then adds to it in the database with a prepared UPDATE and reloads the row to
' return the new value, so GetCounter must be called first.
Imports System.Data.OLEDB
Imports System.Data.Odbc
Imports AppDb

Public Class Contatore
    Inherits AppDbTable

    Private UpdCmd As AppDbCommand

    Private prvCounterID As Integer

    ''' <summary>
    ''' IDs of the Contatori rows. The value 15 has no member here.
    ''' </summary>
    Public Enum Contatori
        Definizione_Dati = 1
        Strutture = 2
        Parametri_Bilancio = 3
        Aziende = 4
        Periodi = 5
        Bilancio = 6
        Righe_Rettifiche = 7
        Traduzioni = 8
        Tracciati_Teste = 9
        Nota = 10
        Tabelle_Teste = 11
        Utenti = 12
        Stile = 13
        Template = 14
        Riclassifiche = 16
        Attributi = 17
        XBRL_Tassonomie = 18
        Cambio_Storico = 19
    End Enum

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)

        MyBase.FromString = "Contatori"
        KeyFieldsList = "ID"

        TableBuildState = True

        UpdCmd = New AppDbCommand(DataAdapterConn.ProviderType)

        UpdCmd.Connection = DataAdapterConn

        Dim NewParam As AppDbDataParameter

        NewParam = UpdCmd.CreateParameter
        NewParam.ParameterName = "@Inc"
        UpdCmd.Parameters.Add(NewParam)

        NewParam = UpdCmd.CreateParameter
        NewParam.ParameterName = "@ID"
        UpdCmd.Parameters.Add(NewParam)

        ' The ? placeholders take the parameters in the order they were added, so @Inc must stay
        ' before @ID.
        UpdCmd.CommandText = "UPDATE Contatori SET Valore=Valore+? WHERE ID=?"

        ' Registers the command as this table's update operation, which
        ' ExecDirectCommand(DB_UPDATE) in GetCounterValue then runs.
        MyBase.SetExternalCommand(AvaiableOperationType.DB_UPDATE) = UpdCmd

    End Sub

    Public ReadOnly Property CounterID() As Integer
        Get
            Return prvCounterID
        End Get
    End Property

    Public Sub GetCounter(ByVal CounterID As Integer)
        WhereString = "ID=?"
        Param(0) = CounterID

        GetTable()

        prvCounterID = CounterID

    End Sub

    ''' <summary>
    ''' Before any GetCounter call, prvCounterID is 0. For example, with Valore 10 and IncValue 1,
    ''' the update sets 11, and the reload through the ID=? filter left by GetCounter returns 11.
    ''' </summary>
    Public Function GetCounterValue(ByVal IncValue As Integer) As Object
        UpdCmd.Parameters.Item("@Inc").Value = IncValue
        UpdCmd.Parameters.Item("@ID").Value = prvCounterID

        ExecDirectCommand(AvaiableOperationType.DB_UPDATE)

        GetTable()

        Return Item("Valore")

    End Function
End Class
