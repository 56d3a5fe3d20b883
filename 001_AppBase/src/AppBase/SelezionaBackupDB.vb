' Builds a zip backup of the application database and of the companies the user checks in a grid.
' Load binds the ImportazioneTab rows to the grid with an editable Selezione checkbox, and Button3
' toggles that checkbox on every row. Avanti stages files in Documenti\Backup\Temp, zips that
' folder and deletes it. The staged files are a backup of the global database, the shared
' Nota/Layout documents and structure files, and then, per checked row, that company's database
' backup and document folders. EseguiBackup runs the server-side backup and returns the file name,
' which Avanti copies from AppEnv.PathBck. prvParametriImportazione is created in Load, so both
' buttons depend on Load having run.
Imports AppObject.EnvConn
Imports Ionic.Zip

Namespace AppBase
Public Class SelezionaBackupDB

    ''' <summary>
    ''' Rows shown in the grid; its Selezione column is written by SelectItem and filtered by
    ''' Avanti_Click.
    ''' </summary>
    Private prvParametriImportazione As DEImportazioneTabelle
    ''' <summary>
    ''' Value the next select-all click writes to every row; starting True means the first click
    ''' checks all rows.
    ''' </summary>
    Dim SelectState As Boolean = True

    ''' <summary>
    ''' Must be assigned before the form loads, since Load and every path and connection below read
    ''' from it.
    ''' </summary>
    Public AppEnv As AppObject.AppEnv
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        SelectItem()

    End Sub
    ''' <summary>
    ''' Stages, zips and cleans up; a failing company only shows a message and the loop moves on,
    ''' while any other failure aborts the whole run.
    ''' </summary>
    Private Sub Avanti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Avanti.Click
        Dim sqlSelectBck() As DataRow
        Dim wcodAzienda As String
        Dim i As Integer
        Dim j As Integer
        Dim currentStep As Integer
        Dim strConnAziende As String
        Dim dStrutturaDirInfo As System.IO.DirectoryInfo
        Dim strDirectory As String
        Dim wdirImmagine As System.IO.DirectoryInfo
        Dim fImmagine As System.IO.FileInfo
        Dim FImmaginePageLayout As System.IO.FileInfo
        Dim wenvConn As AppObject.EnvConn
        Dim fImmaginePageLayoutBck As IO.FileInfo
        Dim fImmaginePageNotaBck As IO.FileInfo
        Dim zipFileName As String
        Dim strNamePath As String
        Try
            ' Moves focus off the grid rows so a checkbox still being edited is committed before
            ' the Selezione filter reads the table.
            AppGrid1.GridView2.FocusedRowHandle = -1

            'Verifica eventuali selezioni
            sqlSelectBck = prvParametriImportazione.SelectRow("Selezione = True")
            If sqlSelectBck.Length = 0 Then
                MsgBox("Nessun backup selezionato.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Info")
                Exit Sub
            End If

            Cursor.Current = Cursors.WaitCursor

            StatusInfo.Text = "Inizializzazione parametri per generazione backup."
            StatusInfo.Refresh()

            ' One share of the bar per selected company plus one; e.g. 3 selected gives 4 shares,
            ' so the bar reads 25, 50, 75 after each company and never reaches 100 before being
            ' reset.
            currentStep = sqlSelectBck.Length + 1
            ProgressBar1.EditValue = 10
            ProgressBar1.Refresh()

            strNamePath = AppEnv.Path & "\Documenti\Backup\Temp"
            ' A folder left by an earlier aborted run is removed first, because File.Copy below
            ' does not overwrite and would throw on existing files.
            If System.IO.Directory.Exists(strNamePath) Then
                System.IO.Directory.Delete(strNamePath, True)
            End If

            System.IO.Directory.CreateDirectory(strNamePath)
            System.IO.Directory.CreateDirectory(strNamePath & "\Documenti")
            System.IO.Directory.CreateDirectory(strNamePath & "\Strutture Base")
            System.IO.Directory.CreateDirectory(strNamePath & "\Strutture Base\Nota")
            System.IO.Directory.CreateDirectory(strNamePath & "\Strutture Base\Strutture Layout")
            System.IO.Directory.CreateDirectory(strNamePath & "\Strutture Base\Strutture Nota")
            System.IO.Directory.CreateDirectory(strNamePath & "\Database")
            ' Or evaluates both sides; the backup runs if the connection is open or the database
            ' state is anything other than NonInstallato.
            If Me.AppEnv.EnvConnGlobal.EnvConnState = ConnectionState.Open Or _
             Me.AppEnv.EnvConnGlobal.EnvDBState <> AppObject.AppEnv.DBState.NonInstallato Then
                strDirectory = EseguiBackup(AppEnv.EnvConnGlobal)
                ' The server writes the file to PathBck and this process reads it from the same
                ' path, so PathBck must resolve to one location for both.
                System.IO.File.Copy(AppEnv.PathBck & "\" & strDirectory, strNamePath & "\Database\" & strDirectory)
            End If

            dStrutturaDirInfo = New System.IO.DirectoryInfo(AppEnv.Path & "\Documenti")
            For Each fImmagine In dStrutturaDirInfo.GetFiles
                ' Only top-level files whose names start with Nota or Layout are copied; GetFiles
                ' does not descend into subfolders.
                If fImmagine.Name.StartsWith("Nota") Or fImmagine.Name.StartsWith("Layout") Then
                    System.IO.File.Copy(AppEnv.Path & "\Documenti\" & fImmagine.Name, strNamePath & "\Documenti\" & fImmagine.Name)
                End If
            Next

            dStrutturaDirInfo = New System.IO.DirectoryInfo(AppEnv.Path & "\Strutture Base\Strutture Layout")
            For Each FImmaginePageLayout In dStrutturaDirInfo.GetFiles
                System.IO.File.Copy(AppEnv.Path & "\Strutture Base\Strutture Layout\" & FImmaginePageLayout.Name, strNamePath & "\Strutture Base\Strutture Layout\" & FImmaginePageLayout.Name)
            Next

            dStrutturaDirInfo = New System.IO.DirectoryInfo(AppEnv.Path & "\Strutture Base\Strutture Nota")
            For Each fImmaginePageLayoutBck In dStrutturaDirInfo.GetFiles
                System.IO.File.Copy(AppEnv.Path & "\Strutture Base\Strutture Nota\" & fImmaginePageLayoutBck.Name, strNamePath & "\Strutture Base\Strutture Nota\" & fImmaginePageLayoutBck.Name)
            Next

            For j = 0 To sqlSelectBck.Length - 1
                Try
                    'Imposta i parametri per backup
                    Cursor.Current = Cursors.WaitCursor
                    Dim objAziende As New AppDBBaseClass.Aziende(AppEnv.EnvConnGlobal.Conn, "Aziende")
                    objAziende.FieldsNameList = "Codice,CodAzienda,RagioneSociale"
                    objAziende.GetTable()
                    ' Looks up the company code for the selected Codice; no matching Aziende row
                    ' makes (0) throw, which the inner Catch reports.
                    wcodAzienda = objAziende.GetDataTable.Select("Codice=" & sqlSelectBck(j).Item("Codice"))(0).Item("CodAzienda")
                    ' Connection name is Merger plus Codice padded to three digits, e.g. Codice 7
                    ' gives Merger007.
                    strConnAziende = "Merger" & sqlSelectBck(j).Item("Codice").ToString.PadLeft(3, "0"c)

                    StatusInfo.Text = "Backup azienda: " & sqlSelectBck(j).Item("RagioneSociale").ToString
                    StatusInfo.Refresh()

                    'Apertura connessione azienda
                    wenvConn = New AppObject.EnvConn(AppEnv.CodiceApplicazione)
                    wenvConn.EnvConnOpen(strConnAziende)
                    If wenvConn.EnvConnState = ConnectionState.Open Or _
                     wenvConn.EnvDBState <> AppObject.AppEnv.DBState.NonInstallato Then
                        strDirectory = EseguiBackup(wenvConn)
                        System.IO.File.Copy(AppEnv.PathBck & "\" & strDirectory, strNamePath & "\Database\" & strDirectory)

                        'Copia cartella documenti d'azienda senza sottocartelle
                        System.IO.Directory.CreateDirectory(strNamePath & "\Documenti\" & wcodAzienda)
                        ' If the company has no documents folder, GetFiles throws
                        ' DirectoryNotFoundException, and the Nota copy for that company is
                        ' skipped as well.
                        dStrutturaDirInfo = New System.IO.DirectoryInfo(AppEnv.Path & "\Documenti\" & wcodAzienda)
                        For Each fImmagine In dStrutturaDirInfo.GetFiles
                            If fImmagine.Name.StartsWith("Nota") Or fImmagine.Name.StartsWith("Layout") Then
                                System.IO.File.Copy(AppEnv.Path & "\Documenti\" & wcodAzienda & "\" & fImmagine.Name, strNamePath & "\Documenti\" & wcodAzienda & "\" & fImmagine.Name)
                            End If
                        Next

                        System.IO.Directory.CreateDirectory(strNamePath & "\Strutture Base\Nota\" & wcodAzienda)
                        dStrutturaDirInfo = New System.IO.DirectoryInfo(AppEnv.Path & "\Strutture Base\Nota\" & wcodAzienda)
                        For Each fImmaginePageNotaBck In dStrutturaDirInfo.GetFiles
                            System.IO.File.Copy(AppEnv.Path & "\Strutture Base\Nota\" & wcodAzienda & "\" & fImmaginePageNotaBck.Name, strNamePath & "\Strutture Base\Nota\" & wcodAzienda & "\" & fImmaginePageNotaBck.Name)
                        Next

                    End If
                Catch ex As Exception
                    Cursor.Current = Cursors.Default
                    MsgBox(ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Error")
                End Try
                i = i + 1
                ' Progress is updated even when the company failed, so the bar counts attempts,
                ' not successes.
                ProgressBar1.EditValue = (100 / currentStep) * i
                ProgressBar1.Refresh()
            Next

            StatusInfo.Text = "Generazione archivio zip."
            StatusInfo.Refresh()
            'Scrive zip base
            Using zip1 As New ZipFile
                ' Each top-level staging folder is added under its own name, so the archive root
                ' holds Database, Documenti and Strutture Base.
                dStrutturaDirInfo = New System.IO.DirectoryInfo(strNamePath)
                For Each wdirImmagine In dStrutturaDirInfo.GetDirectories
                    zip1.AddDirectory(wdirImmagine.FullName, wdirImmagine.Name)
                Next
                ' The name depends only on database version and day, e.g.
                ' Backup_<VersionDB>_050324.zip, so two runs on the same day target the same file.
                zipFileName = AppEnv.Path & "\Documenti\Backup\Backup_" & AppEnv.VersionDB & "_" & Format(Today, "ddMMyy") & ".zip"
                zip1.Save(zipFileName)
            End Using

            If System.IO.Directory.Exists(strNamePath) Then
                System.IO.Directory.Delete(strNamePath, True)
            End If

            Cursor.Current = Cursors.Default

            StatusInfo.Text = ""
            StatusInfo.Refresh()
            ProgressBar1.EditValue = 0
            ProgressBar1.Refresh()
            MsgBox("Fine generazione backup. " & zipFileName, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Info")
        Catch ex As Exception
            ' On this path the staging folder is left on disk; the next run deletes it at the
            ' start.
            Cursor.Current = Cursors.Default
            StatusInfo.Text = ""
            StatusInfo.Refresh()
            ProgressBar1.EditValue = 0
            ProgressBar1.Refresh()
            MsgBox(ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Backs up the database of the given connection to AppEnv.PathBck and returns the bare file
    ''' name (no extension), which callers append to PathBck to find the file.
    ''' </summary>
    Public Function EseguiBackup(ByVal wconn As AppObject.EnvConn) As String
        Dim strDatabase As String
        Dim cmdBackup As AppDb.AppDbCommand
        Dim dataOra As DateTime
        Dim tsOra As TimeSpan
        strDatabase = wconn.Conn.Database
        cmdBackup = New AppDb.AppDbCommand(wconn.Conn.ProviderType)
        dataOra = Now
        tsOra = New TimeSpan(dataOra.Hour, dataOra.Minute, dataOra.Second)
        ' Name is database, underscore, ddMMyy, then seconds since midnight in five digits; e.g.
        ' at 10:30:15 the suffix is 37815, and at 00:01:00 it is 00060. The largest value, 86399,
        ' still fits.
        EseguiBackup = strDatabase & "_" & Format(Today, "ddMMyy") & Format(tsOra.TotalSeconds, "00000")
        cmdBackup.Connection = wconn.Conn
        ' Two minutes before the command times out; a larger database may need more.
        cmdBackup.CommandTimeout = 120
        ' Doubling ] keeps the name valid inside the bracketed identifier, and doubling ' keeps
        ' the path valid inside the quoted string literal.
        cmdBackup.CommandText = "BACKUP DATABASE [" & strDatabase.Replace("]", "]]") & "] TO DISK = '" & (AppEnv.PathBck & "\" & EseguiBackup).Replace("'", "''") & "'"
        cmdBackup.ExecuteNonQuery()
    End Function

    Private Sub SelezionaBackupDB_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Loads the rows, adds the extra columns, and binds the table to the grid, so the edits
        ' made there write straight into prvParametriImportazione.
        prvParametriImportazione = New DEImportazioneTabelle(AppEnv.EnvConnGlobal.Conn, "ImportazioneTab")
        prvParametriImportazione.GetTable()
        prvParametriImportazione.AddColumns()
        AppGrid1.DataSource = prvParametriImportazione.GetDataTable
        AppGrid1.GridView2.BehaviorOptions = _
        AppGrid1.GridView2.BehaviorOptions Or CType(16, DevExpress.XtraGrid.Views.Grid.BehaviorOptionsFlags)

        Dim repositoryItemText As New DorleMex.XtraEditors.Persistent.PersistentTextEdit
        repositoryItemText.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.NoBorder
        repositoryItemText.ReadOnly = True
        ' Code and name cells are read-only text editors, leaving the Selezione checkbox as the
        ' only editable column.
        AppGrid1.MasterView.Columns.Item("CodAzienda").ColumnEdit = repositoryItemText.CreateRepositoryItem
        AppGrid1.MasterView.Columns.Item("RagioneSociale").ColumnEdit = repositoryItemText.CreateRepositoryItem
        AppGrid1.MasterView.Columns.Item("CodAzienda").Caption = "Codice"
        AppGrid1.MasterView.Columns.Item("RagioneSociale").Caption = "Descrizione"
        ' These columns stay in the bound table but are hidden; Avanti still reads Codice and
        ' RagioneSociale from the rows.
        AppGrid1.MasterView.Columns.Item("Codice").VisibleIndex = -1
        AppGrid1.MasterView.Columns.Item("BilancioID").VisibleIndex = -1
        AppGrid1.MasterView.Columns.Item("Bilancio").VisibleIndex = -1
        AppGrid1.MasterView.Columns.Item("Tipo").VisibleIndex = -1
        AppGrid1.MasterView.Columns.Item("StrutturaID").VisibleIndex = -1
        AppGrid1.MasterView.Columns.Item("DescStruttura").VisibleIndex = -1
        AppGrid1.RepositoryItemCheckEdit1.Properties.ReadOnly = False
        AppGrid1.RepositoryItemCheckEdit1.Properties.ValueChecked = True
        AppGrid1.RepositoryItemCheckEdit1.Properties.ValueUnchecked = False
        AppGrid1.RepositoryItemCheckEdit1.Properties.AllowGrayed = False
        AppGrid1.RepositoryItemCheckEdit1.Properties.CheckStyle = DorleMex.XtraEditors.Controls.CheckStyles.Standard
        ' A null Selezione is displayed unchecked, and it also fails the Selezione = True filter,
        ' so such rows are not backed up.
        AppGrid1.RepositoryItemCheckEdit1.Properties.NullStyle = DorleMex.XtraEditors.Controls.StyleIndeterminate.Unchecked
        AppGrid1.GridView2.Columns.Item("Selezione").ColumnEdit = AppGrid1.RepositoryItemCheckEdit1
        AppGrid1.ColumnWidthList = "80,200,40"
    End Sub
    ''' <summary>
    ''' Writes the same SelectState to every row by walking the table from its first row, then flips
    ''' it for the next click.
    ''' </summary>
    Private Sub SelectItem()
        Me.AppGrid1.GridView2.FocusedRowHandle = -1

        prvParametriImportazione.MoveToFirst()
        Do Until prvParametriImportazione.NoMoreRows
            'mette il valore trovato dentro alla cella corrente
            prvParametriImportazione.Item("Selezione") = SelectState
            prvParametriImportazione.GetNextRow()
        Loop
        SelectState = Not SelectState
        ' The caption names the action the next click will perform.
        Button3.Text = IIf(SelectState, "Seleziona Tutto", "Deseleziona Tutto")
    End Sub
End Class
End Namespace
