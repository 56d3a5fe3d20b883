' Lets the user pick a file and an import layout, then records a new definition in the company
' database, links it to the balance and runs a flat-map executor that writes the file's rows
' tagged with that definition code. Rejected lines are counted and logged through an event handler
' while the executor runs. TipoImportazione decides the layout filter, the target table, the
' definition letter, the link table and the error log class, and the Load handler reads it
' together with AppEnv, CodiceBilancio and CodiceEntitaColl, so these must be set before the form
' is shown. The list of imported data sets is reloaded after every import attempt and every
' deletion.
Namespace AppBase
    ''' <summary>
    ''' Imports data sets into the balance CodiceBilancio (TipoImportazione: balance data, extra data, table data, external data)
    ''' through the import layouts (Tracciati) and lists the data sets already imported. BloccaBilancio opens it read-only.
    ''' Each import is a definition (DefinizioneDatiExt, Tipo B, E, T or S) linked to the balance; the layout writes the
    ''' rows of the file into its table under the definition code (layout parameter CodDefinizione).
    ''' </summary>
    Public Class ImportaDatiExt

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        ''' <summary>
        ''' The two private properties below map these values to a letter and a table; any value
        ''' outside the four cases falls back to "B" and "DatiBilancio".
        ''' </summary>
        Public Enum Tipo As Integer
            DATI_BILANCIO = 1
            DATI_EXTRA = 2
            DATI_TABELLE = 3
            DATI_ESTERNI = 4
        End Enum

        Public AppEnv As AppObject.AppEnv
        Public CodiceBilancio As Integer
        Public CodiceEntitaColl As Integer
        Public TipoImportazione As Tipo = Tipo.DATI_BILANCIO
        Public BloccaBilancio As Boolean

        ''' <summary>
        ''' Declared as Object so it can hold any of the four list classes; the members called on it
        ''' are bound late, at run time.
        ''' </summary>
        Private prvElenco As Object
        Private prvTracciati As ImportazioneDati.Elenco
        Private prvTabelle As AppDBBaseClass.TabelleTeste
        ''' <summary>
        ''' Holds either of the two error log classes; ScriviLog and Update are bound late, at run
        ''' time.
        ''' </summary>
        Private prvLogErrori As Object
        ''' <summary>
        ''' These three fields are set by btnImporta_Click before Execute and read by
        ''' Esecutore_ImportError, which has no other way to reach the current definition and row
        ''' count.
        ''' </summary>
        Private prvCodDefinizione As Integer
        Private prvNumeroErrori As Integer
        Private prvEsecutore As ImpExpData.FlatMapExecutor

        ''' <summary>Letter of the definitions of this kind (DefinizioneDatiExt.Tipo).</summary>
        Private ReadOnly Property TipoDefinizione() As String
            Get
                ' For example, DATI_TABELLE gives "T", which is the same letter CaricaElenco
                ' filters on when listing table data sets.
                Select Case TipoImportazione
                    Case Tipo.DATI_EXTRA
                        Return "E"
                    Case Tipo.DATI_TABELLE
                        Return "T"
                    Case Tipo.DATI_ESTERNI
                        Return "S"
                End Select
                Return "B"
            End Get
        End Property

        ''' <summary>Table the data of this kind are imported into.</summary>
        Private ReadOnly Property TabellaDati() As String
            Get
                Select Case TipoImportazione
                    ' Extra and table data share one table, so their rows are told apart only by
                    ' CodDefinizione, which is also the key btnElimina deletes by.
                    Case Tipo.DATI_EXTRA, Tipo.DATI_TABELLE
                        Return "DatiExtra"
                    Case Tipo.DATI_ESTERNI
                        Return "DatiEsterni"
                End Select
                Return "DatiBilancio"
            End Get
        End Property

        Private Sub ImportaDatiExt_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' At design time AppEnv is not set, so nothing below may run.
            If Me.DesignMode Then Exit Sub

            Select Case TipoImportazione
                Case Tipo.DATI_BILANCIO
                    Me.Text = "Importazione Dati di Bilancio"
                Case Tipo.DATI_EXTRA
                    Me.Text = "Importazione Dati Extracontabili"
                Case Tipo.DATI_TABELLE
                    Me.Text = "Importazione Dati Tabelle"
                Case Tipo.DATI_ESTERNI
                    Me.Text = "Importazione Dati Esterni"
            End Select

            ' The layouts that write into the table of this kind of data.
            prvTracciati = New ImportazioneDati.Elenco(AppEnv.EnvConnGlobal.Conn, "TracciatiDati")
            prvTracciati.FromString = "Tracciati_Teste"
            prvTracciati.FieldsNameList = "Codice,Sequenza,Descrizione"
            prvTracciati.WhereString = "NomeTabella=?"
            prvTracciati.OrderFieldsList = "Codice,Sequenza"
            prvTracciati.Param(0) = TabellaDati
            prvTracciati.GetTable()
            LookUpTracciato.Properties.LookUpData.DataSource = prvTracciati.GetDataTable
            LookUpTracciato.Properties.PopulateColumns()
            LookUpTracciato.Properties.LookUpData.DisplayField = "Descrizione"
            LookUpTracciato.Properties.LookUpData.KeyField = "Codice"
            ' Sequenza stays in the data source even though it is hidden, because btnImporta_Click
            ' reads it from the selected layout row.
            LookUpTracciato.Properties.LookUpData.ListFields("Sequenza").Visible = False

            ' Table data belong to one of the tables of the balance structure.
            lblTabella.Visible = (TipoImportazione = Tipo.DATI_TABELLE)
            LookUpTabella.Visible = (TipoImportazione = Tipo.DATI_TABELLE)
            ' The table lookup is filled only for table data, restricted to the entity
            ' CodiceEntitaColl and to balance-structure tables; otherwise prvTabelle stays
            ' Nothing.
            If TipoImportazione = Tipo.DATI_TABELLE Then
                prvTabelle = New AppDBBaseClass.TabelleTeste(AppEnv.EnvConnGlobal.Conn, "TabelleStruttura")
                prvTabelle.FieldsNameList = "CodInterno,Descrizione,CodEntitaColl,Tipo"
                prvTabelle.WhereString = "CodEntitaColl=? AND Tipo=?"
                prvTabelle.Param(0) = CodiceEntitaColl
                prvTabelle.Param(1) = CInt(AppDBBaseClass.TabelleTeste.TipoTabella.STRUTTURA_BILANCIO)
                prvTabelle.GetTable()
                LookUpTabella.Properties.LookUpData.DataSource = prvTabelle.GetDataTable
                LookUpTabella.Properties.PopulateColumns()
                LookUpTabella.Properties.LookUpData.DisplayField = "Descrizione"
                LookUpTabella.Properties.LookUpData.KeyField = "CodInterno"
                LookUpTabella.Properties.LookUpData.ListFields("CodEntitaColl").Visible = False
                LookUpTabella.Properties.LookUpData.ListFields("Tipo").Visible = False
            End If

            CaricaElenco()

            ' A locked balance can still be listed and closed; only import and delete are blocked.
            btnImporta.Enabled = Not BloccaBilancio
            btnElimina.Enabled = Not BloccaBilancio
        End Sub

        ''' <summary>
        ''' The data sets already imported into the balance, with their layout, file and date.
        ''' </summary>
        Private Sub CaricaElenco()
            ' Each kind has its own list class on the company connection; table data are listed
            ' through a join built here.
            Select Case TipoImportazione
                Case Tipo.DATI_BILANCIO
                    prvElenco = New DatiBilancioCollegati(AppEnv.EnvConnLocal.Conn, "DatiBilancioCollegati", CodiceBilancio)
                Case Tipo.DATI_EXTRA
                    prvElenco = New ElencoImpDatiExtra(AppEnv.EnvConnLocal.Conn, "ElencoImpDatiExtra", CodiceBilancio)
                Case Tipo.DATI_ESTERNI
                    prvElenco = New ElencoImpDatiEsterni(AppEnv.EnvConnLocal.Conn, "ElencoImpDatiEsterni", CodiceBilancio)
                Case Tipo.DATI_TABELLE
                    prvElenco = New ImportazioneDati.Elenco(AppEnv.EnvConnLocal.Conn, "ElencoImpDatiTabelle")
                    prvElenco.FromString = "DefinizioneDatiExt DDE INNER JOIN BilanciDatiTabelle BDT ON (DDE.Codice=BDT.DatiTabelleID)"
                    prvElenco.FieldsNameList = "Codice,Descrizione,Data,NomeFile,Manuale,Periodo,Tipo,BilancioID,DatiTabelleID,CodInternoTab"
                    prvElenco.WhereString = "BDT.BilancioID=? And Tipo='T'"
                    prvElenco.Param(0) = CodiceBilancio
            End Select
            prvElenco.GetTable()

            AppGrid1.DataSource = prvElenco.GetDataTable
            ' The columns are filtered against a whitelist: any column not named in it is hidden,
            ' and names in the whitelist that the table lacks simply never match.
            For Each Colonna As DataColumn In prvElenco.GetDataTable.Columns
                Select Case Colonna.ColumnName
                    Case "Codice", "Descrizione", "NomeFile", "Data", "CodInternoTab", "TotData", "ErrColumn"
                    Case Else
                        AppGrid1.ColumnVisible(Colonna.ColumnName) = False
                End Select
            Next
            ' The NomeFile column is present in every list this method can load, so its caption
            ' can always be set.
            AppGrid1.ColumnCaption("NomeFile") = "File"
        End Sub

        Private Sub ButtonEditFile_ButtonClick(ByVal sender As Object, ByVal e As DorleMex.XtraEditors.Controls.ButtonClickEventArgs) Handles ButtonEditFile.ButtonClick
            Dim Dlg As New OpenFileDialog
            Dlg.Filter = "File di testo (*.txt;*.csv)|*.txt;*.csv|Tutti i file (*.*)|*.*"
            If Dlg.ShowDialog() = DialogResult.OK Then
                ButtonEditFile.Text = Dlg.FileName
                ' The description is filled only when it is empty; for example, a file
                ' C:\dati\marzo.csv gives "marzo".
                If txtDescrizione.Text = "" Then txtDescrizione.Text = System.IO.Path.GetFileNameWithoutExtension(Dlg.FileName)
            End If
        End Sub

        Private Sub btnImporta_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnImporta.Click
            Dim NomeFile As String = ButtonEditFile.Text
            Dim Tracciato() As DataRow
            Dim Esecutore As ImpExpData.FlatMapExecutor

            ' The checks run in order (layout, then table for table data only, then file
            ' existence), and each exits before anything is written.
            If LookUpTracciato.EditValue Is Nothing OrElse IsDBNull(LookUpTracciato.EditValue) Then
                MsgBox("Scegliere il tracciato di importazione.", MsgBoxStyle.Information)
                Exit Sub
            End If
            If TipoImportazione = Tipo.DATI_TABELLE AndAlso (LookUpTabella.EditValue Is Nothing OrElse IsDBNull(LookUpTabella.EditValue)) Then
                MsgBox("Scegliere la tabella dei dati.", MsgBoxStyle.Information)
                Exit Sub
            End If
            If Not System.IO.File.Exists(NomeFile) Then
                MsgBox("Il file specificato non esiste: " & NomeFile, MsgBoxStyle.Information)
                Exit Sub
            End If
            ' The filter is on Codice alone, and only the first matching row is used for both
            ' Codice and Sequenza.
            Tracciato = prvTracciati.SelectRow("Codice=" & CInt(LookUpTracciato.EditValue))

            Me.Cursor = Cursors.WaitCursor
            Try
                ' The definition is created first so that its code exists for the link row and for
                ' the executor parameter; it stores only the file name, without the folder.
                prvCodDefinizione = ImportazioneDati.NuovaDefinizione(AppEnv, AppEnv.EnvConnLocal.Conn, txtDescrizione.Text, TipoDefinizione, _
                                                                      CInt(Tracciato(0)("Codice")), CInt(Tracciato(0)("Sequenza")), System.IO.Path.GetFileName(NomeFile))
                ' The link row ties the new definition to the balance; for table data it also
                ' records the internal code of the chosen table.
                Select Case TipoImportazione
                    Case Tipo.DATI_BILANCIO
                        Esegui("INSERT INTO BilanciDatiBilancio (BilancioID,DatiBilancioID) VALUES (?,?)", CodiceBilancio, prvCodDefinizione)
                    Case Tipo.DATI_EXTRA
                        Esegui("INSERT INTO BilanciDatiExtra (BilancioID,DatiExtraID) VALUES (?,?)", CodiceBilancio, prvCodDefinizione)
                    Case Tipo.DATI_TABELLE
                        Esegui("INSERT INTO BilanciDatiTabelle (BilancioID,DatiTabelleID,CodInternoTab) VALUES (?,?,?)", CodiceBilancio, prvCodDefinizione, LookUpTabella.EditValue)
                    Case Tipo.DATI_ESTERNI
                        Esegui("INSERT INTO BilanciDatiEsterni (BilancioID,DatiEsterniID) VALUES (?,?)", CodiceBilancio, prvCodDefinizione)
                End Select

                ' External data log into their own error class, and every other kind logs into
                ' DatiExtErroriImp; btnElimina clears these same two tables.
                If TipoImportazione = Tipo.DATI_ESTERNI Then
                    prvLogErrori = New AppDBBaseClass.DatiEsterniErroriImp(AppEnv.EnvConnLocal.Conn, "ErroriImportazione")
                Else
                    prvLogErrori = New AppDBBaseClass.DatiExtErroriImp(AppEnv.EnvConnLocal.Conn, "ErroriImportazione")
                End If
                ' The count is reset here because the error handler only ever adds to it.
                prvNumeroErrori = 0

                ' The layout is read through the global connection, and the rows are written
                ' through the company connection.
                Esecutore = New ImpExpData.FlatMapExecutor(ImpExpData.FunctionsAvaible.IMPORT, AppEnv.EnvConnGlobal.Conn, AppEnv.EnvConnLocal.Conn)
                ' Kept in a field so that the error handler can read RecordCount while Execute is
                ' running.
                prvEsecutore = Esecutore
                AddHandler Esecutore.ImportError, AddressOf Esecutore_ImportError
                Esecutore.StructureCode = CInt(Tracciato(0)("Codice"))
                Esecutore.FileName = System.IO.Path.GetFileName(NomeFile)
                Esecutore.FilePath = System.IO.Path.GetDirectoryName(NomeFile)
                Esecutore.TrimStringField = True
                ' The parameter is set after the structure is loaded and before Execute, keyed by
                ' the layout's Sequenza and by the name CodDefinizione.
                Esecutore.LoadStructure()
                ' The rows of the file go under the new definition.
                Esecutore.Param(CInt(Tracciato(0)("Sequenza")), "CodDefinizione") = prvCodDefinizione
                Esecutore.Execute()
                ' Log rows added by the handler during the run are saved by this single Update
                ' once Execute returns.
                prvLogErrori.Update()

                Me.Cursor = Cursors.Default
                MsgBox("Importazione completata: " & Esecutore.RecordCount & " righe lette, " & prvNumeroErrori & " errori.", MsgBoxStyle.Information)
            Catch ex As Exception
                Me.Cursor = Cursors.Default
                MsgBox("Importazione non riuscita:" & vbCrLf & ex.Message, MsgBoxStyle.Critical)
            End Try
            ' The reload runs on both success and failure.
            CaricaElenco()
        End Sub

        ''' <summary>
        ''' Each line the layout rejects is written to the error log of the definition.
        ''' </summary>
        Private Sub Esecutore_ImportError(ByVal e As ImpExpData.MapExecException, ByRef CurrentRow As DataRow, ByRef RetryUpdate As Boolean)
            ' This total is reported in the completion message.
            prvNumeroErrori += 1
            ' RecordCount at the moment of the error marks the offending row, and Left keeps at
            ' most 255 characters, returning shorter messages unchanged.
            prvLogErrori.ScriviLog(prvCodDefinizione, prvEsecutore.RecordCount, 1, e.ErrNum, Microsoft.VisualBasic.Left(e.Message, 255))
        End Sub

        ''' <summary>
        ''' Deletes the chosen data set: its rows, its error log, its link to the balance and its
        ''' definition.
        ''' </summary>
        Private Sub btnElimina_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnElimina.Click
            Dim Vista As DevExpress.XtraGrid.Views.Grid.GridView = AppGrid1.MainView
            ' Riga is Nothing when no row is focused, for example when the list is empty.
            Dim Riga As DataRow = Vista.GetDataRow(Vista.FocusedRowHandle)
            Dim Codice As Integer

            If Riga Is Nothing Then Exit Sub
            Codice = CInt(Riga("Codice"))
            If MsgBox("Eliminare i dati importati """ & Riga("Descrizione") & """?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) <> MsgBoxResult.Yes Then Exit Sub

            ' The imported rows go first and the definition goes last, with every statement keyed
            ' by the same definition code; for table data, TabellaDati is DatiExtra.
            Esegui("DELETE FROM " & TabellaDati & " WHERE CodDefinizione=?", Codice)
            Select Case TipoImportazione
                Case Tipo.DATI_BILANCIO
                    ' Balance, extra and table data share the DatiExtErroriImp log.
                    Esegui("DELETE FROM DatiExtErroriImp WHERE CodDefinizione=?", Codice)
                    Esegui("DELETE FROM BilanciDatiBilancio WHERE BilancioID=? AND DatiBilancioID=?", CodiceBilancio, Codice)
                Case Tipo.DATI_EXTRA
                    Esegui("DELETE FROM DatiExtErroriImp WHERE CodDefinizione=?", Codice)
                    Esegui("DELETE FROM BilanciDatiExtra WHERE BilancioID=? AND DatiExtraID=?", CodiceBilancio, Codice)
                Case Tipo.DATI_TABELLE
                    Esegui("DELETE FROM DatiExtErroriImp WHERE CodDefinizione=?", Codice)
                    Esegui("DELETE FROM BilanciDatiTabelle WHERE BilancioID=? AND DatiTabelleID=?", CodiceBilancio, Codice)
                Case Tipo.DATI_ESTERNI
                    Esegui("DELETE FROM DatiEsterniErroriImp WHERE CodDefinizione=?", Codice)
                    Esegui("DELETE FROM BilanciDatiEsterni WHERE BilancioID=? AND DatiEsterniID=?", CodiceBilancio, Codice)
            End Select
            Esegui("DELETE FROM DefinizioneDatiExt WHERE Codice=?", Codice)
            CaricaElenco()
        End Sub

        ''' <summary>Runs one statement on the company database, the values bound in order.</summary>
        Private Sub Esegui(ByVal Testo As String, ByVal ParamArray Valori() As Object)
            ' Always uses the company connection; the shared helper binds the values in order as
            ' @p0, @p1 and so on.
            ImportazioneDati.Esegui(AppEnv.EnvConnLocal.Conn, Testo, Valori)
        End Sub

        Private Sub btnChiudi_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChiudi.Click
            Me.Close()
        End Sub

    End Class
End Namespace
