' Recomputes the amounts of one balance sheet, identified by BilancioID, and writes them back.
' GeneraPD first resets the stored amounts of its rows, then loads the subaccount, account,
' formula and parameter tables. It copies the reclassified totals into the subaccount rows and,
' when PrelevaIntercompany is set, records one intercompany row for each counterpart company.
' Finally it hands the same in-memory tables to ArrotondaBilanci for rounding and totals, and
' saves Importo. The public fields, above all AppEnv and BilancioID, must be set before GeneraPD
' is called.
Imports AppDbBaseClass
Imports AppDb
Imports AppObject

Namespace AppBase
Public Class BilancioSocietà
    Public BilancioID As Integer
    Public CodiceTraduzione As Integer
    ''' <summary>
    ''' Rounding mode passed to ArrotondaBilanci, together with the decimal counts for accounts (C)
    ''' and subaccounts (SC).
    ''' </summary>
    Public TipoArrotondamento As AppObject.TipoArrotondamento = AppObject.TipoArrotondamento.Su_Conto
    Public CifreDecimaliC As Integer = 0
    Public CifreDecimaliSC As Integer = 0
    ''' <summary>
    ''' When True, Importo and both adjustment columns are zeroed as well, not just ImportoSD.
    ''' </summary>
    Public AzzeraImporti As Boolean = False
    ''' <summary>
    ''' Enables rebuilding the intercompany rows and netting intercompany postings out of each
    ''' subaccount amount.
    ''' </summary>
    Public PrelevaIntercompany As Boolean = False
    ''' <summary>
    ''' Only read when PrelevaIntercompany is True: keeps the gross amount instead of subtracting
    ''' the intercompany share.
    ''' </summary>
    Public SommaIntercompany As Boolean = False
    ''' <summary>
    ''' Source of the local and global connections and of the current company code.
    ''' </summary>
    Public AppEnv As AppObject.AppEnv

    Public Sub GeneraPD()

        Dim NumSocieta As Integer
        Dim RigheSottoConti As DEBilanciSottoconti
        Dim RigheConti As DEBilanciConti
        Dim BilanciFormule As AppDbBaseClass.BilanciFormule
        Dim ParametriRigheBilancio As ParametriRigheBilancio
        Dim TotaliBilancio As AnalizzatoreBilancio
        Dim ArrotondaBilanci As ArrotondaBilanci

        Dim BilancioRiclassificato As TrascodificaValorizzata
        Dim TableTrascodifica As System.Data.DataTable
        Dim tmpCmd As AppDb.AppDbCommand
        Dim i As Integer
        Dim j As Integer
        Dim RighePosteInter() As System.Data.DataRow

        'Vengono azzerati i saldi di tutte le righe di bilancio
        tmpCmd = New AppDb.AppDbCommand(AppEnv.EnvConnLocal.Conn.ProviderType)
        tmpCmd.Connection = AppEnv.EnvConnLocal.Conn
        ' A single positional parameter is bound to BilancioID, and the next two statements reuse
        ' it because only CommandText changes.
        tmpCmd.Parameters.Add(New AppDb.AppDbDataParameter(tmpCmd.Connection.ProviderType))
        tmpCmd.Parameters(0).ParameterName = "@Parameter1"
        tmpCmd.CommandText = "UPDATE BilanciRighe SET ImportoSD = 0 WHERE BilancioID=?"
        tmpCmd.Parameters(0).Value = Me.BilancioID
        tmpCmd.ExecuteNonQuery()

        If Me.AzzeraImporti = True Then
            tmpCmd.CommandText = "UPDATE BilanciRighe SET Importo = 0 WHERE BilancioID=?"
            tmpCmd.ExecuteNonQuery()

            tmpCmd.CommandText = "UPDATE BilanciRighe SET RettificaImporto = 0, RettificaImportoSD = 0 WHERE BilancioID=?"
            tmpCmd.ExecuteNonQuery()
        End If

        ' The subaccounts are loaded first because the account table object receives them in its
        ' constructor.
        RigheSottoConti = New DEBilanciSottoconti(AppEnv.EnvConnLocal.Conn, "SottoConti", Me.BilancioID, Me.CodiceTraduzione)
        RigheSottoConti.GetTable()
        RigheConti = New DEBilanciConti(AppEnv.EnvConnLocal.Conn, "Conti", Me.BilancioID, Me.CodiceTraduzione, RigheSottoConti)
        RigheConti.GetTable()
        BilanciFormule = New AppDbBaseClass.BilanciFormule(AppEnv.EnvConnLocal.Conn, "BilanciFormule", Me.BilancioID, AppDbBaseClass.BilanciFormule.TipoFormula.Conto)
        BilanciFormule.GetTable()

        ParametriRigheBilancio = New ParametriRigheBilancio(AppEnv.EnvConnLocal.Conn, "BilanciRighe_Paramatro", Me.BilancioID)

        'Lettura del bilancio riclassificato e sommatoria eventuali colonne
        BilancioRiclassificato = New TrascodificaValorizzata(AppEnv.EnvConnLocal.Conn, "Trascodifica", Me.BilancioID)
        BilancioRiclassificato.GetTable()
        ' CalcolaTotali runs on the global connection. If it returns Nothing, the copy loop is
        ' skipped and only rounding runs.
        TableTrascodifica = BilancioRiclassificato.CalcolaTotali(AppEnv.EnvConnGlobal.Conn)

        ' Two-value key (Conto, SottoConto) for subaccounts and six-value key for intercompany
        ' rows.
        Dim ValoriKey(1) As Object
        Dim ValoriKeyInter(5) As Object

        If Me.PrelevaIntercompany Then
            tmpCmd = New AppDb.AppDbCommand(AppEnv.EnvConnLocal.Conn.ProviderType)
            tmpCmd.Connection = AppEnv.EnvConnLocal.Conn
            ' Removes only rows with TipoIntercompany 0 and Origine 1, the same values this method
            ' writes below, so a rerun does not duplicate them. Rows of other origins survive.
            tmpCmd.CommandText = "DELETE FROM Intercompany WHERE TipoIntercompany = 0 AND Origine = 1 AND BilancioID = " & Me.BilancioID.ToString
            tmpCmd.ExecuteNonQuery()
        End If

        Dim Intercompany As AppDbBaseClass.Intercompany
        Intercompany = New AppDbBaseClass.Intercompany(AppEnv.EnvConnLocal.Conn, "Intercompany")
        ' Loaded after the delete, so only rows that are still present can be matched.
        Intercompany.WhereString = "TipoIntercompany = 0 AND BilancioID=" & Me.BilancioID.ToString
        Intercompany.GetTable()

        If Not TableTrascodifica Is Nothing Then

            For i = 0 To TableTrascodifica.Rows.Count - 1
                ValoriKey(0) = TableTrascodifica.Rows(i).Item("Conto")
                ValoriKey(1) = TableTrascodifica.Rows(i).Item("SottoConto")

                ' A reclassified row with no matching subaccount is skipped silently.
                RigheSottoConti.SeekRow(ValoriKey)
                If Not RigheSottoConti.GetCurrentRow() Is Nothing Then
                    If Me.PrelevaIntercompany Then
                        If Me.SommaIntercompany Then
                            RigheSottoConti.Item("Importo") = TableTrascodifica.Rows(i).Item("Importo")
                        Else
                            ' Net amount. For example, Importo 1000 with ImportoPosteInter 300
                            ' stores 700.
                            RigheSottoConti.Item("Importo") = TableTrascodifica.Rows(i).Item("Importo") - TableTrascodifica.Rows(i).Item("ImportoPosteInter")
                        End If
                    Else
                        RigheSottoConti.Item("Importo") = TableTrascodifica.Rows(i).Item("Importo")
                    End If

                    ' Per-company detail is read only when the row reports at least one
                    ' intercompany posting.
                    If Me.PrelevaIntercompany And TableTrascodifica.Rows(i).Item("NumeroPosteInter") > 0 Then
                        RighePosteInter = BilancioRiclassificato.RilevaPosteInter(TableTrascodifica.Rows(i).Item("Conto"), TableTrascodifica.Rows(i).Item("SottoConto"))
                        For j = 0 To RighePosteInter.Length - 1
                            ' A missing company code becomes -1, and that row is skipped along
                            ' with postings to the current company itself.
                            NumSocieta = IIf(RighePosteInter(j).Item("CodSocietaPoste") Is System.DBNull.Value, -1, RighePosteInter(j).Item("CodSocietaPoste"))
                            If NumSocieta <> -1 And NumSocieta <> AppEnv.EnvAziende.AziendaCorrente Then
                                ' Key values mirror the fields written for a new row: balance,
                                ' account, subaccount, source company, destination company and
                                ' type 0.
                                ValoriKeyInter(0) = Me.BilancioID
                                ValoriKeyInter(1) = ValoriKey(0)
                                ValoriKeyInter(2) = ValoriKey(1)
                                ValoriKeyInter(3) = AppEnv.EnvAziende.AziendaCorrente
                                ValoriKeyInter(4) = NumSocieta
                                ValoriKeyInter(5) = 0

                                Intercompany.SeekRow(ValoriKeyInter)
                                If Intercompany.GetCurrentRow() Is Nothing Then
                                    Intercompany.GetNewRow()

                                    Intercompany.Item("BilancioID") = Me.BilancioID
                                    Intercompany.Item("Conto") = TableTrascodifica.Rows(i).Item("Conto")
                                    Intercompany.Item("Sottoconto") = TableTrascodifica.Rows(i).Item("SottoConto")
                                    Intercompany.Item("AziendaSrcID") = AppEnv.EnvAziende.AziendaCorrente
                                    Intercompany.Item("AziendaDestID") = NumSocieta
                                    ' TipoConto is copied from the matched subaccount row.
                                    Intercompany.Item("TipoConto") = RigheSottoConti.Item("TipoConto")
                                    Intercompany.Item("TipoIntercompany") = 0
                                    Intercompany.Item("Escludi") = "F"
                                    Intercompany.Item("Origine") = 1
                                    Intercompany.Item("DiArea") = "F"
                                    ' GetValue(j) returns the same DataRow as RighePosteInter(j).
                                    Intercompany.Item("Importo") = RighePosteInter.GetValue(j)("ImportoPosteInter")
                                    Intercompany.Item("ImportoSD") = 0
                                    Intercompany.Item("ImportoRettificheD") = 0
                                    Intercompany.Item("ImportoRettificheA") = 0
                                    Intercompany.Item("PercCompetenza") = 1
                                    Intercompany.Item("RettificaImporto") = 0

                                    Intercompany.Insert()
                                ElseIf Intercompany.GetCurrentRow().RowState = System.Data.DataRowState.Added Then
                                    ' A later row for the same account and company pair is added
                                    ' to the one inserted above. For example, 200 plus 50 gives
                                    ' 250. A row of another origin, kept by the delete, is left
                                    ' as it is.
                                    Intercompany.Item("Importo") += RighePosteInter.GetValue(j)("ImportoPosteInter")
                                End If
                            End If
                        Next
                        ' Saves once per subaccount, after all of its postings are merged.
                        Intercompany.Update()
                    End If
                End If
            Next
        End If

        '----------------------------------------------
        'Calcolo formule di totalizzazione di colonna
        '----------------------------------------------
        ArrotondaBilanci = New ArrotondaBilanci()
        ' ArrotondaBilanci gets the same table objects, so it works on the amounts just set in
        ' memory, not on reloaded data.
        ArrotondaBilanci.AppEnv = Me.AppEnv
        ArrotondaBilanci.RigheConti = RigheConti
        ArrotondaBilanci.RigheSottoConti = RigheSottoConti
        ArrotondaBilanci.BilanciFormule = BilanciFormule
        ArrotondaBilanci.ParametriRigheBilancio = ParametriRigheBilancio

        TotaliBilancio = New AnalizzatoreBilancio(AppEnv)
        TotaliBilancio.CodiceBilancio = Me.BilancioID

        ArrotondaBilanci.TotaliBilancio = TotaliBilancio
        ' The order is rounding mode, then account decimals, then subaccount decimals.
        ArrotondaBilanci.ArrotondaBilancio(Me.TipoArrotondamento, Me.CifreDecimaliC, Me.CifreDecimaliSC)

        ' Only the Importo column is persisted for both tables, and only after rounding has run.
        RigheSottoConti.UpdateFieldsList("Importo")
        RigheConti.UpdateFieldsList("Importo")
    End Sub
End Class
End Namespace
