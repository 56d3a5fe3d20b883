''' <summary>
''' Writes a small SQL script into the program folder and runs two of its sections with ScriptSQL,
''' then checks which Prova rows exist in the company database and what the log holds. ParamSQL(0,
''' 1) supplies the company name for the &lt;Database Name&gt; placeholder.
''' </summary>
<Collection("Programma")>
Public Class ScriptSQLTests
    Private ReadOnly Prg As Programma

    Public Sub New(ByVal Prg As Programma)
        Me.Prg = Prg
    End Sub

    ''' <summary>
    ''' Blank lines separate statements. In Crea, the insert into the missing table Mancante fails,
    ''' so row 3 after it is never inserted. In Dati, the same failure is passed over, row 5 is
    ''' committed inside the transaction, row 6 is skipped as MSDE-only, and row 7 runs for MSSQL.
    ''' The result is rows 1, 5 and 7.
    ''' </summary>
    Private Shared ReadOnly Script() As String = { _
        "<START_SECTION_EXIT_ON_ERROR> Crea", _
        "CREATE TABLE [<Database Name>].dbo.Prova (", _
        "    Codice int NOT NULL,", _
        "    Nome nvarchar(20) NULL)", _
        "", _
        "INSERT INTO [<Database Name>].dbo.Prova (Codice, Nome) VALUES (1, 'uno')", _
        "", _
        "INSERT INTO [<Database Name>].dbo.Mancante (Codice) VALUES (2)", _
        "", _
        "INSERT INTO [<Database Name>].dbo.Prova (Codice, Nome) VALUES (3, 'tre')", _
        "", _
        "<END_SECTION>", _
        "", _
        "<START_SECTION_CONTINUE_ON_ERROR> Dati", _
        "INSERT INTO [<Database Name>].dbo.Mancante (Codice) VALUES (4)", _
        "", _
        "<START_TRANSACTION>", _
        "INSERT INTO [<Database Name>].dbo.Prova (Codice, Nome) VALUES (5, 'cinque')", _
        "", _
        "<START_DATAPROVIDER_MSDE>", _
        "INSERT INTO [<Database Name>].dbo.Prova (Codice, Nome) VALUES (6, 'MSDE')", _
        "", _
        "<END_DATAPROVIDER>", _
        "<START_DATAPROVIDER_MSSQL>", _
        "INSERT INTO [<Database Name>].dbo.Prova (Codice, Nome) VALUES (7, 'MSSQL')", _
        "", _
        "<END_DATAPROVIDER>", _
        "<END_SECTION>"}

    ''' <summary>
    ''' Runs the sections of a script on the company database named by its placeholder: an
    ''' exit-on-error section stops at its first failing statement, a continue-on-error section
    ''' goes on after it, a transaction statement is committed, a statement for another provider
    ''' is skipped, and every statement is logged.
    ''' </summary>
    <Fact>
    Public Sub SezioniEseguiteSulDatabase()
        Dim File As String = Path.Combine(Prg.Cartella, "Script.Sql")
        IO.File.WriteAllLines(File, Script)
        Dim Log As String = Path.Combine(Prg.Cartella, "Log")
        ' Deleting the old log leaves in LogFile.txt only the entries of this run.
        If Directory.Exists(Log) Then Directory.Delete(Log, True)
        Dim Env As AppEnv = Prg.NuovoAppEnv()

        Dim Esecutore As New ScriptSQL(Log)
        Esecutore.ParamSQL(0, 1) = Programma.Azienda
        Esecutore.ExecuteScriptSQL(Env.EnvConnGlobal.Conn, File, "Crea")
        ' Only row 1 exists, because the exit-on-error section stopped before inserting row 3.
        Assert.Equal(1, CInt(Programma.Valore(Programma.Azienda, "SELECT COUNT(*) FROM Prova")))
        Esecutore.ExecuteScriptSQL(Env.EnvConnGlobal.Conn, File, "Dati")
        Assert.Equal("1,5,7", Codici())

        Dim Righe() As String = IO.File.ReadAllLines(Path.Combine(Log, "LogFile.txt"))
        ' Two errors: one from the failing insert in each section.
        Assert.Equal(2, Array.FindAll(Righe, Function(r) r.Contains("Error")).Length)
        Assert.Contains(Righe, Function(r) r.Contains("Section Name: Dati"))
    End Sub

    Private Function Codici() As String
        Dim Lista As New ArrayList
        ' Codes 3 and 6 are checked as well, so a row the script should have skipped would appear
        ' in the result.
        For Each Codice As Integer In New Integer() {1, 3, 5, 6, 7}
            If CInt(Programma.Valore(Programma.Azienda, "SELECT COUNT(*) FROM Prova WHERE Codice = " & Codice)) = 1 Then Lista.Add(Codice)
        Next
        Return Join(Lista.ToArray, ",")
    End Function
End Class
