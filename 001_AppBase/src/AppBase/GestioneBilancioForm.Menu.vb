' Gathers the form's menu and selection handlers for a balance. They produce a Word document from
' a layout template, delete a balance's transcoding, and export the balance as fixed-width text,
' an Excel sheet, a data file or an XBRL instance. Other handlers switch the generation mode and
' create a reclassified balance from a chosen reclassification. Each handler works on the current
' row of prvTesteBilancio, so the grid's focused row decides which balance is affected.
' CurrOrigine and CurrTipoGenerazione are set by the mode menu items, and SetToolBar keeps the
' buttons in step with the Origine of the focused row.
Imports AppObject
Imports AppObject.Analizzatore
Imports AppDBBaseClass

Imports System.IO
Imports System.Windows.Forms
Imports System.Resources

Imports AppComponents
Imports AppWindows

Imports ImpExpData
Imports AppDb
Imports DevExpress.XtraGrid
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Text

Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Base
Imports CrystalDecisions.Shared
Imports CrystalDecisions
Namespace AppBase
Partial Public Class GestioneBilancioForm
    Inherits AppWindows.SinglePageForm



#Region " Gestione del layout dei documenti "
    ''' <summary>
    ''' Runs when a layout is picked from the print zoom. Nothing happens unless the user confirms
    ''' the layout options dialog, and a document that fails to open in ToWord stops the handler
    ''' before any folder is created.
    ''' </summary>
    Private Sub currZoomStampe_SelectedRow(ByVal RowSelected As System.Data.DataRow) Handles currZoomStampe.SelectedRow
        Dim ParLayout As ParametriLayout = CreateParametriLayoutForm()
        Dim NomeCartella As String
        Dim CodiceBilancio As Integer
        Dim Periodo As Integer
        If ParLayout.ShowDialog = DialogResult.OK Then
            Dim Word As New ToWord(AppEnv.Path + Me.currZoomStampe.RowSelected.Item("NomeFile"))

            If Word.DocumentError Then Exit Sub

            ' The template folder is per company, while the output goes one level deeper into a
            ' per-period subfolder.
            NomeCartella = "\Documenti\" & prvAziende.Item("CodAzienda")

            CodiceBilancio = AppEnv.EnvPeriodi.Esercizio
            Periodo = AppEnv.EnvPeriodi.Mese

            ' The subfolder name is the Esercizio, a space and the month padded to two digits, so
            ' an Esercizio of 12 and a Mese of 3 give "12 03".
            Dim NomeSottocartella As String = "\Documenti\" & prvAziende.Item("CodAzienda") & "\" & CodiceBilancio.ToString & " " & Periodo.ToString.PadLeft(2, "0")

            Cursor.Current = Cursors.WaitCursor

            Word.ShowWaitForm()

            Word.AppEnv = AppEnv

            ' Every option chosen in the dialog is copied onto the ToWord object before
            ' PrepareToWord runs, so they are in place when the data is prepared.
            Word.TipoNota = AppDBBaseClass.Nota.TipoNota.Locale
            Word.TestaBilancioColl = Me.prvTesteBilancio.GetCurrentRow
            Word.TipoBilRif = ParLayout.CategoriaBilancio
            Word.DivisaTabRif = ParLayout.TipoImporto
            Word.EscludiCommenti = ParLayout.EscludiCommenti
            Word.EscludiSottoconti = ParLayout.EscludiSottoconti
            Word.EscludiSottocontiAZero = ParLayout.EscludiSottocontiAZero
            Word.EscludiContiAZero = ParLayout.EscludiContiAZero
            Word.EscludiSoloContiConTuttiSottocontiAZero = ParLayout.EscludiSoloContiConTuttiSottocontiAZero
            Word.VisualizzaGenerazione = ParLayout.VisualizzaGenerazione
            Word.FormatoTabellePredefinito = ParLayout.FormatoTabellePredefinito
            Word.OrientamentoOrizzontale = ParLayout.OrientamentoOrizzontale

            ' CreateDirectory does nothing if the folder already exists, and it creates any
            ' missing parent folders, so the output path is always valid before RtfToWord writes
            ' to it.
            Directory.CreateDirectory(AppEnv.Path & NomeSottocartella)

            ' The progress bar is set to 10 before the data is prepared and to 40 before the
            ' document is built.
            Word.SetWaitFormProgressBar(10)
            Word.PrepareToWord(AppObject.CategoriaBilancio.BILANCIO, AppObject.Analizzatore.TipiImporto.PRIMA_DIVISA)
            Word.SetWaitFormProgressBar(40)
            ' The output file is named "DescBilancio (Codice).Doc" after the current balance and
            ' is built from Layout.Dot in the company folder. The last argument is True only when
            ' VisualizzaGenerazione is "T".
            Word.RtfToWord(AppEnv.Path & NomeCartella & "\Layout.Dot", AppEnv.Path & NomeSottocartella & "\" & Me.prvTesteBilancio.Item("DescBilancio") & " (" & Me.prvTesteBilancio.Item("Codice").ToString & ").Doc", IIf(Word.VisualizzaGenerazione = "T", True, False))

            Cursor.Current = Cursors.Default
        End If

    End Sub

#End Region

#Region "Opzioni di menu per import/export/copia e cancellazione trascodifiche"

    Private Sub WaitMsg()
        Dim WaitForm As New System.Windows.Forms.Form
        WaitForm.StartPosition = FormStartPosition.CenterScreen
        WaitForm.Show()
    End Sub

    ''' <summary>
    ''' Overridable, so a derived form can supply a layout dialog for another balance category. The
    ''' base version always asks for CategoriaBilancio.BILANCIO in the environment's language.
    ''' </summary>
    Protected Overridable Function CreateParametriLayoutForm() As ParametriLayout
        Return New ParametriLayout(AppEnv.EnvLanguage, CategoriaBilancio.BILANCIO)
    End Function

    ''' <summary>
    ''' Deletes the transcoding of the selected balance after the user confirms. A balance whose
    ''' BloccaBilancio is "T" is refused with Msg10 before the question is asked.
    ''' </summary>
    Private Sub MICancellaTrascodifica_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MICancellaTrascodifica.Click
        ' Appending "" turns a DBNull flag into an empty string, so a null BloccaBilancio counts
        ' as not blocked.
        If prvTesteBilancio.Item("BloccaBilancio") & "" = "T" Then
            MsgBox(Msg10, MsgBoxStyle.Information)
            Exit Sub
        End If
        If MsgBox(ResourceMgr.GetObject("InfoMsg_4"), MsgBoxStyle.YesNo + MsgBoxStyle.Question, Nothing) = MsgBoxResult.Yes Then

            ' The object is built for the statement selected now, the one the question asks about.
            prvTrascodifica = New TrascodificaValorizzata(AppEnv.EnvConnLocal.Conn, "CancellaTrascodifica", prvTesteBilancio.Item("Codice"))
            prvTrascodifica.Cancella()
        End If
    End Sub

    ''' <summary>
    ''' Exports the current balance in the format picked by the dialog's filter index. The dialog
    ''' opens in the same per-company, per-period folder that the Word output uses.
    ''' </summary>
    Private Sub MIEsporta_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIEsporta.Click
        Dim FileDlg As New System.Windows.Forms.SaveFileDialog
        FileDlg.Filter = "File Testo (*.txt)|*.txt|Microsoft Excel (*.xls)|*.xls|File XML (*.xml)|*.xml"
        Dim NomeCartella As String = "\Documenti\" & AppEnv.EnvAziende.CodAzienda & "\" & AppEnv.EnvPeriodi.Esercizio.ToString & " " & AppEnv.EnvPeriodi.Mese.ToString.PadLeft(2, "0")
        FileDlg.InitialDirectory = AppEnv.Path & NomeCartella
        FileDlg.RestoreDirectory = True

        If FileDlg.ShowDialog() = DialogResult.OK Then

            Cursor.Current = Cursors.WaitCursor

            Dim Report As New ReportDocument

            ' The export rows come from the balance code and its default translation code.
            ' GetTable loads them, and the text case then walks them with NoMoreRows and
            ' GetNextRow.
            Dim prov As New EsportaBilancio(AppEnv.EnvConnLocal.Conn, "EsportaBilancio", prvTesteBilancio.Item("Codice"), prvTesteBilancio.Item("CodTradDef"))

            prov.GetTable()

            Select Case FileDlg.FilterIndex
                Case 1
                    Dim File As New StreamWriter(FileDlg.FileName)
                    Dim Riga As String = ""
                    While Not prov.NoMoreRows
                        ' Each line has fixed-width columns separated by single spaces. The
                        ' external account is padded to 20 characters, the account to 6, the
                        ' subaccount to 3 and the description to 100, and the two amounts are
                        ' right-aligned in 20. PadRight and PadLeft never cut a longer value, so
                        ' an over-long field shifts every column after it.
                        Riga = prov.Item("ContoEsterno").ToString.PadRight(20, " ") & " " & prov.Item("Conto").ToString.PadRight(6, " ") & " " & prov.Item("Sottoconto").ToString.PadRight(3, " ") & " " & RemoveCRLF(prov.Item("Descrizione").ToString).PadRight(100, " ") & " " & prov.Item("Importo").ToString.PadLeft(20, " ") & " " & prov.Item("ImportoSD").ToString.PadLeft(20, " ")

                        File.WriteLine(Riga)
                        prov.GetNextRow()
                    End While

                    File.Close()
                Case 2
                    Dim Foglio As String
                    ' The sheet name is the balance description cut to its first 32 characters, so
                    ' a 40-character description keeps characters 1 to 32.
                    If CType(prvTesteBilancio.Item("DescBilancio"), String).Length > 32 Then
                        Foglio = CType(prvTesteBilancio.Item("DescBilancio"), String).Substring(0, 32)
                    Else
                        Foglio = prvTesteBilancio.Item("DescBilancio")
                    End If

                    Dim Riga As New ToExcelFile
                    ' Only the listed columns go to the sheet, in this order.
                    Riga.ExportDataTable(prov.GetDataTable, "Conto,Sottoconto,Descrizione,Importo,ImportoSD", Foglio, FileDlg.FileName)

                Case 3
                    Dim ImpExpBil As New ImportaEsportaBilanci(AppEnv)
                    ' Answering Yes to Msg09 exports all information; No exports the balance
                    ' alone.
                    Dim Errore As Integer = MsgBox(ResourceMgr.GetObject("Msg09"), MsgBoxStyle.YesNo + MsgBoxStyle.Information)

                    If Errore = MsgBoxResult.Yes Then
                        'All
                        ImpExpBil.EsportaBilancio(FileDlg.FileName, prvTesteBilancio.Item("Codice"), ImportaEsportaBilanci.TipiInfoBilancio.Tutte)
                    Else
                        'Solo bilancio
                        ImpExpBil.EsportaBilancio(FileDlg.FileName, prvTesteBilancio.Item("Codice"), ImportaEsportaBilanci.TipiInfoBilancio.Bilancio)
                    End If


                Case 4
                    'XBRL
                    Dim ImpExpXbrl As New ImportaEsportaBilanci(AppEnv)
                    ImpExpXbrl.EsportaBilancio(FileDlg.FileName, prvTesteBilancio.Item("Codice"), ImportaEsportaBilanci.TipiInfoBilancio.XBRL)


            End Select
            Cursor.Current = Cursors.Default
            ' InfoMsg_5 is shown once the chosen case has run, whichever export it was.
            MsgBox(ResourceMgr.GetObject("InfoMsg_5"))
        End If
    End Sub

    ''' <summary>
    ''' Removes one trailing CR or LF character, not both. For a value ending in CR LF only the LF
    ''' goes, because the value ends with LF, so the CR stays.
    ''' </summary>
    Private Function RemoveCRLF(ByVal Stringa As String) As String
        If Stringa.EndsWith(ControlChars.Cr) Then
            Return Stringa.Remove(Stringa.LastIndexOf(ControlChars.Cr), 1)
        ElseIf Stringa.EndsWith(ControlChars.Lf) Then
            Return Stringa.Remove(Stringa.LastIndexOf(ControlChars.Lf), 1)
        End If
        Return Stringa
    End Function

    ''' <summary>
    ''' Scans back from the end to the last backslash and returns what follows it. "C:\a\b.txt"
    ''' gives "b.txt", and a string with no backslash is returned whole.
    ''' </summary>
    Private Function GetFileName(ByVal File As String) As String
        Dim myStringBuilder As New StringBuilder(File)
        Dim i As Integer = myStringBuilder.Length
        Do While i > 0 AndAlso myStringBuilder.Chars(i - 1) <> "\"
            i = i - 1
        Loop

        Return myStringBuilder.Remove(0, i).ToString
    End Function

    Private Function GetFilePath(ByVal File As String) As String
        ' Whatever GetFileName does not return, so "C:\a\b.txt" gives "C:\a\" with its trailing
        ' backslash.
        Return File.Substring(0, File.Length - GetFileName(File).Length)
    End Function

    ''' <summary>
    ''' Checks the item and makes it the default item, which shows it in bold, or clears both. The
    ''' four mode handlers below use this so that exactly one mode item is marked.
    ''' </summary>
    Private Sub SetMenuItem(ByRef MenuItem As System.Windows.Forms.MenuItem, ByVal Value As Boolean)
        MenuItem.Checked = Value
        MenuItem.DefaultItem = Value
    End Sub

    ''' <summary>
    ''' Selects the composed balance mode. Each of the four mode handlers clears the other three
    ''' items, marks its own, and sets the origin and generation type used by later generation.
    ''' </summary>
    Private Sub MIFalgBilAgg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIFalgBilAgg.Click
        SetMenuItem(MIFalgBil, False)
        SetMenuItem(MIImportaBil, False)
        SetMenuItem(MIFlagBilRicl, False)
        SetMenuItem(MIFalgBilAgg, True)

        CurrOrigine = Origine.Bilancio_Composto
        CurrTipoGenerazione = TipoGenerazione.Bilancio
    End Sub

    ''' <summary>
    ''' A reclassified balance is the only mode that pairs its origin with
    ''' TipoGenerazione.Riclassifica.
    ''' </summary>
    Private Sub MIFalgBilRicl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIFlagBilRicl.Click
        SetMenuItem(MIFalgBil, False)
        SetMenuItem(MIImportaBil, False)
        SetMenuItem(MIFalgBilAgg, False)
        SetMenuItem(MIFlagBilRicl, True)

        CurrOrigine = Origine.Bilancio_Riclassificato
        CurrTipoGenerazione = TipoGenerazione.Riclassifica
    End Sub

    Private Sub MIFalgBil_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIFalgBil.Click
        SetMenuItem(MIFalgBilAgg, False)
        SetMenuItem(MIImportaBil, False)
        SetMenuItem(MIFlagBilRicl, False)
        SetMenuItem(MIFalgBil, True)

        CurrOrigine = Origine.Bilancio
        CurrTipoGenerazione = TipoGenerazione.Bilancio
    End Sub

    Private Sub MIImportaBil_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIImportaBil.Click
        SetMenuItem(MIFalgBil, False)
        SetMenuItem(MIFalgBilAgg, False)
        SetMenuItem(MIFlagBilRicl, False)
        SetMenuItem(MIImportaBil, True)

        CurrOrigine = Origine.Bilancio_Importato
        CurrTipoGenerazione = TipoGenerazione.Importa_Bilancio
    End Sub

    ''' <summary>
    ''' On each change of the focused balance, the XBRL item and the toolbar are refreshed from that
    ''' balance's row.
    ''' </summary>
    Private Sub wView_FocusedRowChanged(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles wView.FocusedRowChanged
        MIBilancioXBRL.Enabled = IsBilancioXBRL()
        SetToolBar(prvTesteBilancio.Item("Origine"))
    End Sub

    ''' <summary>
    ''' True when the current balance can be exported as XBRL: a plain or reclassified balance
    ''' whose structure has a taxonomy, with the Tassonomie_XBRL menu entry enabled.
    ''' </summary>
    Private Function IsBilancioXBRL() As Boolean
        Dim rstVal As Boolean = False
        Dim Key(0) As Object
        Dim Orig As Object = prvTesteBilancio("Origine")

        ' As in SetToolBar, a DBNull Origine is a plain balance.
        If Orig Is DBNull.Value Then Orig = Origine.Bilancio
        ' Only these two origins can qualify, so composed and imported balances always give False.
        If Orig = Origine.Bilancio_Riclassificato Or Orig = Origine.Bilancio Then
            Key(0) = prvTesteBilancio("CodStruttura")
            ' Looks up the balance's structure. If SeekRow finds no row, GetCurrentRow is Nothing
            ' and rstVal stays False.
            prvStrutture.SeekRow(Key)
            If prvStrutture.GetCurrentRow IsNot Nothing Then
                rstVal = Not IsDBNull(prvStrutture("CodTassonomia"))
            End If
            ' The structure test is combined with BilancioXBRL, so a structure with a taxonomy
            ' still gives False while that flag is off.
            rstVal = rstVal And BilancioXBRL
        End If

        Return rstVal
    End Function

    ''' <summary>
    ''' The balance as an XBRL instance, as the adjusted balance exports it: its accounts and those
    ''' of the default balance of its structure and type in the previous period, on the taxonomy of
    ''' its structure, with the company's master data and, if chosen, its XBRL notes.
    ''' </summary>
    Private Sub MIBilancioXBRL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIBilancioXBRL.Click
        Dim fileDialog As New SaveFileDialog
        fileDialog.Filter = "Formato XBRL (*.xbrl)|*.xbrl"
        fileDialog.InitialDirectory = AppEnv.Path & "\Documenti\" & AppEnv.EnvAziende.CodAzienda & "\" & AppEnv.EnvPeriodi.Esercizio.ToString & " " & AppEnv.EnvPeriodi.Mese.ToString.PadLeft(2, "0")
        fileDialog.RestoreDirectory = True
        If fileDialog.ShowDialog() <> DialogResult.OK Then Exit Sub

        Dim IstanzaXBRL As New xbrl()
        ' The two answers are asked before any data is read. The first one also decides which
        ' currency's symbol and decimals are used further down.
        IstanzaXBRL.SecondaDivisa = MessageBox.Show("Esportare il bilancio nella seconda divisa?", "Esportazione XBRL", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes
        IstanzaXBRL.NotaIntegrtiva = MessageBox.Show("Esportare la nota integrativa?", "Esportazione XBRL", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes

        ' The current period's accounts become RigheConti_A, and those of the previous period's
        ' balance become RigheConti_B.
        Dim RigheBil As New DEBilanciConti(AppEnv.EnvConnLocal.Conn, "Conti", prvTesteBilancio("Codice"), prvTesteBilancio("CodTradDef"), Nothing)
        RigheBil.GetTable()

        ' The previous period's default balance of the same scope, structure and type; without it
        ' the user may go on with no figures of that year.
        Dim TestaBilPrec As New AppDBBaseClass.BilanciTeste(AppEnv.EnvConnLocal.Conn, "BilanciTestePrec", AppEnv.EnvPeriodi.PeriodoID("B"))
        ' The previous period's balance heads are filtered in memory by scope, consolidation and
        ' holding through DeterminaFiltroBilancio, then by the same structure and type, and only
        ' the default one qualifies. If several match, the first is used.
        TestaBilPrec.Ambito = prvTesteBilancio("Ambito")
        TestaBilPrec.GetTable()
        Dim Rows() As DataRow = TestaBilPrec.GetDataTable.Select(AppObject.Analizzatore.DeterminaFiltroBilancio(CInt(prvTesteBilancio("Ambito")), prvTesteBilancio("PerConsolidare") & "", prvTesteBilancio("CodHolding")) _
                                & " And CodStruttura=" & prvTesteBilancio("CodStruttura") & " And Tipo='" & prvTesteBilancio("Tipo") & "' And Predefinito = 'T'")
        Dim ConPrecRow As DEBilanciConti
        If Rows.Length > 0 Then
            ConPrecRow = New DEBilanciConti(AppEnv.EnvConnLocal.Conn, "Conti", Rows(0)("Codice"), Rows(0)("CodTradDef"), Nothing)
        Else
            If MessageBox.Show("Attenzione, bilancio periodo precedente non trovato. Continuare?", "Esportazione XBRL", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then Exit Sub
            ' When the user goes on without a previous balance, the accounts are read with -1 as
            ' both the balance code and the translation code.
            ConPrecRow = New DEBilanciConti(AppEnv.EnvConnLocal.Conn, "Conti", -1, -1, Nothing)
        End If
        ConPrecRow.GetTable()

        ' The same Periodi object is read twice. First it reads the balance's own period for the A
        ' dates, then, with its parameter changed, the previous period "B" for the B dates.
        Dim currPeriodo As New AppDBBaseClass.Periodi(AppEnv.EnvConnGlobal.Conn, "periodi", CInt(prvTesteBilancio("Periodo")), 0)
        currPeriodo.GetTable()
        IstanzaXBRL.period_A = DateValue(currPeriodo("DataFine")).ToString("dd-MM-yyyy")
        IstanzaXBRL.AData_A = DateValue(currPeriodo("DataFine")).ToString("yyyy-MM-dd")
        ' The start date is one year before the end date plus one day, so a period ending on 30
        ' June starts on 1 July of the year before.
        IstanzaXBRL.DaData_A = DateValue(currPeriodo("DataFine")).AddYears(-1).AddDays(1).ToString("yyyy-MM-dd")
        currPeriodo.Param(0) = AppEnv.EnvPeriodi.PeriodoID("B")
        currPeriodo.GetTable()
        IstanzaXBRL.period_B = DateValue(currPeriodo("DataFine")).ToString("dd-MM-yyyy")
        IstanzaXBRL.AData_B = DateValue(currPeriodo("DataFine")).ToString("yyyy-MM-dd")
        IstanzaXBRL.DaData_B = DateValue(currPeriodo("DataFine")).AddYears(-1).AddDays(1).ToString("yyyy-MM-dd")

        ' The company's row is read to get its Stato value, which becomes AziendaId.
        Dim currAzienda As New AppDBBaseClass.Aziende(AppEnv.EnvConnGlobal.Conn, "AziendeXBRL")
        currAzienda.WhereString = "Codice = ?"
        currAzienda.Param(0) = AppEnv.EnvAziende.AziendaCorrente
        currAzienda.GetTable()

        ' The taxonomy of the structure, then the master data taxonomy of its version.
        prvStrutture.SeekRow(New Object() {prvTesteBilancio("CodStruttura")})
        Dim CodTassonomia As Object = prvStrutture("CodTassonomia")
        Dim currTassonomia As New AppDBBaseClass.XBRLTassonomieTeste(AppEnv.EnvConnGlobal.Conn, "TassonomieTeste")
        currTassonomia.WhereString = "Codice = ?"
        currTassonomia.Param(0) = CodTassonomia
        currTassonomia.GetTable()
        ' Both namespaces end in the taxonomy's release date in yyyy-MM-dd form, and the typed one
        ' puts Tipo and a slash before the date.
        IstanzaXBRL.ns_itcc_bilancio = currTassonomia("NameSpace").ToString & DateValue(currTassonomia("DataRilascio")).ToString("yyyy-MM-dd")
        IstanzaXBRL.ns_itcc_bilancio_tipo = currTassonomia("NameSpace").ToString & currTassonomia("Tipo").ToString & "/" & DateValue(currTassonomia("DataRilascio")).ToString("yyyy-MM-dd")
        IstanzaXBRL.ns_unit = "http://www.xbrl.org/2003/" & currTassonomia("Unit").ToString
        IstanzaXBRL.xsd_FileName = currTassonomia("NomeFileSchema")
        IstanzaXBRL.TassonomiaBilancio = currTassonomia("Tassonomia")
        IstanzaXBRL.TassonomiaBilancioTipo = currTassonomia("Tassonomia").ToString & "-" & currTassonomia("Tipo").ToString
        IstanzaXBRL.TassonomiaUnit = currTassonomia("Unit")
        ' Param(0) takes Versione from the row still loaded before GetTable replaces it. After the
        ' query, currTassonomia holds the master data taxonomy of the same version, and its Codice
        ' is used below.
        currTassonomia.WhereString = "Versione = ? AND TipoDati = ?"
        currTassonomia.Param(0) = currTassonomia("Versione")
        currTassonomia.Param(1) = AppDBBaseClass.XBRLTassonomieTeste.TipoDati.Dati_Anagrafici
        currTassonomia.GetTable()

        Dim currDatiAnagrafici As New AppDBBaseClass.XBRLTassonomieDatiAnagrafici(AppEnv.EnvConnGlobal.Conn, "TassonomieDatiAnagrafici", CType(currTassonomia("Codice"), Integer))
        currDatiAnagrafici.GetTable()
        Dim currTassonomieRighe As New AppDBBaseClass.XBRLTassonomieRighe(AppEnv.EnvConnGlobal.Conn, "TassonomieRighe")
        ' Rows of both the balance taxonomy and the master data taxonomy are loaded together into
        ' one table.
        currTassonomieRighe.WhereString = "Codice = ? or Codice = ?"
        currTassonomieRighe.Param(0) = CodTassonomia
        currTassonomieRighe.Param(1) = currTassonomia("Codice")
        currTassonomieRighe.GetTable()

        ' The XBRL notes of the balance on the notes taxonomy of its structure.
        Dim CodTassonomiaNI As Integer = AppDBBaseClass.StruttureTeste.GetCodTassonomiaNI(AppEnv.EnvConnGlobal.Conn, prvTesteBilancio("CodStruttura"))
        Dim currTassonomieRigheNI As New AppDBBaseClass.XBRLTassonomieRigheNI(AppEnv.EnvConnGlobal.Conn, "TassonomieRigheNI")
        currTassonomieRigheNI.WhereString = "Codice = ?"
        currTassonomieRigheNI.Param(0) = CodTassonomiaNI
        currTassonomieRigheNI.GetTable()
        Dim currXBRLRigheNI As New AppDBBaseClass.XBRLNotaRighe(AppEnv.EnvConnLocal.Conn, "XBRLNotaRighe", AppEnv.EnvConnGlobal.Conn)
        ' Only notes of the Introduzione, Commento or Cella type that have non-empty content on
        ' the notes taxonomy are read for the balance's XBRL note.
        currXBRLRigheNI.WhereString = "NotaID = ? AND CodTassonomia = ? AND TipoTassonomia IN ('Introduzione', 'Commento', 'Cella') AND NOT Contenuto IS NULL AND Contenuto <> ''"
        currXBRLRigheNI.Param(0) = AppDBBaseClass.Nota.GetCodNotaXBRL(AppEnv.EnvConnLocal.Conn, prvTesteBilancio("Codice"))
        currXBRLRigheNI.Param(1) = CodTassonomiaNI
        currXBRLRigheNI.GetTable()

        IstanzaXBRL.RigheConti_A = RigheBil.GetDataTable
        IstanzaXBRL.RigheConti_B = ConPrecRow.GetDataTable
        IstanzaXBRL.TassonomieRighe = currTassonomieRighe.GetDataTable
        IstanzaXBRL.AziendaId = currAzienda("Stato").ToString
        IstanzaXBRL.DatiAnagrafici = currDatiAnagrafici.GetDatiAzienda(AppEnv.EnvAziende.AziendaCorrente)
        IstanzaXBRL.TassonomieRigheNI = currTassonomieRigheNI.GetDataTable
        IstanzaXBRL.RigheNI = currXBRLRigheNI.GetDataTable

        ' The unit is the symbol of the exported currency, "eur" when it has none.
        Dim Simbolo As Object = prvDivise.SelectRow("Codice = '" & prvTesteBilancio(IIf(IstanzaXBRL.SecondaDivisa, "CodSecondaDivisa", "CodPrimaDivisa")) & "'")(0)("Simbolo")
        IstanzaXBRL.UnitId = IIf(CStr(Simbolo & "") <> "", Simbolo & "", "eur")
        ' Decimals follow the same choice, using the account-level decimals of the second or the
        ' first currency.
        IstanzaXBRL.Decimali = CInt(IIf(IstanzaXBRL.SecondaDivisa, prvTesteBilancio("DecimaliContoSD"), prvTesteBilancio("DecimaliContoPD")))

        ' Everything createXBRL uses is assigned above, so this call has to stay last.
        IstanzaXBRL.createXBRL(fileDialog.FileName)
    End Sub

    ''' <summary>
    ''' Shows the buttons that fit the balance's Origine. DBNull is treated as 0, the plain balance.
    ''' A value outside 0 to 3 leaves the buttons as they were, but it still updates MIRiclassifica.
    ''' </summary>
    Public Sub SetToolBar(ByVal Value As Object)
        If Value Is DBNull.Value Then
            Value = 0
        End If
        ' Only a reclassified balance has a reclassification to print.
        Me.MIRiclassifica.Enabled = (Value = Origine.Bilancio_Riclassificato)
        Select Case Value
            Case 0
                'Bilancio
                Me.btnTrascodifica.Visible = True
                Me.btnDatiBilancio.Visible = True

                Me.btnAggregato.Visible = False
                Me.btnRiclassifica.Visible = False
            Case 1
                'Bilancio Aggregato
                Me.btnDatiBilancio.Visible = False
                Me.btnTrascodifica.Visible = False

                Me.btnAggregato.Visible = True
                Me.btnRiclassifica.Visible = False
            Case 2
                'Bilancio Riclassificato
                Me.btnDatiBilancio.Visible = False
                Me.btnTrascodifica.Visible = False

                Me.btnAggregato.Visible = False
                Me.btnRiclassifica.Visible = True
            Case 3
                'Bilancio importato
                Me.btnDatiBilancio.Visible = False
                Me.btnTrascodifica.Visible = False

                Me.btnAggregato.Visible = False
                Me.btnRiclassifica.Visible = False

        End Select

    End Sub
#End Region


    ''' <summary>
    ''' Tells whether a default balance with the given structure and type already exists among the
    ''' loaded heads. Of the four filters, chosen by scope 0 or not and by PerConsolidare, only the
    ''' plain study filter counts null Ambito and null PerConsolidare as 0 and 'F'. The
    ''' consolidating filters also require the current holding.
    ''' </summary>
    Protected Overridable Function ChkPredefinitoRiclassificato(ByVal CodiceStruttura As Integer, ByVal Tipo As Integer, ByVal Ambito As Integer, ByVal PerConsolidare As Boolean, ByVal TesteBilanci As BilanciTeste) As Boolean
        Dim TestePredefinito() As DataRow
        If Ambito = 0 Then
            'Ambito di studio
            If Not PerConsolidare Then
                'Bilancio di Studio
                TestePredefinito = TesteBilanci.GetDataTable.Select("(Ambito = 0 OR Ambito IS NULL) AND (PerConsolidare = 'F' OR PerConsolidare IS NULL) AND Predefinito = 'T' AND CodStruttura = " & CodiceStruttura.ToString & " AND Tipo = " & Tipo.ToString)
            Else
                '****************************************************************
                'Bilancio di Consolidamento
                '****************************************************************
                TestePredefinito = TesteBilanci.GetDataTable.Select("Ambito = 0 AND PerConsolidare = 'T' AND CodHolding = " & AppEnv.EnvHolding.HoldingCorrente.ToString & " AND Predefinito = 'T' AND CodStruttura = " & CodiceStruttura.ToString & " AND Tipo = " & Tipo.ToString)
            End If
        Else
            'Ambito di consolidamento
            If Not PerConsolidare Then
                'Bilancio di Studio
                TestePredefinito = TesteBilanci.GetDataTable.Select("Ambito = 1 AND (PerConsolidare = 'F' OR PerConsolidare IS NULL) AND Predefinito = 'T' AND CodStruttura = " & CodiceStruttura.ToString & " AND Tipo = " & Tipo.ToString)
            Else
                TestePredefinito = TesteBilanci.GetDataTable.Select("Ambito = 1 AND PerConsolidare = 'T' AND CodHolding = " & AppEnv.EnvHolding.HoldingCorrente.ToString & " AND Predefinito = 'T' AND CodStruttura = " & CodiceStruttura.ToString & " AND Tipo = " & Tipo.ToString)
            End If
        End If
        Return TestePredefinito.Length > 0
    End Function

    ''' <summary>
    ''' Always checks the plain study case, with scope 0 and not for consolidation, whatever the
    ''' source balance's own scope is.
    ''' </summary>
    Protected Overridable Function GetPredefinitoRiclassificato(ByVal CodiceStruttura As Integer, ByVal Tipo As Integer, ByVal TesteBilanci As BilanciTeste) As Boolean
        Return ChkPredefinitoRiclassificato(CodiceStruttura, Tipo, 0, False, TesteBilanci)
    End Function

    '****************************************************************
    'Gestione del bilancio riclassificato
    '****************************************************************
#Region "Riclassifica Bilancio"

    ''' <summary>
    ''' Creates a new reclassified balance from the current balance and the reclassification picked
    ''' in the zoom. The steps are a new code from counter 6, a head row copied by INSERT ...
    ''' SELECT, the balance rows, and then the reclassification data.
    ''' </summary>
    Private Sub RiclassificheZoom_SelectedRow(ByVal RowSelected As System.Data.DataRow) Handles currZoomRiclassifiche.SelectedRow
        Dim CodRiclassifica As Integer
        Dim TipoCE As Integer = 0
        Dim TipoTrad As Integer = 1
        Dim Descrizione As String
        Dim Predefinito As Boolean = False
        Cursor.Current = Cursors.WaitCursor

        'Genera un nuovo bilancio riclassificato copiando la struttura del bilancio selezionato

        Dim Contatore As New AppDBBaseClass.Contatore(AppEnv.EnvConnGlobal.Conn, "Contatori")
        Contatore.GetCounter(6)

        CodRiclassifica = Contatore.GetCounterValue(1)

        ' Columns of the zoom row used here, by position: 0 is the reclassification code, 3 the
        ' structure, 4 and 5 go into the description, and 6 is a "T" flag.
        Dim CodStruttura As Integer = RowSelected.Item(3)

        Dim StruttureTeste As New AppDBBaseClass.StruttureTeste(AppEnv.EnvConnGlobal.Conn, "StruttureTeste")
        StruttureTeste.WhereString = "Codice = " & CodStruttura
        StruttureTeste.GetTable()


        ' If the structure is not found, the defaults of translation 1 and TipoCE 0 stay.
        If StruttureTeste.RecordCount > 0 Then
            TipoTrad = StruttureTeste.Item("CodTradDef")
            TipoCE = StruttureTeste.Item("TipoCE")
        End If

        ' All heads of the current period are loaded first, so that the default check sees every
        ' balance before this object is narrowed to the new code.
        Dim TesteBilanci As New BilanciTeste(AppEnv.EnvConnLocal.Conn, "BilanciTeste", AppEnv.EnvPeriodi.PeriodoID)
        TesteBilanci.GetTable()

        Predefinito = GetPredefinitoRiclassificato(CodStruttura, prvTesteBilancio.Item("Tipo"), TesteBilanci)


        Descrizione = prvTesteBilancio.Item("DescBilancio") & " (" & RowSelected.Item(4) & " - " & RowSelected.Item(5) & ")"
        ' A description longer than 100 characters is cut to 99, so 120 characters become 99. The
        ' quotes are doubled only after the cut, because the string is put straight into the SQL
        ' text as a literal.
        If Descrizione.Length > 100 Then
            Descrizione = Descrizione.Substring(0, 99)
        End If

        Descrizione = Descrizione.Replace("'", "''")

        Dim Comm As New AppDb.AppDbCommand(AppEnv.EnvConnLocal.Conn.ProviderType)
        Comm.Connection = AppEnv.EnvConnLocal.Conn
        ' With flag "T" in column 6, the SELECT fills both the first and the second currency
        ' columns of the new head from the source's second currency columns. Otherwise each is
        ' copied from its own column.
        If RowSelected.Item(6) & "" = "T" Then
            Comm.CommandText = "INSERT INTO BilanciTeste (Codice, DescBilancio, CodStruttura, TipoCE, CodTradDef, Tipo, Periodo, " & _
                               "CodPrimaDivisa, ArrotondaPD, DecimaliContoPD, DecimaliSottocontoPD, " & _
                               "CodSecondaDivisa, ArrotondaSD, DecimaliContoSD, DecimaliSottocontoSD, " & _
                               "DivisaPercRif, DecimaliPerc, Intercompany, SommaIntercompany, Predefinito, " & _
                               "Origine, CodHolding, Ambito, PerConsolidare, RiclassificaBilSrc, CodRiclassifica) " & _
                               "SELECT " & _
                               CodRiclassifica & " AS Codice, " & _
                               "'" & Descrizione & "' AS DescBilancio, " & _
                               CodStruttura.ToString & " AS CodStruttura, " & _
                               TipoCE.ToString & " AS TipoCE, " & _
                               TipoTrad.ToString & " AS CodTradDef, Tipo, Periodo, " & _
                               "CodSecondaDivisa, ArrotondaSD, DecimaliContoSD, DecimaliSottocontoSD, " & _
                               "CodSecondaDivisa, ArrotondaSD, DecimaliContoSD, DecimaliSottocontoSD, " & _
                               "DivisaPercRif, DecimaliPerc, Intercompany, SommaIntercompany, " & _
                               "'" & IIf(Predefinito, "F", "T") & "' AS Predefinito, " & _
                               Origine.Bilancio_Riclassificato & " AS Origine, CodHolding, Ambito, PerConsolidare, " & _
                               prvTesteBilancio.Item("Codice").ToString & " AS RiclassificaBilSrc, " & _
                               RowSelected.Item(0).ToString & " AS CodRiclassifica " & _
                               "FROM BilanciTeste WHERE Codice = " & prvTesteBilancio.Item("Codice").ToString
        Else
            Comm.CommandText = "INSERT INTO BilanciTeste (Codice, DescBilancio, CodStruttura, TipoCE, CodTradDef, Tipo, Periodo, " & _
                               "CodPrimaDivisa, ArrotondaPD, DecimaliContoPD, DecimaliSottocontoPD, " & _
                               "CodSecondaDivisa, ArrotondaSD, DecimaliContoSD, DecimaliSottocontoSD, " & _
                               "DivisaPercRif, DecimaliPerc, Intercompany, SommaIntercompany, Predefinito, " & _
                               "Origine, CodHolding, Ambito, PerConsolidare, RiclassificaBilSrc, CodRiclassifica) " & _
                               "SELECT " & _
                               CodRiclassifica & " AS Codice, " & _
                               "'" & Descrizione & "' AS DescBilancio, " & _
                               CodStruttura.ToString & " AS CodStruttura, " & _
                               TipoCE.ToString & " AS TipoCE, " & _
                               TipoTrad.ToString & " AS CodTradDef, Tipo, Periodo, " & _
                               "CodPrimaDivisa, ArrotondaPD, DecimaliContoPD, DecimaliSottocontoPD, " & _
                               "CodSecondaDivisa, ArrotondaSD, DecimaliContoSD, DecimaliSottocontoSD, " & _
                               "DivisaPercRif, DecimaliPerc, Intercompany, SommaIntercompany, " & _
                               "'" & IIf(Predefinito, "F", "T") & "' AS Predefinito, " & _
                               Origine.Bilancio_Riclassificato & " AS Origine, CodHolding, Ambito, PerConsolidare, " & _
                               prvTesteBilancio.Item("Codice").ToString & " AS RiclassificaBilSrc, " & _
                               RowSelected.Item(0).ToString & " AS CodRiclassifica " & _
                               "FROM BilanciTeste WHERE Codice = " & prvTesteBilancio.Item("Codice").ToString
        End If

        Comm.ExecuteNonQuery()

        'Per prima cosa copio le righe del bilancio del secondo bilancio
        'Questo perchè la funzione InserisciRigheBilancio effettua l'aggiornamento automatico
        'dei riferimenti


        TesteBilanci.WhereString = "Codice = " & CodRiclassifica.ToString
        ' After the insert, TesteBilanci is narrowed to the new code so that its Codice and
        ' CodStruttura can be passed to InsertRigheBilancio.
        TesteBilanci.GetTable()

        TesteBilanci.InsertRigheBilancio(AppEnv.EnvConnGlobal.Conn, AppEnv.EnvConnLocal.Conn, False, TesteBilanci.Item("Codice"), TesteBilanci.Item("CodStruttura"))


        ' Reclassification data is copied from the chosen reclassification's code into the new
        ' balance's code. Reloading prvTesteBilancio then brings the new head into the form's
        ' data.
        CopyRiclassifica(AppEnv.EnvConnGlobal.Conn, AppEnv.EnvConnLocal.Conn, RowSelected.Item(0), CodRiclassifica)
        Me.prvTesteBilancio.GetTable()


        Cursor.Current = Cursors.Default
    End Sub

#End Region

End Class
End Namespace
