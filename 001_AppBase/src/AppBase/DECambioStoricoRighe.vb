' Manages the historical exchange detail rows, one per code, account, sub-account and period,
' joined with Periodi to show each period's year and month. GetTable loads the rows and fills a
' computed DataFine text from that year and month. Update writes the table back through a separate
' CambioStoricoRighe object with inserts and deletes. SetImportoStorico instead changes one column
' of one stored row at once, reusing a five-parameter command built in the constructor. It first
' checks the column name with GetNomeCampoRighe.
Imports AppDBBaseClass
Imports AppDb
Imports System.Data

Namespace AppBase
Public Class DECambioStoricoRighe
    Inherits AppDbTable

#Region " Class Implementation "

    Private wCambioStoricoRighe As CambioStoricoRighe
    Private UpdateCmd As AppDbCommand

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)

        MyBase.New(DataAdapterConn, Name)

        MyBase.FromString = "CambioStoricoRighe CSR INNER JOIN Periodi ON CSR.PeriodoID = Periodi.Codice"
        Me.KeyFieldsList = "Codice,Conto,Sottoconto,PeriodoID"
        ' DataFine is selected as an empty literal only to reserve the column, which GetTable
        ' fills after loading.
        Me.FieldsNameList = "CSR.Codice AS Codice,CSR.Conto AS Conto,CSR.Sottoconto AS Sottoconto,CSR.PeriodoID,Periodi.Esercizio,Periodi.Mese,'' AS DataFine,CSR.Importo,CSR.Operatore,CSR.Cambio,CSR.Valore,CSR.ImportoPD,CSR.ImportoSD"
        Me.LoadDefaultValue = True

        wCambioStoricoRighe = New CambioStoricoRighe(DataAdapterConn, "CambioStoricoRighe")


        ' The command and its five parameters are created once here and reused by every
        ' SetImportoStorico call, which only swaps values and command text.
        UpdateCmd = New AppDbCommand(DataAdapterConn.ProviderType)
        UpdateCmd.Connection = DataAdapterConn

        For i As Integer = 0 To 4
            UpdateCmd.Parameters.Add(New AppDbDataParameter(DataAdapterConn.ProviderType))
            UpdateCmd.Parameters(i).ParameterName = "@param" & i.ToString()
        Next

    End Sub

#End Region

#Region "  Data Member "
    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get

    End Property

#End Region

    Public Function GetDataTable() As DataTable

        Return Me.GetIntDataTable

    End Function

    Public Overrides Function GetTable() As Object
        MyBase.GetTable()

        ' The literal column comes back read-only and sized to the empty string, so both settings
        ' are relaxed first. A Mese of 7 is padded to "07" and appended after Esercizio, while 11
        ' stays "11".
        Me.GetIntDataTable.Columns("DataFine").ReadOnly = False
        Me.GetIntDataTable.Columns("DataFine").MaxLength = 8
        For Each mRow As DataRow In Me.GetIntDataTable.Rows
            mRow("DataFine") = mRow("Esercizio").ToString & mRow("Mese").ToString.PadLeft(2, "0"c)
        Next
    End Function

    Public Overrides Function Update() As Object
        wCambioStoricoRighe.ParameterType = AppDbTable.ParameterTypeAvaiable.INTERNAL
        ' Esercizio, Mese and DataFine are absent from this list, so only CambioStoricoRighe's own
        ' columns are written.
        wCambioStoricoRighe.FieldsNameList = "Codice,Conto,Sottoconto,PeriodoID,Importo,Operatore,Cambio,Valore,ImportoPD,ImportoSD"
        wCambioStoricoRighe.Update(Me.GetIntDataTable, True, AppDbTable.AvaiableOperationType.DB_INSERT Or AppDbTable.AvaiableOperationType.DB_DELETE)
    End Function


    Public Sub SetImportoStorico(ByVal Codice As String, ByVal Conto As String, ByVal Sottoconto As String, ByVal PeriodoID As String, ByVal FieldName As String, ByVal Valore As Object)

        ' @1 is a text token replaced by a column name, since a column name cannot be passed as a
        ' parameter. The remaining ? markers take the new value, then the four key fields,
        ' matching the parameter order set below.
        Dim sqlStr As String = "UPDATE CambioStoricoRighe SET @1 = ? WHERE Codice=? AND Conto=? AND Sottoconto=? AND PeriodoID=?"

        sqlStr = sqlStr.Replace("@1", GetNomeCampoRighe(FieldName))

        UpdateCmd.Parameters(0).Value = Valore
        UpdateCmd.Parameters(1).Value = Codice
        UpdateCmd.Parameters(2).Value = Conto
        UpdateCmd.Parameters(3).Value = Sottoconto
        UpdateCmd.Parameters(4).Value = PeriodoID

        UpdateCmd.CommandText = sqlStr
        UpdateCmd.ExecuteNonQuery()


    End Sub

    ''' <summary>
    ''' The match ignores case but returns the listed spelling, so only one of these ten column
    ''' names is ever spliced into SQL text. Any other name throws ArgumentException before the
    ''' command runs.
    ''' </summary>
    Private Shared Function GetNomeCampoRighe(ByVal FieldName As String) As String
        For Each nome As String In "Codice,Conto,Sottoconto,PeriodoID,Importo,Operatore,Cambio,Valore,ImportoPD,ImportoSD".Split(","c)
            If String.Equals(nome, FieldName, StringComparison.OrdinalIgnoreCase) Then
                Return nome
            End If
        Next
        Throw New ArgumentException("Campo non valido: " & FieldName, "FieldName")
    End Function

End Class
End Namespace
