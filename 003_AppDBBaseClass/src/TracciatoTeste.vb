' Wraps Tracciati_Teste, one row per layout sequence keyed by Codice and Sequenza, and gives new
' rows their defaults. Update saves only when Validating passes, and Validating reports its reason
' through ErrorCode. DeleteAll removes a sequence's field rows and parameters straight in the
' database.
Imports System
Imports System.Data
Imports AppDb


Public Class TracciatoTeste : Inherits AppDbLGTable

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)

        MyBase.New(DataAdapterConn, Name)


        MyBase.FromString = "Tracciati_Teste"
        MyBase.KeyFieldsList = "Codice,Sequenza"
        MyBase.LoadDefaultValue = True

        'Setto la tabella globale che legge sempre i dati comuni a tutto il gruppo
        MyBase.DefaultValues("TabellaGlobale") = "T"
        MyBase.DefaultValues("Utilizzabile") = "F"
        ' The tables a layout fills are in the company's database; rows with errors are imported.
        MyBase.DefaultValues("TabellaLocale") = "T"
        MyBase.DefaultValues("NonImportareRigaSeErrore") = "F"

    End Sub


    Public Overrides Function Validating()

        Dim blnTemp As Object = True

        MyBase.ErrorCode = 0

        ' Only rows loaded from the database and not deleted have both versions, so a new row may
        ' take any NomeTabella while an existing one may not change it (code 1).
        If Me.GetCurrentRow.HasVersion(DataRowVersion.Current) = True AndAlso _
           Me.GetCurrentRow.HasVersion(DataRowVersion.Original) = True Then

            If MyBase.Item("NomeTabella") <> MyBase.Item("NomeTabella", DataRowVersion.Original) Then
                MyBase.ErrorCode = 1
                blnTemp = False
            End If

        End If

        If Not IsDBNull(Me.GetCurrentRow) Then


            ' Later checks overwrite earlier codes: with NomeTabella and TipoFileExt both empty
            ' the code is 3, and a missing field also replaces code 1.
            If IsDBNull(MyBase.Item("NomeTabella")) Then Me.ErrorCode = 4
            If IsDBNull(MyBase.Item("TipoFlusso")) Then Me.ErrorCode = 2
            If IsDBNull(MyBase.Item("TipoFileExt")) Then Me.ErrorCode = 3

            If Me.ErrorCode > 0 Then blnTemp = False

        End If

        'Ritorno il risultato della validazione
        Return blnTemp

    End Function

    Public Function Update()
        ' When validation fails nothing is saved, and the caller must read ErrorCode to learn why.
        If Validating() Then MyBase.Update()
    End Function


    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

    Public Function GetDataTable() As DataTable
        Return Me.GetIntDataTable()
    End Function

    Public Sub DeleteAll(ByVal Codice As Integer, ByVal Sequenza As Integer)

        Dim cmdTemp As AppDbCommand = GetIntDataAdapter().SelectCommand
        ' A temporary table on this table's connection issues deletes built from WhereString, not
        ' from loaded rows; the head row itself is left in place.
        Dim tbTemp As AppDbTable = New AppDbTable(cmdTemp.Connection, "Struttura_Gen")
        Try
        tbTemp.UseIndexForUpdate = False
        tbTemp.UseWhereForUpdate = True
        tbTemp.ParameterType = AppDbTable.ParameterTypeAvaiable.EXTERNAL
        'Cancello la struttura 
        tbTemp.FromString = "Tracciati_Righe"
        tbTemp.WhereString = "Codice=? And Sequenza=?"
        tbTemp.Param(0) = Codice
        tbTemp.Param(1) = Sequenza
        tbTemp.ExecDirectCommand(AppDbTable.AvaiableOperationType.DB_DELETE)
        'Cancello i parametri 
        tbTemp.FromString = "Tracciati_Righe_Parametri"
        ' The filter "Codice=? And Sequenza=?" is kept for the second table, so both parameters
        ' are set again before the second delete.
        tbTemp.Param(0) = Codice
        tbTemp.Param(1) = Sequenza
        tbTemp.ExecDirectCommand(AppDbTable.AvaiableOperationType.DB_DELETE)
        Finally
            'Distruggo la tabella temporanea 
            tbTemp.Dispose()
        End Try

    End Sub

End Class
