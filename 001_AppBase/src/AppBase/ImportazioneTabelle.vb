' Runs the import of structure tables from a file chosen by the user, with the per-table work done
' in event handlers called back by TableImpEngine. The Load event loads the import parameters and
' binds an empty result table to the grid. btnImporta_Click builds the list of layout-bearing
' structure tables and a map from company code to structure, then starts the engine.
' Motore_TrovataTabella adds one result row per table found and either skips the table or fills in
' its destination. prvEsito and the connection Hashtable prvConnessioni are shared by the handler
' and the final row count, and prvConnessioni is kept across runs.
Namespace AppBase
    ''' <summary>
    ''' Imports the data of the tables of the balance structures (TabelleTesta with an import layout) from one file
    ''' that holds the tables of many companies, each under its external code: the data of a table go to the default
    ''' balance of the company (ParametriImportazione) as a new table data set (DatiExtra linked by BilanciDatiTabelle
    ''' under the table's internal code); TableImpEngine does the reading.
    ''' </summary>
    Public Class ImportazioneTabelle

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Public AppEnv As AppObject.AppEnv

        Private prvParametri As AppDBBaseClass.ParametriImportazione
        Private prvConnessioni As New Hashtable
        Private prvEsito As DataTable
        Private prvNomeFile As String

        Private Sub ImportazioneTabelle_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' AppEnv is a public field set by the caller, so in the designer it is Nothing and the
            ' lines below would fail.
            If Me.DesignMode Then Exit Sub

            prvParametri = New AppDBBaseClass.ParametriImportazione(AppEnv.EnvConnGlobal.Conn, "ParametriImportazione")
            prvParametri.GetTable()

            prvEsito = ImportazioneDati.NuovoEsito()
            ' The extra column is filled by Motore_TrovataTabella with the description of the
            ' structure table.
            prvEsito.Columns.Add("Tabella", GetType(String))
            AppGrid1.DataSource = prvEsito
            ' CodAzienda is still written for each row, but it is hidden in the grid.
            AppGrid1.ColumnVisible("CodAzienda") = False
            AppGrid1.ColumnCaption("Societa") = "Società"
        End Sub

        Private Sub ButtonEditFile_ButtonClick(ByVal sender As Object, ByVal e As DorleMex.XtraEditors.Controls.ButtonClickEventArgs) Handles ButtonEditFile.ButtonClick
            Dim Dlg As New OpenFileDialog
            Dlg.Filter = "File di testo (*.txt;*.csv)|*.txt;*.csv|Tutti i file (*.*)|*.*"
            If Dlg.ShowDialog() = DialogResult.OK Then ButtonEditFile.Text = Dlg.FileName
        End Sub

        Private Sub btnImporta_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnImporta.Click
            Dim Motore As ImpExpData.TableImpEngine
            Dim Tabelle As ImportazioneDati.Elenco
            Dim Strutture As New Hashtable

            prvNomeFile = ButtonEditFile.Text
            If Not System.IO.File.Exists(prvNomeFile) Then
                MsgBox("Il file specificato non esiste: " & prvNomeFile, MsgBoxStyle.Information)
                Exit Sub
            End If

            ' The tables of the structures that have an import layout.
            Tabelle = New ImportazioneDati.Elenco(AppEnv.EnvConnGlobal.Conn, "TabelleImportazione")
            Tabelle.FromString = "TabelleTesta"
            Tabelle.FieldsNameList = "Codice,CodInterno,CodEntitaColl,Descrizione,CodEsterno,TracciatoID,TraduzioneDefault"
            Tabelle.WhereString = "TracciatoID IS NOT NULL AND Tipo=?"
            ' Param(0) supplies the single "?" in WhereString, so only structure-balance tables
            ' are listed.
            Tabelle.Param(0) = CInt(AppDBBaseClass.TabelleTeste.TipoTabella.STRUTTURA_BILANCIO)
            Tabelle.GetTable()
            ' Each company reads the tables of the structure of its import parameters.
            For Each Azienda As DataRow In prvParametri.GetDataTable.Rows
                ' Parameter rows with a null StrutturaID are left out of the map. Hashtable.Add
                ' throws an ArgumentException if two rows share a Codice, and this line sits
                ' outside the Try.
                If Not IsDBNull(Azienda("StrutturaID")) Then Strutture.Add(Azienda("Codice"), Azienda("StrutturaID"))
            Next

            ' Only the results are cleared; prvConnessioni keeps the company connections opened by
            ' earlier runs.
            prvEsito.Clear()
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Select() with no filter passes every row read above, and the file's name and
                ' folder are given separately.
                Motore = New ImpExpData.TableImpEngine(Tabelle.GetDataTable.Select(), Strutture, System.IO.Path.GetFileName(prvNomeFile), System.IO.Path.GetDirectoryName(prvNomeFile), AppEnv)
                Motore.NumeroDecimali = CInt(SpinDecimali.EditValue)
                ' The handlers are attached to this new engine before LoadStructure and
                ' ExecImport, so the events raised during the import reach them.
                AddHandler Motore.TrovataTabella, AddressOf Motore_TrovataTabella
                AddHandler Motore.ErrorListDetected, AddressOf Motore_ErrorListDetected
                Motore.LoadStructure()
                Motore.ExecImport()
                ' This is reached only when the import did not throw, and it works on the rows and
                ' connections gathered by the handler.
                ImportazioneDati.ContaRighe(AppEnv, prvEsito, prvConnessioni, "DatiExtra")
            Catch ex As Exception
                MsgBox("Importazione non riuscita:" & vbCrLf & ex.Message, MsgBoxStyle.Critical)
            End Try
            Me.Cursor = Cursors.Default
            ' The count is one row per table the engine reported, including the tables the handler
            ' skipped.
            MsgBox("Importazione completata: " & prvEsito.Rows.Count & " tabelle trovate nel file.", MsgBoxStyle.Information)
        End Sub

        ''' <summary>
        ''' One table of one company: it goes to the company's default balance as a new table
        ''' data set; a company with no such balance is skipped.
        ''' </summary>
        Private Sub Motore_TrovataTabella(ByRef InfoTabella As ImpExpData.InfoTrovataTabellaEventArgs)
            Dim Bilancio As DataRow
            Dim Conn As AppDb.AppDbConnection
            ' The row is added before the checks, so a skipped table still appears in the grid
            ' with its reason in Esito.
            Dim Esito As DataRow = prvEsito.NewRow

            Esito("Societa") = InfoTabella.CodDBLocEst
            Esito("CodAzienda") = InfoTabella.CodDBLoc
            Esito("Tabella") = InfoTabella.TestaStrutturaTabella("Descrizione")
            prvEsito.Rows.Add(Esito)
            Conn = ImportazioneDati.ConnessioneSocieta(AppEnv, InfoTabella.CodDBLoc, prvConnessioni)
            Bilancio = ImportazioneDati.BilancioImportazione(AppEnv, Conn, InfoTabella.CodDBLoc, prvParametri)
            If Bilancio Is Nothing Then
                Esito("Esito") = "Nessun bilancio predefinito del periodo con la struttura e il tipo dei parametri di importazione"
                InfoTabella.SaltaImportazione = True
                Exit Sub
            End If
            ' A variable table fills the balance's own table copied from the structure table (same CodInterno).
            InfoTabella.CodTabella = ImportazioneDati.Conta(Conn, "SELECT Codice FROM TabelleTesta WHERE CodEntitaColl=? AND Tipo=? AND CodInterno=?", Bilancio("Codice"), CInt(AppDBBaseClass.TabelleTeste.TipoTabella.Bilancio), InfoTabella.CodIntTabella)
            ' A missing table stops the import only when the table's layout writes to
            ' TabelleVariabili; otherwise CodTabella stays 0 and the import goes on.
            If InfoTabella.CodTabella = 0 AndAlso ImportazioneDati.Conta(AppEnv.EnvConnGlobal.Conn, "SELECT COUNT(*) FROM Tracciati_Teste WHERE Codice=? AND NomeTabella=?", InfoTabella.TestaStrutturaTabella("TracciatoID"), "TabelleVariabili") > 0 Then
                Esito("Esito") = "Il bilancio predefinito non ha la tabella: generare le tabelle al bilancio"
                InfoTabella.SaltaImportazione = True
                Exit Sub
            End If

            ' The connection and definition are set only after both checks pass, so a skipped
            ' table creates no data set.
            InfoTabella.ConnessioneDBLoc = Conn
            InfoTabella.CodDefinizione = ImportazioneDati.NuovaDefinizione(AppEnv, Conn, InfoTabella.TestaStrutturaTabella("Descrizione") & "", "T", _
                                                                          CInt(InfoTabella.TestaStrutturaTabella("TracciatoID")), 1, System.IO.Path.GetFileName(prvNomeFile))
            ' This runs after NuovaDefinizione because the link row needs the new definition's
            ' code.
            ImportazioneDati.Esegui(Conn, "INSERT INTO BilanciDatiTabelle (BilancioID,DatiTabelleID,CodInternoTab) VALUES (?,?,?)", Bilancio("Codice"), InfoTabella.CodDefinizione, InfoTabella.CodIntTabella)
            Esito("Bilancio") = Bilancio("DescBilancio")
            Esito("Dati") = InfoTabella.CodDefinizione
        End Sub

        Private Sub Motore_ErrorListDetected(ByVal ErrorList As DataTable)
            Dim Testo As String = "Righe non importate:"

            ' All rejected rows are shown in one message, one ErrorDesc per line.
            For Each Errore As DataRow In ErrorList.Rows
                Testo &= vbCrLf & Errore("ErrorDesc")
            Next
            MsgBox(Testo, MsgBoxStyle.Exclamation)
        End Sub

        Private Sub btnChiudi_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChiudi.Click
            Me.Close()
        End Sub

    End Class
End Namespace
