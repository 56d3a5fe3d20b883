''' <summary>
''' The row properties of a report table (TabelleRigheCol through DETabelleRigheCol), saved after an
''' import has moved rows down and added new ones in the gap, as the IMPDATI expansion of
''' TableImpEngine does.
''' </summary>
<Collection("Archivio")>
Public Class RigheTabellaTests
    ''' <summary>
    ''' The Archivio passed in is kept and gives the tests their statements (Esegui, Righe) and
    ''' their connection.
    ''' </summary>
    Private ReadOnly Arc As Archivio

    Public Sub New(ByVal Arc As Archivio)
        Me.Arc = Arc
    End Sub

    <Fact>
    Public Sub RigheSpostateENuoveSalvate()
        ' Three rows of table 5 at positions 1 to 3, each with its own style (10, 20, 30), so that
        ' afterwards CodStile shows which row ended up where.
        Arc.Esegui("DELETE FROM TabelleRigheCol WHERE Codice=5", _
                   "INSERT INTO TabelleRigheCol (Codice, Tipo, Posizione, CodStile, Bordo) VALUES (5, 'R', 1, 10, 0)", _
                   "INSERT INTO TabelleRigheCol (Codice, Tipo, Posizione, CodStile, Bordo) VALUES (5, 'R', 2, 20, 0)", _
                   "INSERT INTO TabelleRigheCol (Codice, Tipo, Posizione, CodStile, Bordo) VALUES (5, 'R', 3, 30, 0)")
        Dim Conn As AppDbConnection = Arc.Connessione()
        Dim Righe As New DETabelleRigheCol(Conn, "RigaDefault", AppDBBaseClass.TabelleRigheCol.Tipo.Riga)
        Righe.WhereString = "Codice=?"
        Righe.Param(0) = 5
        Righe.GetTable()
        Dim Dati As DataTable = Righe.GetDataTable
        ' Rows after the first move down by two to free positions 2 and 3: 2 becomes 4 and 3
        ' becomes 5. This runs before the new rows exist, so the filter cannot catch them.
        For Each Riga As DataRow In Dati.Select("Posizione>1")
            Riga("Posizione") = Riga("Posizione") + 2
        Next
        For Posizione As Integer = 2 To 3
            Dim Nuova As DataRow = Dati.NewRow
            ' Each new row copies all of row 1's values, style 10 included, and only then takes
            ' its own position.
            Nuova.ItemArray = Dati.Select("Posizione=1")(0).ItemArray
            Nuova("Posizione") = Posizione
            Dati.Rows.Add(Nuova)
        Next
        Righe.Update()
        Conn.Close()

        ' Positions 1 to 5 now hold styles 10, 10, 10, 20, 30: the moved rows and both new ones
        ' were written.
        Assert.Equal(New String() {"1 10", "2 10", "3 10", "4 20", "5 30"}, Arc.Righe("SELECT Posizione, CodStile FROM TabelleRigheCol WHERE Codice=5 ORDER BY Posizione"))
        ' After Update no row is left modified or added, so the table's changes were accepted.
        Assert.Equal(0, Dati.Select("", "", DataViewRowState.ModifiedCurrent Or DataViewRowState.Added).Length)
    End Sub
End Class
