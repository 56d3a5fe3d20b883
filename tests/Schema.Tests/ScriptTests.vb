Public Class ScriptTests

    ''' <summary>
    ''' Every section of the script runs through ScriptSQL on a fresh catalog with each of its
    ''' statements done: "Crea DB Azienda" makes the catalog, the table sections make their
    ''' tables, the record sections fill them, and "Drop DB Azienda" removes the catalog again.
    ''' </summary>
    <Fact>
    Public Sub Sezioni_CreanoRiempionoERimuovonoIlDatabase()
        Dim Db As String = "SchemaTests" & Process.GetCurrentProcess().Id.ToString() & "S"

        Try
            Eseguita(Db, "Crea DB Azienda")
            Archivi.Apri(Db).Close()
            Eseguita(Db, "Crea Tabelle")
            Eseguita(Db, "Record Rettifiche")
            Eseguita(Db, "Crea Tabelle Archivi Base")
            Eseguita(Db, "Record Archivi Base")
            Dim Conn As AppDbConnection = Archivi.Apri(Db)
            Assert.True(CInt(Archivi.Valore(Conn, "SELECT COUNT(*) FROM RettificheTipi")) > 0)
            Assert.True(CInt(Archivi.Valore(Conn, "SELECT COUNT(*) FROM Menu")) > 0)
            Conn.Close()

            Eseguita(Db, "Drop DB Azienda")
            Assert.ThrowsAny(Of Exception)(Sub() Archivi.Apri(Db))
        Finally
            ' A run stopped halfway leaves nothing behind.
            Archivi.Esegui(Db, "Drop DB Azienda")
        End Try
    End Sub

    ''' <summary>
    ''' Runs one section and checks its log: statements done and none failed.
    ''' </summary>
    Private Shared Sub Eseguita(ByVal Db As String, ByVal Sezione As String)
        Dim Righe() As String = Archivi.Esegui(Db, Sezione)(Sezione)
        Dim Errori() As String = Array.FindAll(Righe, Function(r) r.Contains(" Error "))
        Assert.True(Errori.Length = 0, Sezione & ": " & Join(Errori, vbLf))
        Assert.Contains(Righe, Function(r) r.Contains("Eseguita con successo"))
    End Sub
End Class
