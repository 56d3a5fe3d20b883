''' <summary>
''' A balance brought in line with its changed structure, as the balance screen's Aggiorna
''' struttura does: new lines come in empty, lines kept hold their figures, dropped lines go unless
''' they still carry an amount.
''' </summary>
<Collection("Programma")>
Public Class AggiornaBilancioTests
    ''' <summary>
    ''' The shared Programma fixture of the "Programma" collection, which xUnit hands to the
    ''' constructor; the tests need it only to build an AppEnv for a company.
    ''' </summary>
    Private ReadOnly Prg As Programma

    Public Sub New(ByVal Prg As Programma)
        Me.Prg = Prg
    End Sub

    <Fact>
    Public Sub AggiornaStruttura_NuoveRigheVuoteCancellateSoloSeAZero()
        ' Balance 27 is created with rounding on the account, a 0 argument and EUR. Its lines come
        ' from Bilancio.Righe and its formulas from Bilancio.Formule, which the structure below is
        ' built from.
        Dim Db As String = Programma.Database(Programma.Azienda)
        Bilancio.Crea(Db, 27, TipoArrotondamento.Su_Conto, 0, "EUR")
        ' Structure 27: the balance's lines without 10 002 and 55 001, with a new 10 003.
        Dim Sql As New List(Of String) From {"DELETE FROM StruttureRighe WHERE Codice = 27", "DELETE FROM StruttureRigheTrad WHERE Codice = 27", "DELETE FROM StruttureRigheForm WHERE Codice = 27"}
        ' Each row of Bilancio.Righe is read by column: 0 account, 1 sub-account, 2 TipoConto, 3
        ' Parametro, 4 Somma and 5 description. Each row is copied into structure 27, with its
        ' translation under CodTraduzione 1.
        For i As Integer = 0 To Bilancio.Righe.GetUpperBound(0)
            Dim Riga As String = Bilancio.Righe(i, 0) & " " & Bilancio.Righe(i, 1)
            ' Account and sub-account are joined with a space, so "10" and "002" give "10 002".
            ' That lets the two lines dropped from the structure be skipped by a single string
            ' compare.
            If Riga = "10 002" OrElse Riga = "55 001" Then Continue For
            Sql.Add("INSERT INTO StruttureRighe (Codice, Conto, Sottoconto, NaturaConto, TipoConto, Parametro, Escludi, Rettifiche, Somma, CodStile, Decimali, DecimaliSD, VediInConsolid) VALUES (27, '" &
                    Bilancio.Righe(i, 0) & "', '" & Bilancio.Righe(i, 1) & "', 'S', '" & Bilancio.Righe(i, 2) & "', " & Bilancio.Righe(i, 3) & ", 'F', 'F', '" & Bilancio.Righe(i, 4) & "', 0, -1, -1, 'F')")
            ' Single quotes in a description are doubled, so text such as an apostrophe stays
            ' inside the SQL literal.
            Sql.Add("INSERT INTO StruttureRigheTrad (Codice, Conto, SottoConto, CodTraduzione, Descrizione) VALUES (27, '" & Bilancio.Righe(i, 0) & "', '" & Bilancio.Righe(i, 1) & "', 1, '" & Bilancio.Righe(i, 5).Replace("'", "''") & "')")
        Next
        ' The line the balance does not have yet: 10 003, of type 'A' and summed with '+', with
        ' VediInConsolid 'F' like every other line, so the filters below keep it.
        Sql.Add("INSERT INTO StruttureRighe (Codice, Conto, Sottoconto, NaturaConto, TipoConto, Parametro, Escludi, Rettifiche, Somma, CodStile, Decimali, DecimaliSD, VediInConsolid) VALUES (27, '10', '003', 'S', 'A', 0, 'F', 'F', '+', 0, -1, -1, 'F')")
        Sql.Add("INSERT INTO StruttureRigheTrad (Codice, Conto, SottoConto, CodTraduzione, Descrizione) VALUES (27, '10', '003', 1, 'Crediti verso controllate')")
        ' Every formula goes to sub-account '000' unchanged. The structure therefore carries
        ' exactly as many formulas as Bilancio.Formule, which the last assertion counts.
        For i As Integer = 0 To Bilancio.Formule.GetUpperBound(0)
            Sql.Add("INSERT INTO StruttureRigheForm (Codice, Conto, SottoConto, Tipo, Formula) VALUES (27, '" & Bilancio.Formule(i, 0) & "', '000', 1, '" & Bilancio.Formule(i, 1).Replace("'", "''") & "')")
        Next
        ' The structure tables live in the catalog database, while the balance tables sit in the
        ' company database Db.
        Programma.Esegui(Programma.Catalogo, Sql.ToArray)
        Dim Env As AppEnv = Prg.NuovoAppEnv(Programma.Azienda)
        GeneraBilancioTests.Genera(Env, 27)

        ' The updater works on balance 27. It is given the AppEnv and the three templates (lines,
        ' formulas, translations) before PrepareUpdate.
        Dim Aggiorna As New AggiornaBilancio(27)
        Aggiorna.AppEnv = Env
        ' The global and local connections are passed together. The filter keeps structure 27's
        ' rows with VediInConsolid 'F', which here is every row inserted above.
        Aggiorna.SetTemplate(Env.EnvConnGlobal.Conn, Env.EnvConnLocal.Conn, "StruttureRighe", "Codice = 27 AND VediInConsolid = 'F'")
        ' Formulas and translations are joined to StruttureRighe so the same VediInConsolid filter
        ' can apply to them. The last argument names the table the rows are read from.
        Aggiorna.SetTemplateFormule(Env.EnvConnGlobal.Conn, Env.EnvConnLocal.Conn,
                    "StruttureRighe INNER JOIN StruttureRigheForm ON StruttureRighe.Codice = StruttureRigheForm.Codice AND StruttureRighe.Conto = StruttureRigheForm.Conto AND StruttureRighe.Sottoconto = StruttureRigheForm.Sottoconto",
                    "StruttureRigheForm.Codice = 27 AND StruttureRighe.VediInConsolid = 'F'", "StruttureRigheForm")
        Aggiorna.SetTemplateTraduzioni(Env.EnvConnGlobal.Conn, Env.EnvConnLocal.Conn,
                    "StruttureRighe INNER JOIN StruttureRigheTrad ON StruttureRighe.Codice = StruttureRigheTrad.Codice AND StruttureRighe.Conto = StruttureRigheTrad.Conto AND StruttureRighe.Sottoconto = StruttureRigheTrad.Sottoconto",
                    "StruttureRigheTrad.Codice = 27 AND StruttureRighe.VediInConsolid = 'F'", "StruttureRigheTrad")
        ' PrepareUpdate comes first: the second test shows that it alone fills BilanciRigheTemp
        ' with each line's StatoAggiornamento, and ExecuteUpdate then applies the result to the
        ' balance.
        Aggiorna.PrepareUpdate()
        Aggiorna.ExecuteUpdate()

        ' 10 000 and 10 001 are in both and keep 300 and 100. 10 002 is dropped but still holds
        ' 200, so it stays. 10 003 is new and comes in at 0.
        Assert.Equal({"10 000 300.00", "10 001 100.00", "10 002 200.00", "10 003 0.00"},
                     Programma.Righe(Db, "SELECT Conto, Sottoconto, CAST(Importo AS DECIMAL(19,2)) FROM BilanciRighe WHERE BilancioID = 27 AND Conto = '10' ORDER BY Sottoconto"))
        ' 55 001, the other dropped line, is gone from the balance, unlike 10 002 which stays with
        ' its amount.
        Assert.Empty(Programma.Righe(Db, "SELECT Conto FROM BilanciRighe WHERE BilancioID = 27 AND Conto = '55' AND Sottoconto = '001'"))
        ' The new line brings its translation along.
        Assert.Equal({"Crediti verso controllate"}, Programma.Righe(Db, "SELECT Descrizione FROM BilanciTraduzioni WHERE BilancioID = 27 AND Conto = '10' AND SottoConto = '003'"))
        ' The formulas are rewritten one for one, with none lost or added.
        Assert.Equal(Bilancio.Formule.GetLength(0), Programma.Righe(Db, "SELECT Conto FROM BilanciFormule WHERE BilancioID = 27").Length)
    End Sub

    ''' <summary>
    ''' A total dropped from the structure that still holds an amount stays deleted with an amount:
    ''' its formula goes with it and does not mark the line as changed.
    ''' </summary>
    <Fact>
    Public Sub AggiornaStruttura_TotaleToltoConImportoRestaCancellatoValorizzato()
        ' Balance 28, created like balance 27 above.
        Dim Db As String = Programma.Database(Programma.Azienda)
        Bilancio.Crea(Db, 28, TipoArrotondamento.Su_Conto, 0, "EUR")
        ' Every line of account 91 gets 300. This makes the total that the structure drops still
        ' carry an amount.
        Programma.Esegui(Db, "UPDATE BilanciRighe SET Importo = 300 WHERE BilancioID = 28 AND Conto = '91'")
        ' Structure 28: the balance's lines without the total 91 000, no translations, no formulas.
        Dim Sql As New List(Of String) From {"DELETE FROM StruttureRighe WHERE Codice = 28", "DELETE FROM StruttureRigheTrad WHERE Codice = 28", "DELETE FROM StruttureRigheForm WHERE Codice = 28"}
        For i As Integer = 0 To Bilancio.Righe.GetUpperBound(0)
            ' All of account 91 is left out of structure 28. No translations or formulas are
            ' inserted, since the deletes above emptied them for code 28.
            If Bilancio.Righe(i, 0) = "91" Then Continue For
            Sql.Add("INSERT INTO StruttureRighe (Codice, Conto, Sottoconto, NaturaConto, TipoConto, Parametro, Escludi, Rettifiche, Somma, CodStile, Decimali, DecimaliSD, VediInConsolid) VALUES (28, '" &
                    Bilancio.Righe(i, 0) & "', '" & Bilancio.Righe(i, 1) & "', 'S', '" & Bilancio.Righe(i, 2) & "', " & Bilancio.Righe(i, 3) & ", 'F', 'F', '" & Bilancio.Righe(i, 4) & "', 0, -1, -1, 'F')")
        Next
        Programma.Esegui(Programma.Catalogo, Sql.ToArray)
        Dim Env As AppEnv = Prg.NuovoAppEnv(Programma.Azienda)

        Dim Aggiorna As New AggiornaBilancio(28)
        Aggiorna.AppEnv = Env
        ' The templates here read their own tables directly with no VediInConsolid filter. So the
        ' formulas and translations of structure 28 are empty, and the formula of 91 disappears
        ' with it.
        Aggiorna.SetTemplate(Env.EnvConnGlobal.Conn, Env.EnvConnLocal.Conn, "StruttureRighe", "Codice = 28")
        Aggiorna.SetTemplateFormule(Env.EnvConnGlobal.Conn, Env.EnvConnLocal.Conn, "StruttureRigheForm", "Codice = 28", "StruttureRigheForm")
        Aggiorna.SetTemplateTraduzioni(Env.EnvConnGlobal.Conn, Env.EnvConnLocal.Conn, "StruttureRigheTrad", "Codice = 28", "StruttureRigheTrad")
        ' Only the preparation runs; the assertion inspects BilanciRigheTemp before anything
        ' reaches BilanciRighe.
        Aggiorna.PrepareUpdate()

        ' The enum is cast to Integer because StatoAggiornamento is stored as a number. The query
        ' reads every temp row of account 91, so this also requires 91 000 to be the only one.
        Assert.Equal({"91 000 " & CInt(AggiornaBilancio.StatoAggiornamento.CancellatoValorizzato)},
                     Programma.Righe(Db, "SELECT Conto, Sottoconto, StatoAggiornamento FROM BilanciRigheTemp WHERE Conto = '91'"))
    End Sub
End Class
