Namespace AppBase
    ''' <summary>
    ''' Periods of the balances listed by SelezionaTabelleNota, one row per company and period
    ''' (Codice = period code, CodAzienda), between the companies and their balances. It starts
    ''' empty; TrovaPeriodiBilanci adds the periods of the balances read for a company.
    ''' </summary>
    Public Class DETabellePeriodi
        Inherits AppDb.AppDbTable

        Private prvConn As AppDb.AppDbConnection
        Private prvBilanci As DETabelleBilanci

        Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal Bilanci As DETabelleBilanci)
            MyBase.New(DataAdapterConn, Name)
            Dim FieldAzienda As DataColumn

            prvConn = DataAdapterConn
            prvBilanci = Bilanci
            MyBase.FromString = "Periodi"
            MyBase.KeyFieldsList = "Codice,CodAzienda"
            MyBase.FieldsNameList = "Codice,Esercizio,Mese,DataFine"
            MyBase.WhereString = "Codice IS NULL"
            GetTableSchema()
            FieldAzienda = New DataColumn("CodAzienda", GetType(System.Int32))
            GetIntDataTable.Columns.Add(FieldAzienda)
            GetIntDataTable.PrimaryKey = New DataColumn() {GetIntDataTable.Columns("Codice"), FieldAzienda}
        End Sub

        ''' <summary>
        ''' Adds a row for each period of the balances in Bilanci that the company CodAzienda does
        ''' not have yet, with the year, month and end date of that period.
        ''' </summary>
        Public Sub TrovaPeriodiBilanci(ByVal CodAzienda As Integer, ByVal Bilanci As DETabelleBilanci)
            TrovaPeriodiBilanci(CodAzienda, Bilanci.GetDataTable)
        End Sub

        ''' <summary>The same for the rows of any table of balances with a Periodo column.</summary>
        Public Sub TrovaPeriodiBilanci(ByVal CodAzienda As Integer, ByVal Bilanci As DataTable)
            Dim Periodi As New AppDBBaseClass.Periodi(prvConn, "PeriodiBilanci")
            Dim Nuova As DataRow
            Dim Trovati() As DataRow

            Periodi.GetTable()
            For Each Bilancio As DataRow In Bilanci.Rows
                If Bilancio.RowState = DataRowState.Deleted OrElse IsDBNull(Bilancio("Periodo")) Then Continue For
                If GetIntDataTable.Select("Codice = " & CInt(Bilancio("Periodo")).ToString & " AND CodAzienda = " & CodAzienda.ToString).Length > 0 Then Continue For
                Nuova = GetIntDataTable.NewRow
                Nuova("Codice") = Bilancio("Periodo")
                Nuova("CodAzienda") = CodAzienda
                Trovati = Periodi.SelectRow("Codice = " & CInt(Bilancio("Periodo")).ToString)
                If Trovati.Length > 0 Then
                    Nuova("Esercizio") = Trovati(0)("Esercizio")
                    Nuova("Mese") = Trovati(0)("Mese")
                    Nuova("DataFine") = Trovati(0)("DataFine")
                End If
                GetIntDataTable.Rows.Add(Nuova)
            Next
            GetIntDataTable.AcceptChanges()
        End Sub

        Public Function GetDataTable() As DataTable
            Return MyBase.GetIntDataTable
        End Function

    End Class
End Namespace
