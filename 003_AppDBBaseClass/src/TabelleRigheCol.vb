' Manages the row and column records of table layouts in TabelleRigheCol, keyed by Codice, Tipo
' and Posizione, where Tipo 'R' marks a row and 'C' a column. The Tipo given at construction fixes
' a filter that WhereString prepends to every caller filter. InsertElements and RemoveElements
' repeat that filter in SQL they run on the connection through their own commands, shifting or
' deleting positions. UpdateDesc instead sends modified rows through the base adapter's update
' command in descending Posizione order.
Imports AppDb
Imports System.Data.Odbc
Imports System.Data.OleDb
Public Class TabelleRigheCol
    Inherits AppDb.AppDbTable

    Private prvTipo As Tipo
    Private InsertCmd As AppDbCommand
    Private RemoveCmd As AppDbCommand

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal Tipo As Tipo)
        MyBase.New(DataAdapterConn, Name)

        MyBase.FromString = "TabelleRigheCol"
        KeyFieldsList = "Codice,Tipo,Posizione"
        ' Riga and Colonna restrict the loaded rows to 'R' or 'C'; Tutto leaves the base filter
        ' unset and loads both.
        If Tipo = TabelleRigheCol.Tipo.Riga Or Tipo = TabelleRigheCol.Tipo.Colonna Then
            If Tipo = TabelleRigheCol.Tipo.Riga Then
                MyBase.WhereString = "Tipo='R'"
            Else
                MyBase.WhereString = "Tipo='C'"
            End If
        End If
        prvTipo = Tipo
        LoadDefaultValue = True
        DefaultValues("Bordo") = 0

        ' Both commands reuse the table's connection, and their text is rewritten on every call.
        InsertCmd = New AppDbCommand(DataAdapterConn.ProviderType)
        InsertCmd.Connection = DataAdapterConn
        RemoveCmd = New AppDbCommand(DataAdapterConn.ProviderType)
        RemoveCmd.Connection = DataAdapterConn

    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

    Public Property WhereString() As String
        Get
            ' Drops the 13-character "Tipo='R' And " or "Tipo='C' And " prefix that the setter
            ' adds; the constructor's bare "Tipo='R'" gives "". Tutto adds no prefix.
            If prvTipo = TabelleRigheCol.Tipo.Tutto Then Return MyBase.WhereString
            Return Mid(MyBase.WhereString, 14)
        End Get

        Set(ByVal Value As String)
            If prvTipo = TabelleRigheCol.Tipo.Riga Or prvTipo = TabelleRigheCol.Tipo.Colonna Then
                If prvTipo = TabelleRigheCol.Tipo.Riga Then
                    MyBase.WhereString = "Tipo='R' And " & Value
                Else
                    MyBase.WhereString = "Tipo='C' And " & Value
                End If
            Else
                MyBase.WhereString = Value
            End If
        End Set

    End Property

    Public Function GetDataTable() As DataTable
        Return GetIntDataTable()
    End Function

    ''' <summary>
    ''' Sends only modified rows, and only when CommandType carries the DB_UPDATE bit. Each
    ''' UpdateCommand parameter is read from its SourceColumn in its SourceVersion, so a parameter
    ''' bound to the Original version gets the value from before the edit.
    ''' </summary>
    Public Function UpdateDesc(ByRef ExternalDataTable As DataTable, ByVal AcceptChanges As Boolean, ByVal CommandType As AvaiableOperationType)
        BuildCommands()
        If (CommandType And AvaiableOperationType.DB_UPDATE) <> 0 Then
            Dim Prm As AppDbDataParameter
            Dim SortedRows() As DataRow
            Dim Row As DataRow
            Dim I As Integer
            Dim I2 As Integer

            ' Works from the highest Posizione down. When rows at 3 and 4 are each raised by one,
            ' 4 moves to 5 before 3 moves to 4, so no row is given a Posizione that another row
            ' still holds.
            SortedRows = ExternalDataTable.Select("", "Posizione Desc", DataViewRowState.ModifiedCurrent)

            For I = 0 To SortedRows.Length - 1
                Row = SortedRows(I)
                For I2 = 0 To GetIntDataAdapter.UpdateCommand.Parameters.Count - 1
                    Prm = GetIntDataAdapter.UpdateCommand.Parameters(I2)
                    Prm.Value = Row(Prm.SourceColumn, Prm.SourceVersion)
                Next
                GetIntDataAdapter.UpdateCommand.ExecuteNonQuery()
                Row = Nothing
            Next
        End If
    End Function

    Public Enum Tipo
        Riga = 0
        Colonna = 1
        Tutto = 2
    End Enum

    ''' <summary>
    ''' Stored in Allineamento, as the table editor offers it.
    ''' </summary>
    Public Enum Allineamento
        Sinistra = 1
        Destra = 2
        Centro = 3
    End Enum

    ''' <summary>
    ''' Opens a gap by adding NumeroDiElementi to every Posizione at or after Posizione for that
    ''' Codice. With Posizione 3 and 2 elements, 3, 4 and 5 become 5, 6 and 7, leaving 3 and 4 free.
    ''' No record is inserted, and the result is the number of rows changed.
    ''' </summary>
    Public Overloads Function InsertElements(ByVal CodiceTabella As Integer, ByVal Posizione As Integer, ByVal NumeroDiElementi As Integer) As Integer
        Select Case prvTipo
            Case TabelleRigheCol.Tipo.Riga
                InsertCmd.CommandText = "UPDATE TabelleRigheCol SET Posizione=Posizione+@1 WHERE Codice=@2 AND Tipo='R' And Posizione>=@3"
            Case TabelleRigheCol.Tipo.Colonna
                InsertCmd.CommandText = "UPDATE TabelleRigheCol SET Posizione=Posizione+@1 WHERE Codice=@2 AND Tipo='C' And Posizione>=@3"
            Case TabelleRigheCol.Tipo.Tutto
                InsertCmd.CommandText = "UPDATE TabelleRigheCol SET Posizione=Posizione+@1 WHERE Codice=@2 And Posizione>=@3"
        End Select

        ' The integer values are spliced into the SQL text in place of the @1–@3 markers rather
        ' than bound as parameters.
        InsertCmd.CommandText = InsertCmd.CommandText.Replace("@1", NumeroDiElementi.ToString)
        InsertCmd.CommandText = InsertCmd.CommandText.Replace("@2", CodiceTabella.ToString)
        InsertCmd.CommandText = InsertCmd.CommandText.Replace("@3", Posizione.ToString)

        Return InsertCmd.ExecuteNonQuery()

    End Function

    ''' <summary>
    ''' Deletes positions Posizione through Posizione+NumeroDiElementi-1, then lowers every later
    ''' Posizione by NumeroDiElementi. With Posizione 3 and 2 elements, 3 and 4 are removed and 5
    ''' and 6 become 3 and 4.
    ''' </summary>
    Public Overloads Function RemoveElements(ByVal CodiceTabella As Integer, ByVal Posizione As Integer, ByVal NumeroDiElementi As Integer) As Integer
        Dim I As Integer
        Select Case prvTipo
            Case TabelleRigheCol.Tipo.Riga
                RemoveCmd.CommandText = "DELETE FROM TabelleRigheCol WHERE Codice=@2 AND Tipo='R' And Posizione>=@3 AND Posizione<@4"
            Case TabelleRigheCol.Tipo.Colonna
                RemoveCmd.CommandText = "DELETE FROM TabelleRigheCol WHERE Codice=@2 AND Tipo='C' And Posizione>=@3 AND Posizione<@4"
            Case TabelleRigheCol.Tipo.Tutto
                RemoveCmd.CommandText = "DELETE FROM TabelleRigheCol WHERE Codice=@2 AND Posizione>=@3 AND Posizione<@4"
        End Select

        RemoveCmd.CommandText = RemoveCmd.CommandText.Replace("@2", CodiceTabella.ToString)
        RemoveCmd.CommandText = RemoveCmd.CommandText.Replace("@3", Posizione.ToString)
        RemoveCmd.CommandText = RemoveCmd.CommandText.Replace("@4", (Posizione + NumeroDiElementi).ToString)

        ' The delete runs first; shifting before it would move later entries onto positions still
        ' held by the rows being removed.
        I = RemoveCmd.ExecuteNonQuery()

        Select Case prvTipo
            Case TabelleRigheCol.Tipo.Riga
                RemoveCmd.CommandText = "UPDATE TabelleRigheCol SET Posizione=Posizione-@1 WHERE Codice=@2 AND Tipo='R' And Posizione>=@3"
            Case TabelleRigheCol.Tipo.Colonna
                RemoveCmd.CommandText = "UPDATE TabelleRigheCol SET Posizione=Posizione-@1 WHERE Codice=@2 AND Tipo='C' And Posizione>=@3"
            Case TabelleRigheCol.Tipo.Tutto
                RemoveCmd.CommandText = "UPDATE TabelleRigheCol SET Posizione=Posizione-@1 WHERE Codice=@2 And Posizione>=@3"
        End Select

        RemoveCmd.CommandText = RemoveCmd.CommandText.Replace("@1", NumeroDiElementi.ToString)
        RemoveCmd.CommandText = RemoveCmd.CommandText.Replace("@2", CodiceTabella.ToString)
        RemoveCmd.CommandText = RemoveCmd.CommandText.Replace("@3", Posizione.ToString)

        ' The count returned is that of the shifting UPDATE, which replaces the number of deleted
        ' rows.
        I = RemoveCmd.ExecuteNonQuery()

        Return I

    End Function

End Class
