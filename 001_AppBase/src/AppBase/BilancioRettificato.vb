' Builds the adjusted balance for one BilancioID. The stored rows are recreated in
' BilanciRigheRettificate from BilanciRighe, and enabled adjustments are added with a sign that
' depends on the account type; on request the TipoIntercompany 1 rows are also regenerated.
' GeneraBilRett then loads subaccount and account rows into memory, resets and recomputes the
' profit or loss rows, and rounds and evaluates balance formulas in the first currency. Every
' amount is then converted into the second currency with period, row or historical rates, and the
' exchange differences are posted to dedicated CE and SP rows. At the end Importo and ImportoSD
' are written back. The caller must fill the public fields, AppEnv above all, before calling,
' because the method reads them directly and nothing checks them.
Imports AppObject
Imports AppDBBaseClass
Imports AppDb

Namespace AppBase
''' <summary>
''' Configuration is held in public fields and all the work happens in one call to GeneraBilRett.
''' Results are not kept on the instance: they go to the database tables, and working objects live
''' in locals of that method.
''' </summary>
Public Class BilancioRettificato
#Region "Campi e Proprieta'"
    ''' <summary>
    ''' Period key used to read the exchange rates from Cambi and handed to Quadratura when
    ''' intercompany rows are regenerated.
    ''' </summary>
    Public PeriodoID As Integer
    ''' <summary>
    ''' Key of every SQL statement and of every table loaded here; rows of other balances are never
    ''' touched.
    ''' </summary>
    Public BilancioID As Integer
    ''' <summary>
    ''' Used only to look up the code of the historical exchange table through
    ''' CambioStoricoTeste.GetCodice, together with the current company and the two currency codes.
    ''' </summary>
    Public StrutturaBilancioID As Integer
    ''' <summary>
    ''' Passed to the row, variation and consolidation loaders, which decide how accounts are
    ''' mapped; this class never reads it itself.
    ''' </summary>
    Public CodiceTraduzione As Integer
    ''' <summary>
    ''' Compared with CodSecondaDivisa; equal codes with identical rounding settings copy Importo
    ''' into ImportoSD and end the method early.
    ''' </summary>
    Public CodPrimaDivisa As String
    ''' <summary>
    ''' First-currency rounding mode handed to ArrotondaBilanci.ArrotondaBilancio or to
    ''' BilancioConsolidato, depending on Ambito.
    ''' </summary>
    Public TipoArrotondamentoPD As TipoArrotondamento = TipoArrotondamento.Su_Conto
    ''' <summary>
    ''' Fallback number of decimals for account-level Importo whenever a row's Decimali column is
    ''' null or negative.
    ''' </summary>
    Public CifreDecimaliCPD As Integer = 0
    ''' <summary>
    ''' Subaccount decimals for the first currency, passed to the rounding routines of
    ''' ArrotondaBilanci or BilancioConsolidato.
    ''' </summary>
    Public CifreDecimaliSCPD As Integer = 0
    ''' <summary>
    ''' When it differs from CodPrimaDivisa, the rates for the pair are read from Cambi for
    ''' PeriodoID.
    ''' </summary>
    Public CodSecondaDivisa As String
    ''' <summary>
    ''' Only compared here: with equal currencies, Su_Conto skips both exchange-difference blocks,
    ''' and a mismatch with TipoArrotondamentoPD prevents the early copy of Importo into ImportoSD.
    ''' </summary>
    Public TipoArrotondamentoSD As TipoArrotondamento = TipoArrotondamento.Su_Conto
    ''' <summary>
    ''' Fallback decimals for account-level ImportoSD when the row's DecimaliSD is null or negative.
    ''' </summary>
    Public CifreDecimaliCSD As Integer = 0
    ''' <summary>
    ''' Fallback decimals for subaccount ImportoSD when DecimaliSD is null or negative.
    ''' </summary>
    Public CifreDecimaliSCSD As Integer = 0
    Public AppEnv As AppEnv
    ''' <summary>
    ''' When True, the TipoIntercompany 1 rows are rebuilt from the type 0 rows and the intercompany
    ''' adjustments before the balance adjustments are applied.
    ''' </summary>
    Public GeneraIntercompany As Boolean = False
    ''' <summary>
    ''' Index into the parameter matrix for the CE profit or loss row. It is read twice: once to
    ''' split the result into profit or loss, and once to measure the CE exchange difference.
    ''' </summary>
    Public ParametriRigheBilancio_UtilePerditaCE As ParametriRigheBilancio.IndiceParametro = ParametriRigheBilancio.IndiceParametro.Risultato_Esercizio
    ''' <summary>
    ''' Passed unchanged to ArrotondaBilanci; no other code here reads it.
    ''' </summary>
    Public OffsetIndiceParametro As Integer = 0
    ''' <summary>
    ''' Zero selects the ArrotondaBilanci path and clears rows with Parametro 17 to 20 in the
    ''' currency loop. Any other value selects BilancioConsolidato and clears Parametro 26 to 29
    ''' instead.
    ''' </summary>
    Public Ambito As Integer = 0
#End Region
#Region "Metodi"

#Region "Metodi Privati"
    ''' <summary>
    ''' Turns the Somma marker of a row into a multiplier used to build AppImporto. "-" gives -1 and
    ''' "+" gives 1; any other value gives 0, so that row adds nothing to SUM(AppImporto) totals.
    ''' Example: ImportoSD 150 with Somma "-" gives AppImporto -150.
    ''' </summary>
    Private Function ConsideraSomma(ByVal Somma As String) As Decimal
        Select Case Somma
            Case "-"
                Return -1
            Case "+"
                Return 1
            Case Else
                Return 0
        End Select
    End Function
    ''' <summary>
    ''' Every analyzer error, and any result that CDec cannot convert, becomes 0. A formula that
    ''' divides by zero or refers to a missing object therefore writes 0 into its row instead of
    ''' stopping the generation.
    ''' </summary>
    Private Function SetRisultato(ByVal Risultato As Object, ByVal Errore As Analizzatore.ErrorType) As Decimal
        If Errore = Analizzatore.ErrorType.NO_ERROR Then
            Try
                Return CDec(Risultato)
            Catch
                Return 0D
            End Try
        Else
            Select Case Errore
                Case Analizzatore.ErrorType.DIVIDE_BY_ZERO
                    Return 0
                Case Analizzatore.ErrorType.OBJECT_NOT_FOUND
                    Return 0
                Case Else
                    Return 0
            End Select
        End If
    End Function
    ''' <summary>
    ''' Returns text ready to sit between single quotes in built SQL or DataTable filters: Nothing
    ''' and DBNull give no characters, and each quote is doubled, so A'1 becomes A''1.
    ''' </summary>
    Private Function TestoSql(ByVal Valore As Object) As String
        If Valore Is Nothing OrElse Valore Is DBNull.Value Then Return ""
        Return Valore.ToString.Replace("'", "''")
    End Function
#End Region
#Region "Metodi Pubblici"
    ''' <summary>
    ''' The steps depend on their order. SQL first rebuilds and adjusts the stored rows, so the
    ''' tables loaded afterwards already contain the adjustments. Closing rows are zeroed before
    ''' rounding and refilled afterwards. First-currency formulas run before conversion, so
    ''' ImportoSD is derived from final Importo values, and every posted exchange difference is
    ''' followed by a total and formula recalculation. Changes stay in memory until the
    ''' UpdateFieldsList calls at the end.
    ''' </summary>
    Public Sub GeneraBilRett()

        ' Maps a parameter index to the Conto and Sottoconto of a special row; the default
        ' property takes the index plus 0 for Conto or 1 for Sottoconto.
        Dim ParametriRigheBilancio As ParametriRigheBilancio
        Dim RigheConti, RigheSottoConti As DEBilanciRigheRettificate
        ' The CE result is split by sign into these two values. The one not assigned stays 0, so
        ' at most one of the Utile_PN and Perdita_PN subaccounts receives a nonzero first-currency
        ' amount.
        Dim AziendaConsolidante_Utile, AziendaConsolidante_Perdita As Decimal
        Dim ArrotondaBilanci As ArrotondaBilanci

        Dim AnalizzatoreBilanci As AnalizzatoreBilancio = New AnalizzatoreBilancio(AppEnv)
        ' Two-element key (Conto, Sottoconto) reused by every SeekRow call; element 0 is often
        ' kept while element 1 is swapped to "000" to reach the account total row.
        Dim ParametriChiusura(1) As Object
        ' UtilePerdita holds the SP difference and UtilePerdita2 the CE difference. Both start at
        ' 0, so nothing is posted when the rows they are read from are missing.
        Dim UtilePerdita As Decimal = 0
        Dim UtilePerdita2 As Decimal = 0
        Dim Cmd As AppDb.AppDbCommand
        Dim CmdIntercompany As AppDb.AppDbCommand
        Dim FormuleBilancio As BilanciFormule
        Dim Cambio As AppDBBaseClass.Cambi
        ' All four rates start at 1, so a missing or zero rate leaves amounts unchanged apart from
        ' rounding.
        Dim CambioAP, Cambio_N, Cambio_O, Cambio_E As Decimal
        Dim Operatore As Char

        Dim CodTemp As Integer
        Dim DataChiave_Temp As String
        Dim CambioStoricoRighe As DECambioStoricoRighe
        Dim CambioStoricoTeste As CambioStoricoTeste
        Dim SottoContiCambio As DataRow()
        ' Keeps the converted ImportoSD before a historical rate replaces it, to measure the
        ' difference that the historical rate introduces.
        Dim t As Decimal
        ' Running totals of the historical-rate differences for A rows (costs) and for P or N
        ' rows. They are posted unrounded to the matrix row 32 subaccount after the loop.
        Dim TotaleCostiSD As Decimal
        Dim TotaleRicaviSD As Decimal

        Dim CambioUsato As Decimal
        Dim MatriceParametriRighe(,) As String

#Region " Costruzione tabelle bilancio"


        ' One command on the local connection serves all the following statements; its positional
        ' parameters all carry BilancioID.
        Cmd = New AppDb.AppDbCommand(AppEnv.EnvConnLocal.Conn.ProviderType)
        Cmd.Connection = AppEnv.EnvConnLocal.Conn

        ' Parameter 0 feeds the first ? of each statement; more parameters are appended later as
        ' statements need more placeholders.
        Cmd.Parameters.Add(New AppDbDataParameter(Cmd.Connection.ProviderType))
        Cmd.Parameters.Item(0).ParameterName = "@Parameter1"
        ' Se serve riutilizzare i dati svuoto la tabella
        Cmd.CommandText = "DELETE BilanciRigheRettificate WHERE BilancioID=?"
        Cmd.Parameters.Item(0).Value = BilancioID
        Cmd.ExecuteNonQuery()

        ' The copy must follow the DELETE so that repeated runs do not duplicate rows. It reuses
        ' parameter 0, still set to BilancioID, and starts ImportoSD and Percentuale at 0 because
        ' they are recomputed later.
        Cmd.CommandText = "INSERT INTO BilanciRigheRettificate (BilancioID, Conto, Sottoconto, Importo, ImportoSD," & _
            " Percentuale) SELECT BilancioID, Conto, Sottoconto, Importo, 0 AS ImportoSD, 0 AS Percentuale" & _
            " FROM BilanciRighe WHERE BilancioID=?"

        Cmd.ExecuteNonQuery()
#End Region
#Region "Gestione Intercompany"
        ' Runs before the balance adjustments and is independent of them; only the Intercompany
        ' table is changed here.
        If GeneraIntercompany Then
            CmdIntercompany = New AppDb.AppDbCommand(AppEnv.EnvConnLocal.Conn.ProviderType)
            CmdIntercompany.Connection = AppEnv.EnvConnLocal.Conn

            ' Same connection as Cmd, so the parameter is created with that connection's provider
            ' type.
            CmdIntercompany.Parameters.Add(New AppDbDataParameter(Cmd.Connection.ProviderType))
            CmdIntercompany.Parameters.Item(0).ParameterName = "@Parameter1"
            ' Cancello tutti i dati di intercompany precedentemente inseriti dalla procedura dal bilancio corrente.
            CmdIntercompany.CommandText = "DELETE FROM Intercompany WHERE " & _
                "BilancioID = ? AND TipoIntercompany = 1"
            CmdIntercompany.Parameters.Item(0).Value = BilancioID
            CmdIntercompany.ExecuteNonQuery()

            ' Devo copiare tutti i dati del bilancio derivante dall'importazione di intercompany creandone una nuova versione
            CmdIntercompany.CommandText = "INSERT INTO Intercompany " & _
                "(BilancioID, Conto, Sottoconto, TipoConto, AziendaSrcID, AziendaDestID, TipoIntercompany, DiArea, Escludi, Importo, " & _
                "ImportoSD, ImportoRettificheD, ImportoRettificheA, DivisaID, ImportoInValuta, PercCompetenza, DescrRettificaImporto, " & _
                "RettificaImporto, Origine) SELECT " & _
                "BilancioID, Conto, Sottoconto, TipoConto, AziendaSrcID, AziendaDestID, 1 AS TipoIntercompany, DiArea, Escludi, " & _
                "Importo, ImportoSD, ImportoRettificheD, ImportoRettificheA, DivisaID, ImportoInValuta, PercCompetenza, " & _
                "DescrRettificaImporto, RettificaImporto, Origine " & _
                "FROM Intercompany WHERE BilancioID = ? AND TipoIntercompany = 0"
            CmdIntercompany.ExecuteNonQuery()

            ' Queried once per intercompany adjustment, only to learn whether a matching type 1
            ' row already exists.
            Dim Intercompany As New AppDBBaseClass.Intercompany(AppEnv.EnvConnLocal.Conn, "Intercompany")

            ' Recupero le rettifiche di intercompany
            Dim RettificheIntercompany As New DERettificheIntercompany(AppEnv.EnvConnLocal.Conn, "RettificheIntercompany", BilancioID)
            Dim dt As Data.DataRowCollection

            ' GetTable positions on the first row; the loop stops when NoMoreRows becomes True, so
            ' an empty table skips the loop.
            RettificheIntercompany.GetTable()
            Do While Not RettificheIntercompany.NoMoreRows
                ' Identifies a single type 1 row by balance, account, subaccount, the current
                ' company as source and CodAziendaA as destination. Text values go through
                ' TestoSql because they are placed inside quotes.
                Intercompany.WhereString = _
                    "BilancioID = " & BilancioID & _
                    " AND Conto = '" & TestoSql(RettificheIntercompany("Conto")) & _
                    "' AND Sottoconto = '" & TestoSql(RettificheIntercompany("Sottoconto")) & _
                    "' AND AziendaSrcID = " & AppEnv.EnvAziende.AziendaCorrente & _
                    " AND AziendaDestID = " & RettificheIntercompany("CodAziendaA") & _
                    " AND TipoIntercompany = 1"
                ' Only dt.Count is used: a matching row makes the branches below run an UPDATE
                ' that adds to Importo, and no match makes them INSERT a new row with Origine 0,
                ' DiArea and Escludi 'F', ImportoSD 0 and PercCompetenza 1.
                Intercompany.GetTable()
                dt = Intercompany.GetDataTable.Rows
                ' The sign of the amount depends on TipoConto; adjustments with any type other
                ' than O, A, C, P, N or R run no statement and are skipped.
                Select Case RettificheIntercompany("TipoConto")
                    Case "O"
                        ' Multiplication binds first, so the value is Dare minus Avere; for
                        ' example Dare 100 and Avere 30 give 70, used by both the UPDATE and the
                        ' INSERT.
                        CmdIntercompany.Parameters.Item(0).Value = RettificheIntercompany("Dare") + RettificheIntercompany("Avere") * -1
                        If dt.Count > 0 Then
                            CmdIntercompany.CommandText = "UPDATE Intercompany SET Importo = Importo + ?" & _
                            " WHERE BilancioID = " & BilancioID & _
                            " AND Conto = '" & TestoSql(RettificheIntercompany("Conto")) & _
                            "' AND Sottoconto = '" & TestoSql(RettificheIntercompany("Sottoconto")) & _
                            "' AND AziendaSrcID = " & AppEnv.EnvAziende.AziendaCorrente & _
                            " AND AziendaDestID = " & RettificheIntercompany("CodAziendaA") & _
                            " AND TipoIntercompany = 1"
                        Else
                            CmdIntercompany.CommandText = "INSERT INTO Intercompany (BilancioID, Conto, Sottoconto, TipoConto, AziendaSrcID, AziendaDestID," & _
                                " TipoIntercompany, Origine, DiArea, Escludi, Importo, ImportoSD, PercCompetenza, RettificaImporto)" & _
                            " VALUES (" & BilancioID & ",'" & _
                            TestoSql(RettificheIntercompany("Conto")) & "','" & TestoSql(RettificheIntercompany("Sottoconto")) & "','" & _
                            TestoSql(RettificheIntercompany("TipoConto")) & "'," & AppEnv.EnvAziende.AziendaCorrente & "," & _
                            RettificheIntercompany("CodAziendaA") & ",1,0,'F','F',?,0,1,0)"
                        End If
                        CmdIntercompany.ExecuteNonQuery()
                    ' A and C accounts take Dare minus Avere in both branches, so Dare 200 and
                    ' Avere 50 add 150 to an existing Importo or create a row with 150.
                    Case "A", "C"

                        If dt.Count > 0 Then

                            CmdIntercompany.Parameters.Item(0).Value = RettificheIntercompany("Dare") - RettificheIntercompany("Avere")
                            CmdIntercompany.CommandText = "UPDATE Intercompany SET Importo = Importo + ?" & _
                            " WHERE BilancioID = " & BilancioID & _
                            " AND Conto = '" & TestoSql(RettificheIntercompany("Conto")) & _
                            "' AND Sottoconto = '" & TestoSql(RettificheIntercompany("Sottoconto")) & _
                            "' AND AziendaSrcID = " & AppEnv.EnvAziende.AziendaCorrente & _
                            " AND AziendaDestID = " & RettificheIntercompany("CodAziendaA") & _
                            " AND TipoIntercompany = 1"

                        Else
                            CmdIntercompany.Parameters.Item(0).Value = RettificheIntercompany("Dare") - RettificheIntercompany("Avere")
                            CmdIntercompany.CommandText = "INSERT INTO Intercompany (BilancioID, Conto, Sottoconto, TipoConto, AziendaSrcID, AziendaDestID," & _
                            " TipoIntercompany, Origine, DiArea, Escludi, Importo, ImportoSD, PercCompetenza, RettificaImporto)" & _
                            " VALUES (" & BilancioID & ",'" & _
                            TestoSql(RettificheIntercompany("Conto")) & "','" & TestoSql(RettificheIntercompany("Sottoconto")) & "','" & _
                            TestoSql(RettificheIntercompany("TipoConto")) & "'," & AppEnv.EnvAziende.AziendaCorrente & "," & _
                            RettificheIntercompany("CodAziendaA") & ",1,0,'F','F',?,0,1,0)"
                        End If
                        CmdIntercompany.ExecuteNonQuery()

                    ' Both branches give the same balance, Avere minus Dare. The UPDATE subtracts
                    ' Dare minus Avere, while the INSERT stores Avere minus Dare directly; with
                    ' Dare 20 and Avere 50 the existing Importo grows by 30, or a new row gets 30.
                    Case "P", "N", "R"
                        ' In questo caso devo ragionare in ottica bilancio su oppure in ottica bilancio giù
                        If dt.Count > 0 Then
                            CmdIntercompany.Parameters.Item(0).Value = RettificheIntercompany("Dare") - RettificheIntercompany("Avere")
                            CmdIntercompany.CommandText = "UPDATE Intercompany SET Importo = Importo - ?" & _
                            " WHERE BilancioID = " & BilancioID & _
                            " AND Conto = '" & TestoSql(RettificheIntercompany("Conto")) & _
                            "' AND Sottoconto = '" & TestoSql(RettificheIntercompany("Sottoconto")) & _
                            "' AND AziendaSrcID = " & AppEnv.EnvAziende.AziendaCorrente & _
                            " AND AziendaDestID = " & RettificheIntercompany("CodAziendaA") & _
                            " AND TipoIntercompany = 1"
                        Else
                            CmdIntercompany.Parameters.Item(0).Value = RettificheIntercompany("Avere") - RettificheIntercompany("Dare")
                            CmdIntercompany.CommandText = "INSERT INTO Intercompany (BilancioID, Conto, Sottoconto, TipoConto, AziendaSrcID, AziendaDestID," & _
                                " TipoIntercompany, Origine, DiArea, Escludi, Importo, ImportoSD, PercCompetenza, RettificaImporto)" & _
                                " VALUES (" & BilancioID & ",'" & _
                                TestoSql(RettificheIntercompany("Conto")) & "','" & TestoSql(RettificheIntercompany("Sottoconto")) & "','" & _
                                TestoSql(RettificheIntercompany("TipoConto")) & "'," & AppEnv.EnvAziende.AziendaCorrente & "," & _
                                RettificheIntercompany("CodAziendaA") & ",1,0,'F','F',?,0,1,0)"
                        End If
                        CmdIntercompany.ExecuteNonQuery()

                End Select
                ' Advances the adjustment cursor; without it the loop would repeat the same row
                ' forever.
                RettificheIntercompany.GetNextRow()
            Loop


            ' Quadratura receives the same currency and rounding configuration as this class.
            ' GeneraIntercompanySD is called with 1, the TipoIntercompany value of the rows
            ' rebuilt above.
            Dim MyQuadratura As New Quadratura
            MyQuadratura.AppEnv = AppEnv
            MyQuadratura.PeriodoID = PeriodoID
            MyQuadratura.BilancioID = BilancioID
            MyQuadratura.RigheConti = RigheConti
            MyQuadratura.RigheSottoConti = RigheSottoConti
            MyQuadratura.ParametriRigheBilancio = ParametriRigheBilancio
            MyQuadratura.CodPrimaDivisa = CodPrimaDivisa
            MyQuadratura.TipoArrotondamentoPD = TipoArrotondamentoPD
            MyQuadratura.CifreDecimaliCPD = CifreDecimaliCPD
            MyQuadratura.CifreDecimaliSCPD = CifreDecimaliSCPD
            MyQuadratura.CodSecondaDivisa = CodSecondaDivisa
            MyQuadratura.TipoArrotondamentoSD = TipoArrotondamentoSD
            MyQuadratura.CifreDecimaliCSD = CifreDecimaliCSD
            MyQuadratura.CifreDecimaliSCSD = CifreDecimaliSCSD

            MyQuadratura.GeneraIntercompanySD(1)

        End If
#End Region
        ' A second parameter holding BilancioID is needed because the next statement has two
        ' placeholders, one in the SET subquery and one in the EXISTS clause.
        Cmd.Parameters.Add(New AppDbDataParameter(Cmd.Connection.ProviderType))
        Cmd.Parameters.Item(1).ParameterName = "@Parameter2"

        ' Metto nella colonna importo le rettifiche dei conti d'ordine
        Cmd.CommandText = "UPDATE BilanciRigheRettificate" & _
            " SET Importo = Importo + (SELECT SUM(Dare) FROM RettificheRighe" & _
            " INNER JOIN RettificheTeste ON RettificheRighe.BilancioID = RettificheTeste.BilancioID" & _
            " AND RettificheRighe.Numero = RettificheTeste.Numero" & _
            " WHERE BilanciRigheRettificate.Conto = RettificheRighe.Conto" & _
            " AND BilanciRigheRettificate.Sottoconto = RettificheRighe.Sottoconto" & _
            " AND RettificheRighe.TipoConto = 'O'" & _
            " AND RettificheRighe.BilancioID = ?" & _
            " AND RettificheTeste.Abilita = 'T'" & _
            " AND (RettificheTeste.Tipo <> 100 AND RettificheTeste.Tipo <> 101))" & _
            " WHERE EXISTS (SELECT * FROM RettificheRighe" & _
            " INNER JOIN RettificheTeste ON RettificheRighe.BilancioID = RettificheTeste.BilancioID" & _
            " AND RettificheRighe.Numero = RettificheTeste.Numero" & _
            " WHERE BilanciRigheRettificate.BilancioID = RettificheRighe.BilancioID" & _
            " AND BilanciRigheRettificate.Conto = RettificheRighe.Conto" & _
            " AND BilanciRigheRettificate.Sottoconto = RettificheRighe.Sottoconto" & _
            " AND RettificheRighe.TipoConto = 'O'" & _
            " AND RettificheTeste.abilita = 'T'" & _
            " AND RettificheTeste.BilancioID = ?" & _
            " AND (RettificheTeste.Tipo <> 100 AND RettificheTeste.Tipo <> 101))"
        ' Adds the Dare total of enabled (Abilita 'T') O-type adjustment rows, leaving out headers
        ' with Tipo 100 or 101; Avere is not used for these accounts. WHERE EXISTS limits the
        ' update to rows with at least one match, so a NULL SUM never reaches Importo. Example:
        ' 100 plus Dare 40 and 10 gives 150.
        Cmd.Parameters.Item(1).Value = BilancioID
        Cmd.ExecuteNonQuery()

        ' A third parameter, also BilancioID, covers the three placeholders of the A/C and P/N/R
        ' statements.
        Cmd.Parameters.Add(New AppDbDataParameter(Cmd.Connection.ProviderType))
        Cmd.Parameters.Item(2).ParameterName = "@Parameter3"

        ' Metto nella colonna importo le rettiche nel bilancio e nel bilancio CE
        Cmd.CommandText = "UPDATE BilanciRigheRettificate" & _
            " SET Importo = Importo + (SELECT SUM(Dare) FROM RettificheRighe" & _
            " INNER JOIN RettificheTeste ON RettificheRighe.BilancioID = RettificheTeste.BilancioID" & _
            " AND RettificheRighe.Numero = RettificheTeste.Numero" & _
            " WHERE BilanciRigheRettificate.Conto = RettificheRighe.Conto" & _
            " AND BilanciRigheRettificate.Sottoconto = RettificheRighe.Sottoconto" & _
            " AND (RettificheRighe.TipoConto = 'A' OR RettificheRighe.TipoConto = 'C')" & _
            " AND RettificheRighe.BilancioID = ?" & _
            " AND (RettificheTeste.Abilita = 'T')" & _
            " AND (RettificheTeste.Tipo <> 100 AND RettificheTeste.Tipo <> 101)) - (SELECT SUM(Avere) FROM RettificheRighe" & _
            " INNER JOIN RettificheTeste ON RettificheRighe.BilancioID = RettificheTeste.BilancioID" & _
            " AND RettificheRighe.Numero = RettificheTeste.Numero" & _
            " WHERE BilanciRigheRettificate.Conto = RettificheRighe.Conto" & _
            " AND BilanciRigheRettificate.Sottoconto = RettificheRighe.Sottoconto" & _
            " AND (RettificheRighe.TipoConto = 'A' OR RettificheRighe.TipoConto = 'C')" & _
            " AND RettificheRighe.BilancioID = ?" & _
            " AND (RettificheTeste.Abilita = 'T')" & _
            " AND (RettificheTeste.Tipo <> 100 AND RettificheTeste.Tipo <> 101))" & _
            " WHERE EXISTS (SELECT * FROM RettificheRighe" & _
            " INNER JOIN RettificheTeste ON RettificheRighe.BilancioID = RettificheTeste.BilancioID" & _
            " AND RettificheRighe.Numero = RettificheTeste.Numero" & _
            " WHERE BilanciRigheRettificate.BilancioID = RettificheRighe.BilancioID" & _
            " AND BilanciRigheRettificate.Conto = RettificheRighe.Conto" & _
            " AND BilanciRigheRettificate.Sottoconto = RettificheRighe.Sottoconto" & _
            " AND (RettificheRighe.TipoConto = 'A' OR RettificheRighe.TipoConto = 'C')" & _
            " AND RettificheTeste.Abilita = 'T'" & _
            " AND RettificheTeste.BilancioID = ?" & _
            " AND (RettificheTeste.Tipo <> 100 AND RettificheTeste.Tipo <> 101))"
        ' For A and C accounts the new Importo is Importo plus SUM(Dare) minus SUM(Avere) over the
        ' same enabled adjustment rows, so 1000 with Dare 200 and Avere 50 becomes 1150. The
        ' EXISTS filter again restricts the update to matched rows.
        Cmd.Parameters.Item(2).Value = BilancioID
        Cmd.ExecuteNonQuery()

        ' Metto nella colonna importo le rettiche dei conti P, N e R
        Cmd.CommandText = "UPDATE BilanciRigheRettificate" & _
            " SET Importo = Importo - (SELECT SUM(Dare) FROM RettificheRighe" & _
            " INNER JOIN RettificheTeste ON RettificheRighe.BilancioID = RettificheTeste.BilancioID" & _
            " AND RettificheRighe.Numero = RettificheTeste.Numero" & _
            " WHERE BilanciRigheRettificate.Conto = RettificheRighe.Conto" & _
            " AND BilanciRigheRettificate.Sottoconto = RettificheRighe.Sottoconto" & _
            " AND (RettificheRighe.TipoConto = 'P'" & _
            " OR RettificheRighe.TipoConto = 'N'" & _
            " OR RettificheRighe.TipoConto = 'R')" & _
            " AND RettificheRighe.BilancioID = ?" & _
            " AND RettificheTeste.Abilita = 'T'" & _
            " AND (RettificheTeste.Tipo <> 100 AND RettificheTeste.Tipo <> 101))" & _
            " + (SELECT SUM(Avere) FROM RettificheRighe" & _
            " INNER JOIN RettificheTeste ON RettificheRighe.BilancioID = RettificheTeste.BilancioID" & _
            " AND RettificheRighe.Numero = RettificheTeste.Numero" & _
            " WHERE BilanciRigheRettificate.Conto = RettificheRighe.Conto" & _
            " AND BilanciRigheRettificate.Sottoconto = RettificheRighe.Sottoconto" & _
            " AND RettificheRighe.BilancioID = ?" & _
            " AND RettificheTeste.Abilita = 'T'" & _
            " AND (RettificheRighe.TipoConto = 'P'" & _
            " OR RettificheRighe.TipoConto = 'N'" & _
            " OR RettificheRighe.TipoConto = 'R')" & _
            " AND (RettificheTeste.Tipo <> 100 AND RettificheTeste.Tipo <> 101))" & _
            " WHERE EXISTS (SELECT * FROM RettificheRighe" & _
            " INNER JOIN RettificheTeste ON RettificheRighe.BilancioID = RettificheTeste.BilancioID" & _
            " AND RettificheRighe.Numero = RettificheTeste.Numero" & _
            " WHERE BilanciRigheRettificate.BilancioID = RettificheRighe.BilancioID" & _
            " AND BilanciRigheRettificate.Conto = RettificheRighe.Conto" & _
            " AND BilanciRigheRettificate.Sottoconto = RettificheRighe.Sottoconto" & _
            " AND (RettificheRighe.TipoConto = 'P'" & _
            " OR RettificheRighe.TipoConto = 'N'" & _
            " OR RettificheRighe.TipoConto = 'R')" & _
            " AND RettificheTeste.abilita = 'T'" & _
            " AND RettificheTeste.BilancioID = ?" & _
            " AND (RettificheTeste.Tipo <> 100 AND RettificheTeste.Tipo <> 101))"
        ' P, N and R accounts use the opposite sign, Importo minus SUM(Dare) plus SUM(Avere), so
        ' 500 with Dare 20 and Avere 70 becomes 550. The three placeholders reuse the three
        ' BilancioID parameters added above.
        Cmd.ExecuteNonQuery()


        ' Subaccount-level rows are loaded only after all the SQL adjustments, so the in-memory
        ' values already contain them. AddColumns is called after GetTable so it acts on the
        ' loaded table.
        RigheSottoConti = New DEBilanciRigheRettificate(AppEnv.EnvConnLocal.Conn, "SottoConti", BilancioID, CodiceTraduzione, DEBilanciRigheRettificate.TipoDettaglio.SottoConto)

        RigheSottoConti.GetTable()
        RigheSottoConti.AddColumns()

        ' Account-level rows of the same balance. Their "000" Sottoconto key is used below to
        ' reach each account total.
        RigheConti = New DEBilanciRigheRettificate(AppEnv.EnvConnLocal.Conn, "Conti", BilancioID, CodiceTraduzione, DEBilanciRigheRettificate.TipoDettaglio.Conto)
        RigheConti.GetTable()
        RigheConti.AddColumns()

        ' Only Conto-type formulas are loaded; each targets a Conto/Sottoconto pair that is looked
        ' up in RigheConti.
        FormuleBilancio = New BilanciFormule(AppEnv.EnvConnLocal.Conn, "BilanciFormule", BilancioID, BilanciFormule.TipoFormula.Conto)
        FormuleBilancio.GetTable()

        ParametriRigheBilancio = New ParametriRigheBilancio(AppEnv.EnvConnLocal.Conn, "BilanciRighe_Paramatro", BilancioID)

        ' The Utile_PN and Perdita_PN subaccounts are cleared before any rounding or formula pass,
        ' so an earlier result does not feed the totals. They are filled again from the recomputed
        ' CE result further down.
        ParametriChiusura(0) = ParametriRigheBilancio(ParametriRigheBilancio.IndiceParametro.Utile_PN, 0)
        ParametriChiusura(1) = ParametriRigheBilancio(ParametriRigheBilancio.IndiceParametro.Utile_PN, 1)
        RigheSottoConti.SeekRow(ParametriChiusura)
        If Not RigheSottoConti.GetCurrentRow Is Nothing Then
            RigheSottoConti.Item("Importo") = 0
        End If
        ParametriChiusura(0) = ParametriRigheBilancio(ParametriRigheBilancio.IndiceParametro.Perdita_PN, 0)
        ParametriChiusura(1) = ParametriRigheBilancio(ParametriRigheBilancio.IndiceParametro.Perdita_PN, 1)
        RigheSottoConti.SeekRow(ParametriChiusura)
        If Not RigheSottoConti.GetCurrentRow Is Nothing Then
            RigheSottoConti.Item("Importo") = 0
        End If

        ' Ambito 0 rounds the balance with ArrotondaBilanci and applies the manual variations; any
        ' other value delegates the first-currency build to BilancioConsolidato.
        If Ambito = 0 Then
            ' ArrotondaBilanci shares the row tables, formulas and parameters with this method.
            ' AnalizzatoreBilanci is handed over as TotaliBilancio after its CodiceBilancio is
            ' set, and the same analyzer object evaluates the formulas later.
            ArrotondaBilanci = New ArrotondaBilanci
            ArrotondaBilanci.AppEnv = AppEnv
            ArrotondaBilanci.RigheConti = RigheConti
            ArrotondaBilanci.RigheSottoConti = RigheSottoConti
            ArrotondaBilanci.BilanciFormule = FormuleBilancio

            ArrotondaBilanci.ParametriRigheBilancio = ParametriRigheBilancio
            AnalizzatoreBilanci.CodiceBilancio = BilancioID

            ArrotondaBilanci.TotaliBilancio = AnalizzatoreBilanci

            ArrotondaBilanci.ParametriRigheBilancio_UtilePerditaCE = ParametriRigheBilancio_UtilePerditaCE
            ArrotondaBilanci.OffsetIndiceParametro = OffsetIndiceParametro

            ' Devo inserire le variazioni di bilancio e dopo riarrotondare il bilancio per rispecchiare l'utile d'esercizio
            ' Infatti l'utile d'esercizio va ricalcolato in quanto variato dalle variazioni di bilancio.
            ArrotondaBilanci.ArrotondaBilancio(TipoArrotondamentoPD, CifreDecimaliCPD, CifreDecimaliSCPD)

            ' Inserisco le varizioni di bilancio

            Dim RigheVariazioni As DEVariazioneConti

            ' Variations are loaded after rounding. Their RettificaImporto overwrites the rounded
            ' Importo of the matching account rows, and the formulas are then recomputed around
            ' them.
            RigheVariazioni = New DEVariazioneConti(AppEnv.EnvConnLocal.Conn, "VariazioniConti", BilancioID, CodiceTraduzione, "")
            RigheVariazioni.GetTable()
            ' With no variations, both the overwrite and this formula pass are skipped; the
            ' general formula pass below still runs.
            If RigheVariazioni.GetDataTable.Rows.Count > 0 Then

                RigheVariazioni.MoveToFirst()

                Do While Not RigheVariazioni.NoMoreRows

                    ParametriChiusura(0) = RigheVariazioni("Conto")
                    ParametriChiusura(1) = RigheVariazioni("Sottoconto")

                    ' A variation whose Conto/Sottoconto has no row in RigheConti is silently
                    ' ignored.
                    RigheConti.SeekRow(ParametriChiusura)

                    If Not RigheConti.GetCurrentRow Is Nothing Then
                        RigheConti.Item("Importo") = RigheVariazioni("RettificaImporto")
                    End If

                    RigheVariazioni.GetNextRow()

                Loop


                ' UsaValoriContoManuali is never reset afterwards, so it stays set for every later
                ' Analizza call in this method, including the second-currency passes.
                AnalizzatoreBilanci.FieldName = "Importo"
                AnalizzatoreBilanci.UsaValoriContoManuali = True
                AnalizzatoreBilanci.TipoImporto = Analizzatore.TipiImporto.PRIMA_DIVISA
                FormuleBilancio.MoveToFirst()
                Do While Not FormuleBilancio.NoMoreRows
                    ParametriChiusura(0) = FormuleBilancio("Conto")
                    ParametriChiusura(1) = FormuleBilancio("Sottoconto")
                    Dim Formula As String
                    Formula = FormuleBilancio("Formula")

                    AnalizzatoreBilanci.Analizza(Formula)


                    ' Errors from Analizza become 0 through SetRisultato before being written into
                    ' the row.
                    Dim RisultatoFormula As Decimal = SetRisultato(AnalizzatoreBilanci.Risultato, AnalizzatoreBilanci.Errore)

                    RigheConti.SeekRow(ParametriChiusura)
                    If Not RigheConti.GetCurrentRow Is Nothing Then
                        ' A row whose RettificaImporto is non-null and nonzero keeps its manual
                        ' value, so the formula pass does not undo a variation. Decimals come from
                        ' the row's Decimali when it is present and not negative, otherwise from
                        ' CifreDecimaliCPD; Decimali -1 falls back.
                        If Not (Not RigheConti.Item("RettificaImporto") Is DBNull.Value AndAlso RigheConti.Item("RettificaImporto") <> 0) Then
                            RigheConti.Item("Importo") = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, RisultatoFormula, IIf(RigheConti.Item("Decimali") Is DBNull.Value OrElse RigheConti.Item("Decimali") < 0, CifreDecimaliCPD, RigheConti.Item("Decimali")))
                        End If
                    End If
                    FormuleBilancio.GetNextRow()
                Loop
            End If


        Else


            ' Costruzione tabella delle conversioni per il bilancio consolidato
            ' Effettuata in sql dalla classe BilancioConsolidato

            Dim BilancioCons As New BilancioConsolidato()
            ' BilancioConsolidato works on the same row tables, formulas and analyzer, so its
            ' results are visible to the steps below. AzzeraImporti False keeps the adjusted
            ' amounts already loaded.
            BilancioCons.AppEnv = AppEnv
            BilancioCons.BilancioID = BilancioID
            BilancioCons.CodiceTraduzione = CodiceTraduzione
            BilancioCons.TipoArrotondamento = TipoArrotondamentoPD
            BilancioCons.CifreDecimaliC = CifreDecimaliCPD
            BilancioCons.CifreDecimaliSC = CifreDecimaliSCPD
            BilancioCons.AzzeraImporti = False
            BilancioCons.RigheConti = RigheConti
            BilancioCons.RigheSottoConti = RigheSottoConti
            BilancioCons.BilanciFormule = FormuleBilancio
            BilancioCons.ParametriRigheBilancio = ParametriRigheBilancio
            BilancioCons.TotaliBilancio = AnalizzatoreBilanci
            BilancioCons.GeneraPD()

        End If

        ' The CE result is read from the account total row, the Conto of the configured parameter
        ' with Sottoconto "000".
        ParametriChiusura(0) = ParametriRigheBilancio(ParametriRigheBilancio_UtilePerditaCE, 0)
        ParametriChiusura(1) = "000"

        RigheConti.SeekRow(ParametriChiusura)
        If Not RigheConti.GetCurrentRow Is Nothing Then
            ' A negative result goes to the loss value and zero or more goes to profit; for
            ' example -300 sets the loss to -300 and leaves profit at 0.
            If RigheConti.Item("Importo") < 0 Then
                ' Se risulta una perdita memorizzo l'importo separatamente
                AziendaConsolidante_Perdita = RigheConti.Item("Importo")
            Else
                AziendaConsolidante_Utile = RigheConti.Item("Importo")
            End If
        End If

        ' The profit subaccount receives the CE result and a signed AppImporto, so the account
        ' total below picks up the new value.
        ParametriChiusura(0) = ParametriRigheBilancio(ParametriRigheBilancio.IndiceParametro.Utile_PN, 0)
        ParametriChiusura(1) = ParametriRigheBilancio(ParametriRigheBilancio.IndiceParametro.Utile_PN, 1)
        RigheSottoConti.SeekRow(ParametriChiusura)
        If Not RigheSottoConti.GetCurrentRow Is Nothing Then
            RigheSottoConti.Item("Importo") = AziendaConsolidante_Utile
            RigheSottoConti.Item("AppImporto") = RigheSottoConti.Item("Importo") * ConsideraSomma(RigheSottoConti.Item("Somma"))
        End If

        ' Element 0 still holds the Utile_PN Conto, so swapping the subaccount to "000" reaches
        ' that account's total row. The total is rebuilt as SUM(AppImporto) over its subaccounts,
        ' and an empty sum (DBNull) becomes 0.
        ParametriChiusura(1) = "000"
        RigheConti.SeekRow(ParametriChiusura)
        If Not RigheConti.GetCurrentRow Is Nothing Then
            RigheConti.Item("Importo") = RigheSottoConti.Compute("SUM(AppImporto)", _
                "Conto = '" & RigheConti.Item("Conto") & "'")

            If RigheConti.Item("Importo") Is DBNull.Value Then RigheConti.Item("Importo") = 0
        End If

        ' Same steps for the loss subaccount; with a profit it gets 0, with a loss it gets the
        ' negative amount.
        ParametriChiusura(0) = ParametriRigheBilancio(ParametriRigheBilancio.IndiceParametro.Perdita_PN, 0)
        ParametriChiusura(1) = ParametriRigheBilancio(ParametriRigheBilancio.IndiceParametro.Perdita_PN, 1)
        RigheSottoConti.SeekRow(ParametriChiusura)
        If Not RigheSottoConti.GetCurrentRow Is Nothing Then
            RigheSottoConti.Item("Importo") = AziendaConsolidante_Perdita
            RigheSottoConti.Item("AppImporto") = (RigheSottoConti.Item("Importo")) * ConsideraSomma(RigheSottoConti.Item("Somma"))
        End If
        ParametriChiusura(1) = "000"
        RigheConti.SeekRow(ParametriChiusura)
        If Not RigheConti.GetCurrentRow Is Nothing Then
            RigheConti.Item("Importo") = RigheSottoConti.Compute("SUM(AppImporto)", _
                "Conto = '" & RigheConti.Item("Conto") & "'")
            If RigheConti.Item("Importo") Is DBNull.Value Then RigheConti.Item("Importo") = 0
        End If


        ' Inserisco le formule

        AnalizzatoreBilanci.TipoImporto = Analizzatore.TipiImporto.PRIMA_DIVISA
        ' Every formula row is recomputed in the first currency after the closing rows are in
        ' place. Unlike the Ambito 0 pass above, manual variations are not protected here.
        AnalizzatoreBilanci.FieldName = "Importo"

        FormuleBilancio.MoveToFirst()
        Do While Not FormuleBilancio.NoMoreRows
            ParametriChiusura(0) = FormuleBilancio("Conto")
            ParametriChiusura(1) = FormuleBilancio("Sottoconto")
            Dim Formula As String = FormuleBilancio("Formula")

            AnalizzatoreBilanci.Analizza(Formula)


            Dim RisultatoFormula As Decimal = SetRisultato(AnalizzatoreBilanci.Risultato, AnalizzatoreBilanci.Errore)


            RigheConti.SeekRow(ParametriChiusura)
            If Not RigheConti.GetCurrentRow Is Nothing Then
                ' Rounding uses Decimali when present and not negative, otherwise
                ' CifreDecimaliCPD, as in the earlier pass.
                RigheConti.Item("Importo") = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, RisultatoFormula, IIf(RigheConti.Item("Decimali") Is DBNull.Value OrElse RigheConti.Item("Decimali") < 0, CifreDecimaliCPD, RigheConti.Item("Decimali")))
            End If

            FormuleBilancio.GetNextRow()
        Loop

        ' Adesso che ho gestito le variazione di bilancio posso gestire le valute

        ' Gestione Valute

        CambioUsato = 1D
        ' Neutral defaults: rate 1 with operator "*" leaves amounts unchanged, and they remain in
        ' force when no valid rate is found.
        CambioAP = 1D
        Cambio_N = 1D
        Cambio_E = 1D
        Cambio_O = 1D
        Operatore = "*"

        TotaleCostiSD = 0D
        TotaleRicaviSD = 0D

        ' With equal currencies the period rates are not read, so the defaults of 1 apply unless
        ' the early exit below is taken.
        If CodPrimaDivisa = CodSecondaDivisa Then


            ' Se le due divise sono uguali inserisco gli importi nella colonna dell'importo in seconda divisa
            ' Solamente nel caso in cui i criteri di arrotondamento usati siano gli stessi inserisco gli importi
            ' nella seconda divisa.

            If TipoArrotondamentoPD = TipoArrotondamentoSD And CifreDecimaliCPD = CifreDecimaliCSD And CifreDecimaliSCPD = CifreDecimaliSCSD Then

                RigheSottoConti.UpdateFieldsList("Importo")
                RigheConti.UpdateFieldsList("Importo")

                Cmd = New AppDb.AppDbCommand(AppEnv.EnvConnLocal.Conn.ProviderType)
                Cmd.Connection = AppEnv.EnvConnLocal.Conn
                ' BilancioID is an Integer, so concatenating it into the text carries no quotes.
                Cmd.CommandText = "UPDATE BilanciRigheRettificate SET ImportoSD = Importo WHERE BilancioID = " & BilancioID.ToString
                Cmd.ExecuteNonQuery()
                Exit Sub
            End If
        Else

            ' Gestione delle valute

            Cambio = New AppDBBaseClass.Cambi(AppEnv.EnvConnGlobal.Conn, "Cambi", PeriodoID, CodPrimaDivisa, CodSecondaDivisa)
            Cambio.GetTable()

            If Cambio.NoMoreRows Then
                ' Non esiste alcun cambio valido in questo periodo in esame
            Else
                ' A zero rate is replaced by 1, so division with "/" never divides by zero and "*"
                ' never wipes amounts out.
                CambioAP = IIf(Cambio("CambioAP") = 0, 1, Cambio("CambioAP"))
                Cambio_N = IIf(Cambio("CambioN") = 0, 1, Cambio("CambioN"))
                Cambio_E = IIf(Cambio("CambioE") = 0, 1, Cambio("CambioE"))
                Cambio_O = IIf(Cambio("CambioO") = 0, 1, Cambio("CambioO"))

                ' A null Operatore means multiplication; any value other than "/" multiplies as
                ' well.
                Operatore = IIf(Cambio("Operatore") Is DBNull.Value, "*", Cambio("Operatore"))
            End If

        End If

        ' Leggo il codice della tabella storica
        CambioStoricoTeste = New CambioStoricoTeste(AppEnv.EnvConnGlobal.Conn, "CambioStoricoTeste")
        ' Identifies the historical rate table for the current company, structure and currency
        ' pair; its rows are filtered by this code.
        CodTemp = CambioStoricoTeste.GetCodice(AppEnv.EnvAziende.AziendaCorrente, StrutturaBilancioID, CodPrimaDivisa, CodSecondaDivisa)

        ' Costruisco DataChiave
        DataChiave_Temp = AppEnv.EnvPeriodi.Esercizio.ToString & AppEnv.EnvPeriodi.Mese.ToString.PadLeft(2, "0"c)

        ' DataChiave_Temp, built just above as the year followed by a two-digit month (month 3
        ' becomes "03"), is compared as text with DataFine when picking historical rates.
        CambioStoricoRighe = New DECambioStoricoRighe(AppEnv.EnvConnGlobal.Conn, "CambioStoricoRighe")

        CambioStoricoRighe.WhereString = "CSR.Codice = ?"
        CambioStoricoRighe.Param(0) = CodTemp
        CambioStoricoRighe.GetTable()

        ' Every subaccount row is visited once; rows whose Importo and ImportoSD are both zero are
        ' skipped entirely, so their AppImporto is left as it was.
        RigheSottoConti.MoveToFirst()
        Do While Not RigheSottoConti.NoMoreRows

            ' Se esiste qualsiasi valore nell'importo e nella divisa secondaria allora eseguo i calcoli
            If RigheSottoConti.Item("Importo") <> 0 Or RigheSottoConti.Item("ImportoSD") <> 0 Then

                If RigheSottoConti.Item("Importo") = 0 Then
                    ' Se è nullo la divisa secondaria deve
                    ' assumere valore zero
                    RigheSottoConti.Item("ImportoSD") = 0

                Else
                    ' A zero Cambio on the row means the period rate chosen by TipoConto; any
                    ' other value is used directly as the row's own rate. For a TipoConto outside
                    ' A, P, N, C, R and O, CambioUsato keeps the value of the previous row that
                    ' set it, or 1 if none did.
                    If RigheSottoConti.Item("Cambio") = 0 Then
                        ' Trasformazione degli importi in seconda divisa utilizzando il cambio
                        ' del periodo in base al tipo di conto

                        ' Cerco il cambio corretto da utilizzare per convertire l'importo in divisa secondaria.
                        Select Case RigheSottoConti.Item("TipoConto")
                            Case "A", "P"

                                ' Cambio Acquisti
                                CambioUsato = CambioAP
                            Case "N"
                                ' Cambio perdite
                                CambioUsato = Cambio_N

                            Case "C", "R"
                                ' Cambio vendite
                                CambioUsato = Cambio_E

                            Case "O"
                                ' Cambio Ordine
                                CambioUsato = Cambio_O

                        End Select

                        ' Example: Importo 1000 and rate 2 give 500 with "/" and 2000 with "*".
                        ' The result is rounded to DecimaliSD when present and not negative,
                        ' otherwise to CifreDecimaliSCSD.
                        If Operatore = "/" Then
                            ' Esegue l'operazione e l'arrotondamento dell'importo 
                            RigheSottoConti.Item("ImportoSD") = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, RigheSottoConti.Item("Importo") / CambioUsato, _
                                IIf(RigheSottoConti.Item("DecimaliSD") Is DBNull.Value OrElse RigheSottoConti.Item("DecimaliSD") < 0, CifreDecimaliSCSD, RigheSottoConti.Item("DecimaliSD")))
                        Else
                            ' Esegue l'operazione e l'arrotondamento dell'importo 
                            RigheSottoConti.Item("ImportoSD") = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, RigheSottoConti.Item("Importo") * CambioUsato, _
                                IIf(RigheSottoConti.Item("DecimaliSD") Is DBNull.Value OrElse RigheSottoConti.Item("DecimaliSD") < 0, CifreDecimaliSCSD, RigheSottoConti.Item("DecimaliSD")))

                        End If

                    Else
                        ' Trasformazione degli importi in seconda divisa utilizzando il cambio
                        ' memorizzato nella riga di bilancio campo Cambio
                        If Operatore = "/" Then
                            ' Esegue l'operazione e l'arrotondamento dell'importo 
                            RigheSottoConti.Item("ImportoSD") = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, RigheSottoConti.Item("Importo") / RigheSottoConti.Item("Cambio"), _
                                IIf(RigheSottoConti.Item("DecimaliSD") Is DBNull.Value OrElse RigheSottoConti.Item("DecimaliSD") < 0, CifreDecimaliSCSD, RigheSottoConti.Item("DecimaliSD")))
                        Else
                            ' Same rule with the row's own Cambio, so a row rate of 4 turns 1000
                            ' into 4000 under "*".
                            RigheSottoConti.Item("ImportoSD") = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, RigheSottoConti.Item("Importo") * RigheSottoConti.Item("Cambio"), _
                                IIf(RigheSottoConti.Item("DecimaliSD") Is DBNull.Value OrElse RigheSottoConti.Item("DecimaliSD") < 0, CifreDecimaliSCSD, RigheSottoConti.Item("DecimaliSD")))

                        End If
                    End If

                    ' Inserimento di cambi storici definiti in CambioStoricoTeste.

                    SottoContiCambio = CambioStoricoRighe.GetDataTable.Select("Conto = '" & _
                        RigheSottoConti.Item("Conto").ToString + "' and Sottoconto = '" + _
                        RigheSottoConti.Item("Sottoconto").ToString + "' AND DataFine <= '" + _
                        DataChiave_Temp + "'", "DataFine desc")
                    ' Rows for the same Conto/Sottoconto whose DataFine is not after the key are
                    ' sorted newest first. When any exist, the rounded ImportoSD of the first one
                    ' replaces the converted amount.
                    If SottoContiCambio.Length > 0 Then
                        ' gestito caso nel quale il conto è presente piu' volte nella tabella dei cambi storici
                        ' il cambio da applicare è il primo della lista ordinata per data decrescente.
                        t = RigheSottoConti.Item("ImportoSD")
                        RigheSottoConti.Item("ImportoSD") = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, SottoContiCambio(0).Item("ImportoSD"), _
                            IIf(RigheSottoConti.Item("DecimaliSD") Is DBNull.Value OrElse RigheSottoConti.Item("DecimaliSD") < 0, CifreDecimaliSCSD, RigheSottoConti.Item("DecimaliSD")))
                        ' t becomes the converted amount minus the historical one; for example
                        ' 1000 replaced by 950 gives t = 50, added to costs for A rows or to
                        ' TotaleRicaviSD for P and N rows.
                        t = t - RigheSottoConti.Item("ImportoSD")
                        If RigheSottoConti.Item("TipoConto") = "A" Then
                            TotaleCostiSD += t
                        End If
                        If (RigheSottoConti.Item("TipoConto") = "P" Or RigheSottoConti.Item("TipoConto") = "N") Then
                            TotaleRicaviSD = TotaleRicaviSD + t
                        End If
                    End If
                    ' AppImporto is refreshed from the final ImportoSD so that account totals use
                    ' second-currency values from here on.
                    RigheSottoConti.Item("AppImporto") = RigheSottoConti.Item("ImportoSD") * ConsideraSomma(RigheSottoConti.Item("Somma"))

                End If

                ' Runs for every non-zero row, whether or not it was converted: with Ambito 0,
                ' rows with Parametro 17 to 20 are cleared, otherwise rows with Parametro 26 to
                ' 29.
                If Ambito = 0 Then
                    If RigheSottoConti.Item("Parametro") > 16 And RigheSottoConti.Item("Parametro") < 21 Then
                        RigheSottoConti.Item("AppImporto") = 0
                        RigheSottoConti.Item("ImportoSD") = 0
                    End If
                Else
                    If RigheSottoConti.Item("Parametro") > 25 And RigheSottoConti.Item("Parametro") < 30 Then
                        RigheSottoConti.Item("AppImporto") = 0
                        RigheSottoConti.Item("ImportoSD") = 0
                    End If
                End If

            End If

            RigheSottoConti.GetNextRow()
        Loop

        ' Inserisco i valori calcolati dagli arrotondamenti dai costi e ricavi relativi alle valute non quotate.
        ' Nota: Questi valori non debbono essere arrotondati in quanto la loro somma potrebbe risultare sbilanciata
        ' rispetto al totale del sottoconto nella struttura.

        MatriceParametriRighe = ParametriRigheBilancio.GetParametri

        ' Matrix row 32 receives the net historical-rate difference. An A row gets costs minus
        ' revenues, so 50 and 20 give 30; a P or N row gets revenues minus costs, -30. Other types
        ' keep their ImportoSD.
        ParametriChiusura(0) = MatriceParametriRighe(32, 0)
        ParametriChiusura(1) = MatriceParametriRighe(32, 1)
        RigheSottoConti.SeekRow(ParametriChiusura)
        If Not RigheSottoConti.GetCurrentRow Is Nothing Then
            If RigheSottoConti.Item("TipoConto") = "A" Then
                RigheSottoConti.Item("ImportoSD") = TotaleCostiSD - TotaleRicaviSD
            ElseIf RigheSottoConti.Item("TipoConto") = "P" Or RigheSottoConti.Item("TipoConto") = "N" Then
                RigheSottoConti.Item("ImportoSD") = TotaleRicaviSD - TotaleCostiSD
            End If
            RigheSottoConti.Item("AppImporto") = RigheSottoConti.Item("ImportoSD") * ConsideraSomma(RigheSottoConti.Item("Somma"))

        End If

        ' Determino il totale delle righe in seconda divisa dei sottoconti
        RigheConti.MoveToFirst()
        ' Each account's ImportoSD is rebuilt as the sum of its subaccounts' AppImporto, 0 when
        ' none match, and then rounded to DecimaliSD or CifreDecimaliCSD.
        Do While Not RigheConti.NoMoreRows
            RigheConti.Item("ImportoSD") = RigheSottoConti.Compute("SUM(AppImporto)", _
                "Conto = '" & RigheConti.Item("Conto") & "'")
            If RigheConti.Item("ImportoSD") Is DBNull.Value Then RigheConti.Item("ImportoSD") = 0
            RigheConti.Item("ImportoSD") = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, RigheConti.Item("ImportoSD"), _
                IIf(RigheConti.Item("DecimaliSD") Is DBNull.Value OrElse RigheConti.Item("DecimaliSD") < 0, CifreDecimaliCSD, RigheConti.Item("DecimaliSD")))
            RigheConti.GetNextRow()
        Loop

        ' Second-currency formulas run after the account totals so that they read converted values
        ' from the ImportoSD column.
        AnalizzatoreBilanci.TipoImporto = Analizzatore.TipiImporto.SECONDA_DIVISA
        AnalizzatoreBilanci.FieldName = "ImportoSD"
        FormuleBilancio.MoveToFirst()
        Do While Not FormuleBilancio.NoMoreRows
            ParametriChiusura(0) = FormuleBilancio("Conto")
            ParametriChiusura(1) = FormuleBilancio("Sottoconto")
            Dim Formula As String = FormuleBilancio("Formula")

            AnalizzatoreBilanci.Analizza(Formula)

            Dim RisultatoFormula As Decimal = SetRisultato(AnalizzatoreBilanci.Risultato, AnalizzatoreBilanci.Errore)


            RigheConti.SeekRow(ParametriChiusura)
            If Not RigheConti.GetCurrentRow Is Nothing Then
                RigheConti.Item("ImportoSD") = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, RisultatoFormula, _
                    IIf(RigheConti.Item("DecimaliSD") Is DBNull.Value OrElse RigheConti.Item("DecimaliSD") < 0, CifreDecimaliCSD, RigheConti.Item("DecimaliSD")))
            End If

            FormuleBilancio.GetNextRow()
        Loop

        ' The CE exchange difference is skipped only when the currencies match and
        ' TipoArrotondamentoSD is Su_Conto.
        If Not (CodPrimaDivisa = CodSecondaDivisa And TipoArrotondamentoSD = TipoArrotondamento.Su_Conto) Then

            ' Gestione della differenza cambi sull'utile/perdita CE

            ParametriChiusura(0) = MatriceParametriRighe(ParametriRigheBilancio_UtilePerditaCE, 0)
            ' Looks up the CE profit or loss row through the same parameter index used for the
            ' first-currency result.
            ParametriChiusura(1) = MatriceParametriRighe(ParametriRigheBilancio_UtilePerditaCE, 1)

            RigheConti.SeekRow(ParametriChiusura)
            If Not RigheConti.GetCurrentRow Is Nothing Then
                ' The difference is the whole first-currency result converted in one step, with
                ' Cambio_E or the row's Cambio and rounded to CifreDecimaliCSD, minus the summed
                ' ImportoSD. Example: 1000 at rate 2 under "*" gives 2000; with ImportoSD 1995 the
                ' difference is 5.
                If RigheConti.Item("Importo") <> 0 Or RigheConti.Item("ImportoSD") <> 0 Then
                    If RigheConti.Item("Cambio") = 0 Then
                        If Operatore = "/" Then
                            UtilePerdita2 = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, RigheConti.Item("Importo") / Cambio_E, CifreDecimaliCSD) - RigheConti.Item("ImportoSD")
                        Else
                            UtilePerdita2 = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, RigheConti.Item("Importo") * Cambio_E, CifreDecimaliCSD) - RigheConti.Item("ImportoSD")
                        End If
                    Else
                        If Operatore = "/" Then
                            UtilePerdita2 = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, RigheConti.Item("Importo") / RigheConti.Item("Cambio"), CifreDecimaliCSD) - RigheConti.Item("ImportoSD")
                        Else
                            UtilePerdita2 = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, RigheConti.Item("Importo") * RigheConti.Item("Cambio"), CifreDecimaliCSD) - RigheConti.Item("ImportoSD")
                        End If
                    End If
                End If

            End If

            ' A negative difference goes to the Differenza_Cambi_Dare_CE row and a positive one to
            ' Differenza_Cambi_Avere_CE; zero posts nothing.
            If UtilePerdita2 <> 0 Then
                ParametriChiusura(0) = MatriceParametriRighe(IIf(UtilePerdita2 < 0, ParametriRigheBilancio.IndiceParametro.Differenza_Cambi_Dare_CE, ParametriRigheBilancio.IndiceParametro.Differenza_Cambi_Avere_CE), 0)
                ParametriChiusura(1) = MatriceParametriRighe(IIf(UtilePerdita2 < 0, ParametriRigheBilancio.IndiceParametro.Differenza_Cambi_Dare_CE, ParametriRigheBilancio.IndiceParametro.Differenza_Cambi_Avere_CE), 1)
                RigheSottoConti.SeekRow(ParametriChiusura)
                If Not RigheSottoConti.GetCurrentRow Is Nothing Then
                    ' A C row is reduced by the difference and an R row is increased by it, so a
                    ' difference of 5 adds 5 to an R row. Rows of other types keep their ImportoSD
                    ' but still get AppImporto refreshed.
                    If RigheSottoConti.Item("TipoConto") = "C" Then
                        ' Aggiorna Importo Sottoconto
                        RigheSottoConti.Item("ImportoSD") = RigheSottoConti.Item("ImportoSD") + (UtilePerdita2 * -1)
                    ElseIf RigheSottoConti.Item("TipoConto") = "R" Then
                        ' Aggiorna Importo Sottoconto
                        RigheSottoConti.Item("ImportoSD") = RigheSottoConti.Item("ImportoSD") + UtilePerdita2
                    End If

                    RigheSottoConti.Item("AppImporto") = RigheSottoConti.Item("ImportoSD") * ConsideraSomma(RigheSottoConti.Item("Somma"))

                    ' Element 0 still holds the difference row's Conto, so "000" reaches its
                    ' account total, which is re-summed and rounded.
                    ParametriChiusura(1) = "000"
                    RigheConti.SeekRow(ParametriChiusura)
                    If Not RigheConti.GetCurrentRow Is Nothing Then

                        ' Scrive il totale del Conto
                        RigheConti.Item("ImportoSD") = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, RigheSottoConti.Compute("SUM(AppImporto)", _
                            "Conto = '" & RigheConti.Item("Conto") & "'"), _
                            IIf(RigheConti.Item("DecimaliSD") Is DBNull.Value OrElse RigheConti.Item("DecimaliSD") < 0, CifreDecimaliCSD, RigheConti.Item("DecimaliSD")))
                        If RigheConti.Item("ImportoSD") Is DBNull.Value Then RigheConti.Item("ImportoSD") = 0
                    End If

                    ' The formulas are recomputed because the account total they may reference has
                    ' just changed.
                    AnalizzatoreBilanci.TipoImporto = Analizzatore.TipiImporto.SECONDA_DIVISA
                    ' Ricalcolo formule collegate al sottoconto
                    FormuleBilancio.MoveToFirst()
                    Do While Not FormuleBilancio.NoMoreRows
                        ParametriChiusura(0) = FormuleBilancio("Conto")
                        ParametriChiusura(1) = FormuleBilancio("Sottoconto")
                        Dim Formula As String = FormuleBilancio("Formula")
                        AnalizzatoreBilanci.Analizza(Formula)
                        Dim RisultatoFormula As Decimal = SetRisultato(AnalizzatoreBilanci.Risultato, AnalizzatoreBilanci.Errore)


                        RigheConti.SeekRow(ParametriChiusura)
                        If Not RigheConti.GetCurrentRow Is Nothing Then
                            RigheConti.Item("ImportoSD") = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, RisultatoFormula, _
                                IIf(RigheConti.Item("DecimaliSD") Is DBNull.Value OrElse RigheConti.Item("DecimaliSD") < 0, CifreDecimaliCSD, RigheConti.Item("DecimaliSD")))
                        End If

                        FormuleBilancio.GetNextRow()
                    Loop
                End If
            End If
        End If

        ' The converted CE result decides the target row: above 0 goes to Utile_PN, zero or less
        ' goes to Perdita_PN.
        ParametriChiusura(0) = MatriceParametriRighe(ParametriRigheBilancio_UtilePerditaCE, 0)
        ParametriChiusura(1) = MatriceParametriRighe(ParametriRigheBilancio_UtilePerditaCE, 1)

        RigheConti.SeekRow(ParametriChiusura)
        If Not RigheConti.GetCurrentRow Is Nothing Then
            ParametriChiusura(0) = MatriceParametriRighe(IIf(RigheConti.Item("ImportoSD") > 0, ParametriRigheBilancio.IndiceParametro.Utile_PN, ParametriRigheBilancio.IndiceParametro.Perdita_PN), 0)
            ParametriChiusura(1) = MatriceParametriRighe(IIf(RigheConti.Item("ImportoSD") > 0, ParametriRigheBilancio.IndiceParametro.Utile_PN, ParametriRigheBilancio.IndiceParametro.Perdita_PN), 1)
            RigheSottoConti.SeekRow(ParametriChiusura)
            If Not RigheSottoConti.GetCurrentRow Is Nothing Then
                ' The subaccount takes the account-level ImportoSD unchanged, and its signed
                ' AppImporto feeds the total recomputed below.
                RigheSottoConti.Item("ImportoSD") = RigheConti.Item("ImportoSD")
                RigheSottoConti.Item("AppImporto") = RigheSottoConti.Item("ImportoSD") * ConsideraSomma(RigheSottoConti.Item("Somma"))
            End If

            ' Rebuilds the total of the account holding the chosen profit or loss subaccount.
            ParametriChiusura(1) = "000"
            RigheConti.SeekRow(ParametriChiusura)
            If Not RigheConti.GetCurrentRow Is Nothing Then

                ' Scrive il totale del conto
                RigheConti.Item("ImportoSD") = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, RigheSottoConti.Compute("SUM(AppImporto)", _
                "Conto = '" & RigheConti.Item("Conto") & "'"), _
                IIf(RigheConti.Item("DecimaliSD") Is DBNull.Value OrElse RigheConti.Item("DecimaliSD") < 0, CifreDecimaliCSD, RigheConti.Item("DecimaliSD")))
                If RigheConti.Item("ImportoSD") Is DBNull.Value Then RigheConti.Item("ImportoSD") = 0
            End If

        End If

        ' A further formula pass, so that formulas depending on the profit or loss rows see the
        ' value just posted.
        AnalizzatoreBilanci.TipoImporto = Analizzatore.TipiImporto.SECONDA_DIVISA
        FormuleBilancio.MoveToFirst()
        Do While Not FormuleBilancio.NoMoreRows
            ParametriChiusura(0) = FormuleBilancio("Conto")
            ParametriChiusura(1) = FormuleBilancio("Sottoconto")
            Dim Formula As String = FormuleBilancio("Formula")
            AnalizzatoreBilanci.Analizza(Formula)
            Dim RisultatoFormula As Decimal = SetRisultato(AnalizzatoreBilanci.Risultato, AnalizzatoreBilanci.Errore)

            RigheConti.SeekRow(ParametriChiusura)
            If Not RigheConti.GetCurrentRow Is Nothing Then
                RigheConti.Item("ImportoSD") = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, RisultatoFormula, _
                    IIf(RigheConti.Item("DecimaliSD") Is DBNull.Value OrElse RigheConti.Item("DecimaliSD") < 0, CifreDecimaliCSD, RigheConti.Item("DecimaliSD")))
            End If

            FormuleBilancio.GetNextRow()
        Loop

        If Not (CodPrimaDivisa = CodSecondaDivisa And TipoArrotondamentoSD = TipoArrotondamento.Su_Conto) Then

            ' Gestione della differenza cambi nello stato patrimoniale

            ParametriChiusura(0) = MatriceParametriRighe(1, 0)
            ' Matrix rows 1 and 2 are read at account level. UtilePerdita is the first ImportoSD
            ' minus the second, so 5000 and 4990 give 10, and a missing row contributes nothing.
            ParametriChiusura(1) = MatriceParametriRighe(1, 1)
            RigheConti.SeekRow(ParametriChiusura)
            If Not RigheConti.GetCurrentRow Is Nothing Then UtilePerdita = RigheConti.Item("ImportoSD")

            ParametriChiusura(0) = MatriceParametriRighe(2, 0)
            ParametriChiusura(1) = MatriceParametriRighe(2, 1)
            RigheConti.SeekRow(ParametriChiusura)
            If Not RigheConti.GetCurrentRow Is Nothing Then UtilePerdita = UtilePerdita - RigheConti.Item("ImportoSD")

            ' A positive difference goes to Differenza_Cambi_Avere_SP and a negative one to
            ' Differenza_Cambi_Dare_SP.
            If UtilePerdita <> 0 Then
                ParametriChiusura(0) = MatriceParametriRighe(IIf(UtilePerdita > 0, ParametriRigheBilancio.IndiceParametro.Differenza_Cambi_Avere_SP, ParametriRigheBilancio.IndiceParametro.Differenza_Cambi_Dare_SP), 0)
                ParametriChiusura(1) = MatriceParametriRighe(IIf(UtilePerdita > 0, ParametriRigheBilancio.IndiceParametro.Differenza_Cambi_Avere_SP, ParametriRigheBilancio.IndiceParametro.Differenza_Cambi_Dare_SP), 1)
                RigheSottoConti.SeekRow(ParametriChiusura)
                If Not RigheSottoConti.GetCurrentRow Is Nothing Then
                    ' An A row is reduced by the difference and a P or N row is increased, so a
                    ' difference of 10 lowers an A row by 10.
                    If RigheSottoConti.Item("TipoConto") = "A" Then
                        ' Aggiorna Importo Sottoconto
                        RigheSottoConti.Item("ImportoSD") = RigheSottoConti.Item("ImportoSD") + (UtilePerdita * -1)
                    ElseIf RigheSottoConti.Item("TipoConto") = "P" Or RigheSottoConti.Item("TipoConto") = "N" Then
                        ' Aggiorna Importo Sottoconto
                        RigheSottoConti.Item("ImportoSD") = RigheSottoConti.Item("ImportoSD") + UtilePerdita
                    End If

                    ' AppImporto must follow ImportoSD, or the account total below would ignore
                    ' the posted difference.
                    RigheSottoConti.Item("AppImporto") = RigheSottoConti.Item("ImportoSD") * ConsideraSomma(RigheSottoConti.Item("Somma"))

                    ' Element 0 still holds the difference row's Conto, so its account total is
                    ' re-summed and rounded.
                    ParametriChiusura(1) = "000"
                    RigheConti.SeekRow(ParametriChiusura)
                    If Not RigheConti.GetCurrentRow Is Nothing Then

                        ' Scrive il totale del Conto
                        RigheConti.Item("ImportoSD") = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, RigheSottoConti.Compute("SUM(AppImporto)", _
                            "Conto = '" & RigheConti.Item("Conto") & "'"), _
                            IIf(RigheConti.Item("DecimaliSD") Is DBNull.Value OrElse RigheConti.Item("DecimaliSD") < 0, CifreDecimaliCSD, RigheConti.Item("DecimaliSD")))
                        If RigheConti.Item("ImportoSD") Is DBNull.Value Then RigheConti.Item("ImportoSD") = 0
                    End If

                    ' The formulas run once more so that results built on the adjusted account
                    ' include the SP difference.
                    AnalizzatoreBilanci.TipoImporto = Analizzatore.TipiImporto.SECONDA_DIVISA
                    ' Ricalcolo formule collegate al sottoconto
                    FormuleBilancio.MoveToFirst()
                    Do While Not FormuleBilancio.NoMoreRows
                        ParametriChiusura(0) = FormuleBilancio("Conto")
                        ParametriChiusura(1) = FormuleBilancio("Sottoconto")
                        Dim Formula As String = FormuleBilancio("Formula")
                        AnalizzatoreBilanci.Analizza(Formula)
                        Dim RisultatoFormula As Decimal = SetRisultato(AnalizzatoreBilanci.Risultato, AnalizzatoreBilanci.Errore)

                        RigheConti.SeekRow(ParametriChiusura)
                        If Not RigheConti.GetCurrentRow Is Nothing Then
                            RigheConti.Item("ImportoSD") = ArrotondaBilanci.Arrotonda(AppEnv.EnvCriterioArrotondamento, RisultatoFormula, _
                                IIf(RigheConti.Item("DecimaliSD") Is DBNull.Value OrElse RigheConti.Item("DecimaliSD") < 0, CifreDecimaliCSD, RigheConti.Item("DecimaliSD")))
                        End If

                        FormuleBilancio.GetNextRow()
                    Loop
                End If
            End If
        End If

        ' The in-memory changes are written back here: both columns for subaccounts first, then
        ' for accounts.
        RigheSottoConti.UpdateFieldsList("Importo,ImportoSD")
        RigheConti.UpdateFieldsList("Importo,ImportoSD")


    End Sub
#End Region
#End Region
End Class
End Namespace
