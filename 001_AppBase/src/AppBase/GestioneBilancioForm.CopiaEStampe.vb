' Copies a balance with its detail tables to a new code, and opens the printed reports and forms
' for the balance currently selected in prvTesteBilancio. CopiaBilancio takes a new code from a
' counter and settles the working period. It then follows one of two paths. When the balance
' belongs to the current company, the copy stays in the local database and uses INSERT ... SELECT
' statements. Otherwise the rows are read from that company's own database through EnvLocalTmp and
' appended into the local one through table objects. The report handlers build a parameter list
' and fill a report table from the current row of prvTesteBilancio, then show frmReportView with a
' .rpt file from the Report folder under the startup path; some steps go through Overridable
' methods so a derived form can swap them.
Imports AppDb
Imports AppObject
Imports AppDBBaseClass
Namespace AppBase
Partial Public Class GestioneBilancioForm
    Inherits AppWindows.SinglePageForm


    ''' <summary>
    ''' BilancioID is the source balance code and CodAzienda picks the copy path. Predefinito is
    ''' written as is into the copy's Predefinito column. The user is asked up to two questions, one
    ''' about adjustments (Msg06) and one about adjusted rows (Msg07), and each is asked only when
    ''' the source has such data.
    ''' </summary>
    Private Sub CopiaBilancio(ByVal BilancioID As Integer, ByVal CodAzienda As String, ByVal Predefinito As String)
        Dim NewBilancioID As Integer
        Dim sNewName As String
        Dim PeriodoLavoro As Integer
        Dim Quale As Integer

        ' The code is taken once, before any insert, so the header and every detail table of the
        ' copy share the same NewBilancioID.
        NewBilancioID = prvContatore.GetCounterValue(1)
        ' GetPeriodo loads the current period into EnvPeriodi. A PeriodoID of -1 means no period
        ' is open, so CreatePeriodo makes one and its code becomes the period of the copy.
        AppEnv.EnvPeriodi.GetPeriodo()


        ' Not (PeriodoID <> -1) is true only when PeriodoID = -1.
        If Not (AppEnv.EnvPeriodi.PeriodoID <> -1) Then
            PeriodoLavoro = AppEnv.EnvPeriodi.CreatePeriodo
        Else
            PeriodoLavoro = AppEnv.EnvPeriodi.PeriodoID
        End If


        ' EnvLocalTmp is created on the first call and kept for later calls; only the
        ' other-company branch opens a database on it.
        If EnvLocalTmp Is Nothing Then EnvLocalTmp = New EnvConn(AppEnv.CodiceApplicazione)
        ' For the current company, source and copy live in the same local database. Each table is
        ' copied with one INSERT ... SELECT that selects NewBilancioID as a literal in place of
        ' the balance code column.
        If CodAzienda = AppEnv.EnvAziende.AziendaCorrente Then


            Dim DeleteC As AppDbCommand

            Dim i As Integer

            ' The returned text is appended to the source DescBilancio inside the SQL, so the
            ' copy's description is the source description followed by this text. Quotes in it are
            ' doubled to keep the literal intact.
            sNewName = prvTesteBilancio.GetAppendCopyName(AppEnv.EnvConnLocal.Conn, BilancioID)

            ' One command object on the local connection serves every insert and probe of this
            ' branch; only CommandText changes between executions.
            DeleteC = New AppDbCommand(AppEnv.EnvConnLocal.Conn.ProviderType)
            DeleteC.Connection = AppEnv.EnvConnLocal.Conn

            ' ricopio in MASTER
            DeleteC.CommandText = "INSERT INTO BilanciTeste" &
                    " (Codice, DescBilancio, CodStruttura, TipoCE, CodTradDef, Tipo, Periodo, CodPrimaDivisa" &
                    ", ArrotondaPD, DecimaliContoPD, DecimaliSottocontoPD" &
                    ", CodSecondaDivisa, ArrotondaSD, DecimaliContoSD, DecimaliSottocontoSD" &
                    ", DivisaPercRif, DecimaliPerc, Intercompany, SommaIntercompany" &
                    ", Predefinito, Origine, CodHolding, Ambito, PerConsolidare" &
                    ") SELECT " & NewBilancioID & " AS Codice" &
                    ", DescBilancio + '" & Replace(sNewName, "'", "''") & "' AS DescBilancio, CodStruttura" &
                    ", TipoCE, CodTradDef, Tipo, " & PeriodoLavoro & " AS Periodo, CodPrimaDivisa" &
                    ", ArrotondaPD, DecimaliContoPD, DecimaliSottocontoPD" &
                    ", CodSecondaDivisa, ArrotondaSD, DecimaliContoSD, DecimaliSottocontoSD" &
                    ", DivisaPercRif, DecimaliPerc" &
                    ", Intercompany, SommaIntercompany" &
                    ", '" & Replace(Predefinito, "'", "''") & "' AS  Predefinito, Origine" &
                    ", CodHolding, Ambito, PerConsolidare" &
                    " FROM BilanciTeste " &
                    "WHERE Codice = " & BilancioID.ToString
            ' In the header statement just built, Codice, Periodo and Predefinito are replaced by
            ' NewBilancioID, PeriodoLavoro and the argument, and every other column is copied. For
            ' example, with NewBilancioID 42 and BilancioID 17 it reads "SELECT 42 AS Codice ...
            ' FROM BilanciTeste WHERE Codice = 17".
            DeleteC.ExecuteNonQuery()

            'Copio Bilanci righe 
            DeleteC.CommandText = "INSERT INTO BilanciRighe" &
                " (BilancioID, Conto, Sottoconto" &
                ", NaturaConto, TipoConto, Parametro" &
                ", Importo, ImportoSD, Cambio" &
                ", Decimali, DecimaliSD, Percentuale" &
                ", Escludi, Rettifiche, Somma" &
                ", CodStile, ContoEsterno, ColonnaStampa, GruppoStampa, VediInConsolid" &
                ") SELECT " & NewBilancioID.ToString & " AS BilancioID," &
                "Conto,Sottoconto,NaturaConto,TipoConto,Parametro,Importo,ImportoSD,Cambio," &
                "Decimali,DecimaliSD,Percentuale,Escludi,Rettifiche,Somma,CodStile,ContoEsterno,ColonnaStampa,GruppoStampa,VediInConsolid " &
                "FROM BilanciRighe WHERE BilancioID = " & BilancioID.ToString
            ' Rows, formulas, translations and aggregation rules follow the same pattern, each run
            ' after the header has been written.
            DeleteC.ExecuteNonQuery()

            'Copio Bilanci formule
            DeleteC.CommandText = "INSERT INTO BilanciFormule" &
                " (BilancioID, Conto, SottoConto" &
                ", Tipo, Formula" &
                ") SELECT " & NewBilancioID.ToString & " AS BilancioID, Conto, SottoConto, Tipo, Formula " &
                "FROM BilanciFormule WHERE BilancioID = " & BilancioID.ToString
            DeleteC.ExecuteNonQuery()

            'Copio Bilanci traduzioni
            DeleteC.CommandText = "INSERT INTO BilanciTraduzioni" &
                " (BilancioID, Conto, SottoConto" &
                ", CodTraduzione, Descrizione" &
                ") SELECT " & NewBilancioID.ToString & " AS BilancioID, Conto, SottoConto, CodTraduzione, Descrizione " &
                "FROM BilanciTraduzioni WHERE BilancioID = " & BilancioID.ToString
            DeleteC.ExecuteNonQuery()

            DeleteC.CommandText = "INSERT INTO RegoleAggregazione" &
                " (BilancioID, CodAzienda, CodBilancio, TipoFiltro, Filtro, Fattore" &
                ") SELECT " & NewBilancioID.ToString & " AS BilancioID, CodAzienda, CodBilancio, TipoFiltro, Filtro, Fattore " &
                "FROM RegoleAggregazione WHERE BilancioID = " & BilancioID.ToString
            ' Aggregation rules keep their CodAzienda and CodBilancio, so the copy aggregates the
            ' same sources as the original.
            DeleteC.ExecuteNonQuery()


            'Intercompany
            DeleteC.CommandText = "INSERT INTO Intercompany (BilancioID, Conto, Sottoconto, TipoConto," &
                    " AziendaSrcID, AziendaDestID, TipoIntercompany, Origine, DiArea, Escludi," &
                    " Importo, ImportoSD, ImportoRettificheD," &
                    " ImportoRettificheA, DivisaID, ImportoInValuta, PercCompetenza, DescrRettificaImporto, RettificaImporto) SELECT " & NewBilancioID.ToString & " AS BilancioID," &
                    " Conto, SottoConto, TipoConto, AziendaSrcID, AziendaDestID, TipoIntercompany," &
                    " Origine, DiArea, Escludi, Importo, ImportoSD, ImportoRettificheD, ImportoRettificheA," &
                    " DivisaID, ImportoInValuta, PercCompetenza, DescrRettificaImporto, RettificaImporto" &
                    " FROM Intercompany WHERE TipoIntercompany = 0 AND BilancioID = " & BilancioID.ToString

            ' Only TipoIntercompany = 0 rows are copied here. Type 1 rows are copied further down,
            ' and only when the user also chooses to copy the adjusted rows.
            DeleteC.ExecuteNonQuery()

            'cerco le rettifiche sullo storico
            Dim t_RettificheT As New RettificheTeste(AppEnv.EnvConnLocal.Conn, "ChkRettifiche", BilancioID)

            ' The source adjustment headers are loaded only to test whether any exist; NoMoreRows
            ' is false when at least one row was read.
            t_RettificheT.GetTable()

            If Not (t_RettificheT.NoMoreRows) Then
                ' On Yes, the headers are copied by SQL and the lines through a table object,
                ' because each line needs a new Codice from a counter.
                Quale = MsgBox(Msg06, MsgBoxStyle.YesNo + MsgBoxStyle.Question)
                If Quale = MsgBoxResult.Yes Then

                    DeleteC.CommandText = "INSERT INTO RettificheTeste (BilancioID, Numero, Tipo" &
                     ", Descrizione, TotaleDare, TotaleAvere, EffettoSuPN, EffettoSuU," &
                     " EffettoSuPNTotale, EffettoSuUTotale, Abilita, Note) SELECT " & NewBilancioID.ToString & " AS BilancioID," &
                     "Numero,Tipo,Descrizione,TotaleDare,TotaleAvere,EffettoSuPN,EffettoSuU," &
                     "EffettoSuPNTotale,EffettoSuUTotale,Abilita,Note " &
                     "FROM RettificheTeste WHERE BilancioID = " & BilancioID.ToString
                    DeleteC.ExecuteNonQuery()
                    Dim PRettificheT As New Contatore(AppEnv.EnvConnGlobal.Conn, "Contatori")
                    ' Counter 7 on the global connection supplies the Codice values for adjustment
                    ' lines.
                    PRettificheT.GetCounter(7)

                    Dim t_RettificheR As New RettificheRighe(AppEnv.EnvConnLocal.Conn, "RettificheRighe", BilancioID)
                    t_RettificheR.ImportFrom(t_RettificheR)
                    t_RettificheR.MoveToFirst()

                    ' Each line gets a fresh counter value and the new balance code. With three
                    ' lines, i runs from 0 to 2 and three counter values are used; with none, the
                    ' body does not run.
                    For i = 0 To t_RettificheR.RecordCount - 1
                        t_RettificheR.Item("Codice") = PRettificheT.GetCounterValue(1)
                        t_RettificheR.Item("BilancioID") = NewBilancioID
                        t_RettificheR.GetNextRow()
                    Next

                    ' Update writes the rewritten rows through the table object's connection,
                    ' which is the local one.
                    t_RettificheR.Update()


                End If

            End If

            ' TOP 1 makes this a cheap existence test. A Nothing result is read as no adjusted
            ' rows, and then the Msg07 question is not asked.
            DeleteC.CommandText = "SELECT TOP 1 BilancioID FROM BilanciRigheRettificate WHERE BilancioID = " & BilancioID.ToString
            If Not (DeleteC.ExecuteScalar Is Nothing) Then
                Quale = MsgBox(Msg07, MsgBoxStyle.YesNo + MsgBoxStyle.Question)
                If Quale = MsgBoxResult.Yes Then
                    ' Adjusted rows and type 1 intercompany rows are copied together under the one
                    ' answer.
                    DeleteC.CommandText = "INSERT INTO BilanciRigheRettificate (BilancioID, Conto, Sottoconto" &
                     ", Importo, ImportoSD, Percentuale) SELECT " & NewBilancioID.ToString & " AS BilancioID," &
                     "Conto,Sottoconto,Importo,ImportoSD,Percentuale " &
                     "FROM BilanciRigheRettificate WHERE BilancioID = " & BilancioID.ToString
                    DeleteC.ExecuteNonQuery()

                    DeleteC.CommandText = "INSERT INTO Intercompany (BilancioID, Conto, Sottoconto, TipoConto," &
                    " AziendaSrcID, AziendaDestID, TipoIntercompany, Origine, DiArea, Escludi," &
                    " Importo, ImportoSD, ImportoRettificheD," &
                    " ImportoRettificheA, DivisaID, ImportoInValuta, PercCompetenza, DescrRettificaImporto, RettificaImporto) SELECT " & NewBilancioID.ToString & " AS BilancioID," &
                    " Conto, SottoConto, TipoConto, AziendaSrcID, AziendaDestID, TipoIntercompany," &
                    " Origine, DiArea, Escludi, Importo, ImportoSD, ImportoRettificheD, ImportoRettificheA," &
                    " DivisaID, ImportoInValuta, PercCompetenza, DescrRettificaImporto, RettificaImporto" &
                    " FROM Intercompany WHERE TipoIntercompany = 1 AND BilancioID = " & BilancioID.ToString

                    DeleteC.ExecuteNonQuery()
                End If
            End If

        Else 'SE SI TRATTA DI SOCIETA' DIVERSA DELLA PRINCIPALE

            'Copio in base dati LOCAL TMP
            EnvLocalTmp.EnvConnOpen("Merger" & CodAzienda.ToString.PadLeft(3, "0"c))

            'Duplico il bilancio corrente in Bilanciteste e lo lascio aperto come corrente
            sNewName = prvTesteBilancio.GetAppendCopyName(EnvLocalTmp.Conn, BilancioID)
            ' For another company, the source lives in that company's database, opened on
            ' EnvLocalTmp as "Merger" plus the code padded to three digits; for example, code "7"
            ' opens "Merger007". CopyBilancio gets the same new code, period, Predefinito and name
            ' text that the SQL branch writes into the header.
            prvTesteBilancio.CopyBilancio(EnvLocalTmp.Conn, BilancioID, NewBilancioID, PeriodoLavoro, Predefinito, sNewName)

            'copia dei dettagli - REGOLE DI AGGREGAZIONE
            Dim T_Sorgente As New AppDbLGTable(EnvLocalTmp.Conn, "Sorgente")
            T_Sorgente.FromString = "RegoleAggregazione"
            T_Sorgente.FieldsNameList = NewBilancioID.ToString & " AS BilancioID,CodAzienda,CodBilancio,TipoFiltro,Filtro,Fattore"
            T_Sorgente.WhereString = "BilancioID = " & BilancioID.ToString

            Dim T_Destinazione As New AppDbLGTable(AppEnv.EnvConnLocal.Conn, "Destinazione")
            T_Destinazione.FromString = "RegoleAggregazione"
            ' AppendFrom adds the rows read by T_Sorgente to the same-named table on the local
            ' connection. Both objects are reused further down by changing FromString,
            ' FieldsNameList and WhereString.
            T_Destinazione.AppendFrom(T_Sorgente)

            'copia dei dettagli - INTERCOMPANY
            'copia righe intercompany
            T_Sorgente.FromString = "Intercompany"
            T_Sorgente.FieldsNameList = NewBilancioID.ToString & " AS BilancioID,Conto,SottoConto,TipoConto,AziendaSrcID,AziendaDestID,TipoIntercompany," &
                "Origine,DiArea,Escludi,Importo,ImportoSD,ImportoRettificheD,ImportoRettificheA,DivisaID,ImportoInValuta,PercCompetenza,DescrRettificaImporto,RettificaImporto"
            ' As in the other branch, only type 0 rows are copied unconditionally.
            T_Sorgente.WhereString = "TipoIntercompany = 0 AND BilancioID = " & BilancioID.ToString
            T_Destinazione.FromString = "Intercompany"
            T_Destinazione.AppendFrom(T_Sorgente)

            Dim t_RettificheT As New RettificheTeste(EnvLocalTmp.Conn, "ChkRettifiche", BilancioID)
            ' The existence check runs against the company database, where the source adjustments
            ' are.
            t_RettificheT.GetTable()

            If Not (t_RettificheT.NoMoreRows) Then
                Quale = MsgBox(Msg06, MsgBoxStyle.YesNo + MsgBoxStyle.Question)
                If Quale = MsgBoxResult.Yes Then
                    ' The destination headers are filled from the source rows, rewritten to
                    ' NewBilancioID, and saved to the local database by Update.
                    Dim CRettificheT As New RettificheTeste(AppEnv.EnvConnLocal.Conn, "RettificheRighe", NewBilancioID)

                    CRettificheT.ImportFrom(t_RettificheT)
                    CRettificheT.MoveToFirst()
                    Dim i As Integer

                    For i = 0 To CRettificheT.RecordCount - 1
                        CRettificheT.Item("BilancioID") = NewBilancioID
                        CRettificheT.GetNextRow()
                    Next

                    CRettificheT.Update()

                    Dim PRettificheT As New Contatore(AppEnv.EnvConnGlobal.Conn, "Contatori")
                    ' As in the local branch, counter 7 numbers the copied adjustment lines.
                    PRettificheT.GetCounter(7)

                    Dim CRettificheRSRC As New RettificheRighe(EnvLocalTmp.Conn, "RettificheRigheSrc", BilancioID)
                    Dim CRettificheRDST As New RettificheRighe(AppEnv.EnvConnLocal.Conn, "RettificheRighe", NewBilancioID)


                    ' Lines are read from the company database by source code and imported into a
                    ' table bound to the local connection.
                    CRettificheRDST.ImportFrom(CRettificheRSRC)
                    CRettificheRDST.MoveToFirst()

                    For i = 0 To CRettificheRDST.RecordCount - 1
                        ' Each imported line gets a new Codice from the counter and the new
                        ' balance code before Update writes them locally.
                        CRettificheRDST.Item("Codice") = PRettificheT.GetCounterValue(1)
                        CRettificheRDST.Item("BilancioID") = NewBilancioID
                        CRettificheRDST.GetNextRow()
                    Next

                    CRettificheRDST.Update()
                End If

            End If
            'Bilanci rettificati
            Dim DeleteC As New AppDbCommand(AppEnv.EnvConnLocal.Conn.ProviderType)
            ' The probe must run on the company database, since the source adjusted rows live
            ' there.
            DeleteC.Connection = EnvLocalTmp.Conn

            DeleteC.CommandText = "SELECT TOP 1 BilancioID FROM BilanciRigheRettificate WHERE BilancioID = " & BilancioID.ToString

            If Not (DeleteC.ExecuteScalar Is Nothing) Then
                Dim BilancioRett As New BilanciRigheRettificate(EnvLocalTmp.Conn, "BilRettificato", False)
                Dim BilancioRettRigheWd As BilanciRigheRettificate

                ' WhereString restricts the source adjusted rows to the source balance before
                ' ImportFrom reads them.
                BilancioRett.WhereString = "BilancioID = " & BilancioID.ToString
                Quale = MsgBox(Msg07, MsgBoxStyle.YesNo + MsgBoxStyle.Question)
                If Quale = MsgBoxResult.Yes Then
                    Dim i As Integer

                    BilancioRettRigheWd = New BilanciRigheRettificate(AppEnv.EnvConnLocal.Conn, "RigheRettificate", False)
                    BilancioRettRigheWd.ImportFrom(BilancioRett)
                    BilancioRettRigheWd.MoveToFirst()
                    For i = 0 To BilancioRettRigheWd.RecordCount - 1

                        ' Only BilancioID is rewritten; account, subaccount and amounts are kept
                        ' from the source.
                        BilancioRettRigheWd.Item("BilancioID") = NewBilancioID
                        BilancioRettRigheWd.GetNextRow()
                    Next
                    BilancioRettRigheWd.Update()
                    'Intercompany
                    'copia righe intercompany
                    T_Sorgente.FromString = "Intercompany"
                    T_Sorgente.FieldsNameList = NewBilancioID.ToString & " AS BilancioID,Conto,SottoConto,TipoConto,AziendaSrcID,AziendaDestID,TipoIntercompany," &
                        "Origine,DiArea,Escludi,Importo,ImportoSD,ImportoRettificheD,ImportoRettificheA,DivisaID,ImportoInValuta,PercCompetenza,DescrRettificaImporto,RettificaImporto"
                    ' Type 1 intercompany rows follow the adjusted rows, matching the SQL branch.
                    T_Sorgente.WhereString = "TipoIntercompany = 1 AND BilancioID = " & BilancioID.ToString
                    T_Destinazione.FromString = "Intercompany"
                    T_Destinazione.AppendFrom(T_Sorgente)
                End If
            End If
        End If

        ' Imposto il parametro del bilancio corrente per leggere negli altri forms il contenuto (aggiornamento e rimetto il bilancio in lettura)
        prvTesteBilancio.Param(0) = PeriodoLavoro
        ' After either branch, prvTesteBilancio is re-read with its first parameter set to the
        ' period given to the copy.
        prvTesteBilancio.GetTable()

    End Sub

    ''' <summary>
    ''' Prints the transcoding report of the current balance. The only parameter passed is the
    ''' company name, and the balance code comes from the current row of prvTesteBilancio.
    ''' </summary>
    Private Sub MITDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MITDB.Click
        'Trascodificata di bilancio
        Dim CRBilancio As CRTrascodifica
        Dim rptForm As frmReportView
        Dim arrParameters As New ArrayList

        arrParameters.Add(New ValueDescriptionItem(Me.AppEnv.EnvAziende.RagioneSociale, "RagioneSociale"))

        ' The wait cursor covers only the data load and is restored before the modal viewer opens.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        CRBilancio = New CRTrascodifica(AppEnv.EnvConnLocal.Conn, "rptTrascodifica", CType(prvTesteBilancio.Item("Codice"), Integer))
        CRBilancio.GetTable()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        rptForm = New frmReportView
        rptForm.rptPath = Application.StartupPath & "\Report"
        rptForm.rptName = "rptTrascodifica.rpt"
        rptForm.rptTable = CRBilancio.GetDataTable
        rptForm.rptParameters = arrParameters
        rptForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' The parameter dialog is shown first, and any result other than OK ends the handler without a
    ''' report.
    ''' </summary>
    Private Sub MIBT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIBT.Click
        Dim RParam As New ParametriReportTrascodifica

        If RParam.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim CRBilancio As CRBilancioTrascodifica
            Dim rptForm As frmReportView
            Dim arrParameters As New ArrayList

            arrParameters.Add(New ValueDescriptionItem(Me.AppEnv.EnvAziende.RagioneSociale, "RagioneSociale"))

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            ' Along with the balance code, the report gets the default translation code
            ' (CodTradDef) and the two exclusion choices made in the dialog.
            CRBilancio = New CRBilancioTrascodifica(AppEnv.EnvConnLocal.Conn, "CRBilTras", CType(prvTesteBilancio.Item("Codice"), Integer),
                                                    CType(prvTesteBilancio.Item("CodTradDef"), Integer),
                                                    RParam.EscludiSottocontiNonCollegati,
                                                    RParam.EscludiSottocontiCollegatiAZero)
            CRBilancio.GetTable()

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

            rptForm = New frmReportView
            rptForm.rptPath = Application.StartupPath & "\Report"
            rptForm.rptName = "rptBilancioTrascodifica.rpt"
            rptForm.rptTable = CRBilancio.GetDataTable
            rptForm.rptParameters = arrParameters
            rptForm.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' The reclassification of a reclassified balance: each line of its source balance with the
    ''' account of the balance it goes to.
    ''' </summary>
    Private Sub MIRiclassifica_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIRiclassifica.Click
        Dim CRRiclass As CRRiclassifica
        Dim rptForm As frmReportView
        Dim arrParameters As New ArrayList

        arrParameters.Add(New ValueDescriptionItem(Me.AppEnv.EnvAziende.RagioneSociale, "RagioneSociale"))
        arrParameters.Add(New ValueDescriptionItem(prvTesteBilancio.Item("DescBilancio"), "DescBilancio"))

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' CInt raises an InvalidCastException on DBNull, so RiclassificaBilSrc must hold a source
        ' balance code on the current row.
        CRRiclass = New CRRiclassifica(AppEnv.EnvConnLocal.Conn, "rptRiclassifica", CInt(prvTesteBilancio.Item("RiclassificaBilSrc")),
                                       CInt(prvTesteBilancio.Item("Codice")), CInt(prvTesteBilancio.Item("CodTradDef")))
        CRRiclass.GetTable()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        rptForm = New frmReportView
        rptForm.rptPath = Application.StartupPath & "\Report"
        rptForm.rptName = "rptRiclassifica.rpt"
        rptForm.rptTable = CRRiclass.GetDataTable
        rptForm.rptParameters = arrParameters
        rptForm.ShowDialog()
    End Sub

    Private Sub miNoteDiBilancio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miNoteDiBilancio.Click
        ' The notes form gets the environment and the current balance code before it opens
        ' modally.
        Dim f As New NoteDiBilancio
        f.AppEnv = AppEnv
        f.BilancioID = prvTesteBilancio("Codice")
        f.ShowDialog()
    End Sub

    ''' <summary>
    ''' The adjustment reports read the companies of the lines (Aziende) in the company database:
    ''' its copy is refreshed from the central one when that changed since the session started.
    ''' </summary>
    Private Sub AggiornaAziendeLocali()
        ' The table is copied only when chkLoadTab returns true; otherwise the existing local copy
        ' is used.
        If AppEnv.EnvTabManager.chkLoadTab(AppObject.TabManager.TabID.Aziende) Then AppEnv.EnvTabManager.CopyTab(AppObject.TabManager.TabID.Aziende)
    End Sub

    ''' <summary>
    ''' Prints the adjustments report. The InfoMsg_3 answer sets OnlyRifer, and the last
    ''' CRRettifiche argument is False, the only difference from MIRI_Click besides the report file.
    ''' </summary>
    Private Sub MIR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIR.Click
        'Rettifiche
        Dim CRRettifiche As CRRettifiche
        Dim arrParameters As New ArrayList
        Dim OnlyRifer As Boolean = False

        ' The refresh comes before the data load, because the report table reads company data from
        ' the local database.
        AggiornaAziendeLocali()
        arrParameters.Add(New ValueDescriptionItem(Me.AppEnv.EnvAziende.RagioneSociale, "RagioneSociale"))
        arrParameters.Add(New ValueDescriptionItem(prvTesteBilancio.Item("DescBilancio"), "DescBilancio"))
        OnlyRifer = (MsgBox(CStr(ResourceMgr.GetObject("InfoMsg_3")), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes)

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        CRRettifiche = New CRRettifiche(AppEnv.EnvConnLocal.Conn, "CRRettifichePerConto",
                                        CType(prvTesteBilancio.Item("Codice"), Integer),
                                        CType(prvTesteBilancio.Item("CodTradDef"), Integer),
                                        OnlyRifer, False)
        CRRettifiche.GetTable()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        ' The data table and parameters go through an Overridable method, so a derived form can
        ' show a different report.
        OpenReportRettifiche(CRRettifiche.GetDataTable, arrParameters)

    End Sub

    Private Sub MIRI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIRI.Click
        'Rettifiche
        Dim CRRettifiche As CRRettifiche
        Dim arrParameters As New ArrayList
        Dim OnlyRifer As Boolean = False

        AggiornaAziendeLocali()
        arrParameters.Add(New ValueDescriptionItem(Me.AppEnv.EnvAziende.RagioneSociale, "RagioneSociale"))
        arrParameters.Add(New ValueDescriptionItem(prvTesteBilancio.Item("DescBilancio"), "DescBilancio"))
        OnlyRifer = (MsgBox(CStr(ResourceMgr.GetObject("InfoMsg_3")), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes)

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' The last argument is True here, against False in MIR_Click, and the result opens
        ' rptRettificheI.rpt.
        CRRettifiche = New CRRettifiche(AppEnv.EnvConnLocal.Conn, "CRRettifichePerConto",
                                        CType(prvTesteBilancio.Item("Codice"), Integer),
                                        CType(prvTesteBilancio.Item("CodTradDef"), Integer),
                                        OnlyRifer, True)
        CRRettifiche.GetTable()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        OpenReportRettificheI(CRRettifiche.GetDataTable, arrParameters)

    End Sub


    ''' <summary>
    ''' The table and parameter list are only read, never reassigned, so ByRef has no effect on the
    ''' caller.
    ''' </summary>
    Protected Overridable Sub OpenReportRettifiche(ByRef RettificheDT As System.Data.DataTable, ByRef Parametri As ArrayList)
        Dim rptForm As frmReportView

        rptForm = New frmReportView
        rptForm.rptPath = Application.StartupPath & "\Report"
        rptForm.rptName = "rptRettifiche.rpt"
        rptForm.rptTable = RettificheDT
        rptForm.rptParameters = Parametri

        rptForm.ShowDialog()
    End Sub

    Protected Overridable Sub OpenReportRettificheI(ByRef RettificheDT As System.Data.DataTable, ByRef Parametri As ArrayList)
        Dim rptForm As frmReportView

        rptForm = New frmReportView
        rptForm.rptPath = Application.StartupPath & "\Report"
        rptForm.rptName = "rptRettificheI.rpt"
        rptForm.rptTable = RettificheDT
        rptForm.rptParameters = Parametri

        rptForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Unlike the other adjustment reports, no question is asked here, and the table gets only the
    ''' balance code and CodTradDef.
    ''' </summary>
    Private Sub MIRC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIRC.Click
        'Rettifiche
        Dim CRRettifichePerConto As CRRettifichePerConto
        Dim arrParameters As New ArrayList

        AggiornaAziendeLocali()
        arrParameters.Add(New ValueDescriptionItem(Me.AppEnv.EnvAziende.RagioneSociale, "RagioneSociale"))
        arrParameters.Add(New ValueDescriptionItem(prvTesteBilancio.Item("DescBilancio"), "DescBilancio"))

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        CRRettifichePerConto = New CRRettifichePerConto(AppEnv.EnvConnLocal.Conn, "CRRettifichePerConto",
                                        CInt(prvTesteBilancio.Item("Codice")),
                                        CInt(prvTesteBilancio.Item("CodTradDef")))
        CRRettifichePerConto.GetTable()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        OpenReportRettifichePerConto(CRRettifichePerConto.GetDataTable, arrParameters)


    End Sub

    Protected Overridable Sub OpenReportRettifichePerConto(ByRef RettifichePerContoDT As System.Data.DataTable, ByRef Parametri As ArrayList)
        Dim rptForm As frmReportView

        rptForm = New frmReportView
        rptForm.rptPath = Application.StartupPath & "\Report"
        rptForm.rptName = "rptRettifichePerConto.rpt"
        rptForm.rptTable = RettifichePerContoDT
        rptForm.rptParameters = Parametri

        rptForm.ShowDialog()
    End Sub


    Protected Overridable Sub MIB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIBilancio.Click


        ' The zoom form is kept in the currZoomStampe field and built fresh on each click before
        ' OpenFormZoomStampe sets it up.
        currZoomStampe = New AppWindows.ZoomForm
        currZoomStampe.Text = Msg08

        OpenFormZoomStampe(currZoomStampe)

    End Sub

    ''' <summary>
    ''' Lists the Nota layouts on the global connection whose CodEntitaColl equals the current
    ''' balance's CodStruttura, with only Descrizione visible. Show is non-modal, so the caller
    ''' returns while the list stays open.
    ''' </summary>
    Protected Sub OpenFormZoomStampe(ByRef currzoomstampe As AppWindows.ZoomForm)

        currzoomstampe.Connection = AppEnv.EnvConnGlobal.Conn
        currzoomstampe.ZoomName = "Layout"
        currzoomstampe.WhereString = "CodEntitaColl = " & prvTesteBilancio.Item("CodStruttura").ToString & _
            " And Tipo = " & AppWindows.ZoomForm.ApertureLayout.Nota

        currzoomstampe.ViewDef = "Nota"
        currzoomstampe.VisibleColumnList = "Descrizione"
        currzoomstampe.Show()
    End Sub

End Class
End Namespace
