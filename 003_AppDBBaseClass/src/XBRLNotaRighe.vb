' Table wrapper for XBRLNotaRighe plus shared helpers that change its rows with direct SQL. The
' three-argument constructor joins each row to XBRLTassonomieRigheNI in the database named by a
' second connection, selects NR-qualified fields and orders them by Sequenza; the two-argument one
' reads the table alone. CancellaContenuto clears stored content, and AggiungiColonnaTLine copies
' the last column of a Colonna-Line prospetto into a new column in both XBRLTabelleCelle and
' XBRLNotaRighe.
Imports AppDb

Public Class XBRLNotaRighe
    Inherits AppDbLGTable

    Private _Conn As AppDbConnection

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByRef ConnGlobal As AppDb.AppDbConnection)
        MyBase.New(DataAdapterConn, Name)
        ' The database name is bracketed so the join reaches XBRLTassonomieRigheNI through the
        ' other connection's database; NR's ID, TassonomiaID and CodTassonomia are matched against
        ' the joined row's ID, TassonomiaID and Codice.
        MyBase.FromString = "XBRLNotaRighe NR INNER JOIN [" & ConnGlobal.Database & "].dbo.XBRLTassonomieRigheNI ON "
        MyBase.FromString = MyBase.FromString & "NR.ID = [" & ConnGlobal.Database & "].dbo.XBRLTassonomieRigheNI.ID AND "
        MyBase.FromString = MyBase.FromString & "NR.TassonomiaID = [" & ConnGlobal.Database & "].dbo.XBRLTassonomieRigheNI.TassonomiaID AND "
        MyBase.FromString = MyBase.FromString & "NR.CodTassonomia = [" & ConnGlobal.Database & "].dbo.XBRLTassonomieRigheNI.Codice"
        ' Key and field names carry the NR alias because the joined table also has ID and
        ' TassonomiaID columns, which would otherwise be ambiguous.
        KeyFieldsList = "NR.NotaID,NR.CodTassonomia,NR.ID,NR.TassonomiaID,NR.Colonna"
        FieldsNameList = "NR.NotaID,NR.CodTassonomia,NR.ID,NR.TassonomiaID,NR.Colonna,NR.Sezione,NR.TipoTassonomia,NR.Link,NR.Contenuto,NR.LinkTabella,NR.TipoProspetto,NR.UsaValoriManuali,NR.TipoValore,NR.TipoPeriodo,NR.PeriodoRiferimento"
        OrderFieldsList = "Sequenza"

        _Conn = DataAdapterConn

    End Sub

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "XBRLNotaRighe"
        KeyFieldsList = "NotaID,CodTassonomia,ID,TassonomiaID,Colonna"

        _Conn = DataAdapterConn

    End Sub
    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property
    Public Function GetDataTable() As DataTable
        GetDataTable = MyBase.GetIntDataTable
    End Function
    Public Sub RefreshUpdateCmd()
        ' Clears the update command's parameters before rebuilding the DB_UPDATE statement, so
        ' parameters added by the rebuild are not appended to the old ones.
        GetIntDataAdapter.UpdateCommand.Parameters.Clear()
        Me.BuildSQlStr(AppDbTable.AvaiableOperationType.DB_UPDATE)
    End Sub

    ''' <summary>
    ''' Sets Contenuto and UsaValoriManuali to NULL on every column of the row group matching
    ''' NotaID, CodTassonomia, ID and TassonomiaID; True when ExecuteNonQuery reports at least one
    ''' changed row, False when none matched.
    ''' </summary>
    Public Shared Function CancellaContenuto(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal NotaID As Integer, ByVal CodTassonomia As Integer, ByVal ID As Integer, ByVal TassonomiaID As String) As Boolean

        Using mySqlCommand As New AppDbCommand(DataAdapterConn.ProviderType)
        mySqlCommand.Connection = DataAdapterConn

        With mySqlCommand
            ' TassonomiaID is the only text key, so its single quotes are doubled before it goes
            ' into the quoted literal (a'b becomes 'a''b'); the integer keys are concatenated as
            ' numbers.
            .CommandText = "UPDATE XBRLNotaRighe SET Contenuto = NULL, UsaValoriManuali = NULL WHERE NotaID = " & NotaID & " AND " & _
                           "CodTassonomia = " & CodTassonomia & " AND ID = " & ID & " AND TassonomiaID = '" & Replace(TassonomiaID, "'", "''") & "'"
        End With

        Dim Ris As Object = mySqlCommand.ExecuteNonQuery

        If Ris > 0 Then
            Return True
        Else
            Return False
        End If
        End Using

    End Function

    ''' <summary>
    ''' Same clearing as the overload above, narrowed by Colonna so only that column of the row
    ''' group is reset.
    ''' </summary>
    Public Shared Function CancellaContenuto(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal NotaID As Integer, ByVal CodTassonomia As Integer, ByVal ID As Integer, ByVal TassonomiaID As String, ByVal Colonna As Integer) As Boolean

        Using mySqlCommand As New AppDbCommand(DataAdapterConn.ProviderType)
        mySqlCommand.Connection = DataAdapterConn

        With mySqlCommand
            .CommandText = "UPDATE XBRLNotaRighe SET Contenuto = NULL, UsaValoriManuali = NULL WHERE NotaID = " & NotaID & " AND " & _
                           "CodTassonomia = " & CodTassonomia & " AND ID = " & ID & " AND TassonomiaID = '" & Replace(TassonomiaID, "'", "''") & "' AND Colonna = " & Colonna
        End With

        Dim Ris As Object = mySqlCommand.ExecuteNonQuery

        If Ris > 0 Then
            Return True
        Else
            Return False
        End If
        End Using

    End Function

    ''' <summary>
    ''' Adds a column to a Colonna-Line prospetto: finds the TassonomiaID of the Colonna-Line row
    ''' linked to ProspettoID, then the highest Colonna among rows linked to that TassonomiaID, and
    ''' copies that column's cells and rows into new ones. Returns True only when the XBRLNotaRighe
    ''' copy inserts at least one row; every other path leaves the default False.
    ''' </summary>
    Public Shared Function AggiungiColonnaTLine(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal NotaID As Integer, ByVal CodTassonomia As Integer, ByVal ProspettoID As String, ByVal CodInterno As String) As Boolean
        Dim maxCol, LinkProspetto As Object
        Dim SQL As String

        Using mySqlCmd As New AppDbCommand(DataAdapterConn.ProviderType)
        mySqlCmd.Connection = DataAdapterConn

        SQL = "SELECT TassonomiaID FROM XBRLNotaRighe WHERE (NotaID = " & NotaID & _
                           ") AND (CodTassonomia = " & CodTassonomia & _
                           ") AND (Link = '" & Replace(ProspettoID, "'", "''") & _
                           "') AND (TipoTassonomia = 'Colonna-Line')"

        mySqlCmd.CommandText = SQL
        LinkProspetto = mySqlCmd.ExecuteScalar

        ' Appending "" turns the Nothing that ExecuteScalar returns for no row into "", so a
        ' prospetto without a Colonna-Line row skips all inserts.
        If LinkProspetto & "" <> "" Then
            ' The TassonomiaID found above becomes the Link value here, so MAX runs over the
            ' columns of rows that belong to that prospetto.
            SQL = "SELECT MAX(Colonna) AS maxCol FROM XBRLNotaRighe WHERE (NotaID = " & NotaID & _
                           ") AND (CodTassonomia = " & CodTassonomia & _
                           ") AND (Link = '" & Replace(LinkProspetto.ToString, "'", "''") & _
                           "')"

            mySqlCmd.CommandText = SQL
            maxCol = mySqlCmd.ExecuteScalar

            ' A zero maxCol skips both copies. With maxCol = 3, cells are copied from PosCol 3 to
            ' PosCol 5 and rows from Colonna 3 to Colonna 4.
            If maxCol > 0 Then
                SQL = "INSERT INTO XBRLTabelleCelle (NotaID, CodTassonomia, ID, TassonomiaID, CodInterno, PosRiga, PosCol) "
                ' + binds tighter than &, so maxCol + 2 is added numerically before concatenation;
                ' each copied cell keeps its NotaID, key fields and PosRiga and only PosCol
                ' changes.
                SQL += "SELECT NotaID, CodTassonomia, ID, TassonomiaID, CodInterno, PosRiga, " & maxCol + 2 & " AS PosCol FROM XBRLTabelleCelle AS XBRLTabelleCelle_1 "
                ' Only cells of this CodInterno whose PosCol equals maxCol are copied.
                SQL += "WHERE (NotaID = " & NotaID & ")" & " AND CodTassonomia = (" & CodTassonomia & ")" & " AND (CodInterno = '" & Replace(CodInterno, "'", "''") & "') AND (PosCol = " & maxCol & ")"

                mySqlCmd.CommandText = SQL
                mySqlCmd.ExecuteNonQuery()

                SQL = "INSERT INTO XBRLNotaRighe (NotaID, CodTassonomia, ID, TassonomiaID, Colonna, Sezione, TipoTassonomia, Link, Contenuto, LinkTabella, TipoProspetto, UsaValoriManuali, TipoValore, TipoPeriodo, PeriodoRiferimento) "
                ' The copy sets Contenuto to NULL so the new column starts empty but keeps every
                ' other attribute of the source column.
                SQL += "SELECT NotaID, CodTassonomia, ID, TassonomiaID, " & maxCol + 1 & " AS Colonna, Sezione, TipoTassonomia, Link, Null AS Contenuto, LinkTabella, TipoProspetto, UsaValoriManuali, TipoValore, TipoPeriodo, PeriodoRiferimento "
                SQL += "FROM XBRLNotaRighe AS XBRLNotaRighe_1 "
                SQL += "WHERE NotaID = " & NotaID & " AND CodTassonomia = " & CodTassonomia & " AND Link = '" & Replace(LinkProspetto.ToString, "'", "''") & "' AND Colonna = " & maxCol

                mySqlCmd.CommandText = SQL
                Dim ris As Object = mySqlCmd.ExecuteNonQuery

                ' The affected-row count of the row copy alone decides the result; the cell copy's
                ' count is not checked.
                If ris > 0 Then
                    AggiungiColonnaTLine = True
                Else
                    AggiungiColonnaTLine = False
                End If
            End If
        End If
        End Using

    End Function
End Class
