' Maintains the company table through a single-page form and ties each new or deleted company to
' its own server database and folders. On load it binds every field to an edit control and sets up
' a sorted list of code and name. It also limits commands by user group and by the licensed
' database count. BeforeUpdate and BeforeDeleteQuery copy the numeric code and the abbreviation
' into private fields. AfterUpdate and AfterDelete then use those fields to run named sections of
' the provider's SQL script and to create or remove directories, and both raise AziendaChenged.
Imports AppEnv = AppObject.AppEnv ' Class Ambiente: Variabili standard (non gestite da databound)
Imports TabAziende = AppDBBaseClass.Aziende ' tabella delle aziende
Imports contatore = AppDBBaseClass.Contatore ' tabella dei contatori
Imports UserGroup = AppObject.UserGroup  ' Valori che possono essere assunti dalla class UserInfo
Imports ScriptSQL = AppObject.ScriptSQL  ' Esecuzione script Azienda

Namespace AppBase
Public Class Aziende : Inherits AppWindows.SinglePageForm

    ''' <summary>
    ''' The culture is applied before InitializeComponent so the controls load their resources in
    ''' that language; a name that CultureInfo rejects shows a message and leaves the current
    ''' culture in place.
    ''' </summary>
    Public Sub New(ByRef Language As String)
        MyBase.New(Language)

        ResourceMgr = New Resources.ResourceManager("AppBase._Aziende", System.Reflection.Assembly.GetExecutingAssembly)
        Msg01 = ResourceMgr.GetObject("ErrorMsg_1")

        If Language IsNot Nothing Then
            Try
                System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(Language, False)
            Catch
                MessageBox.Show("The language you have selected is not avaiable!" & vbCrLf & "The application will use the default language", _
                                "Application message", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Error)
            End Try
        End If

        InitializeComponent()
    End Sub

    ' Variabili private della class
    Private prvAziende As TabAziende
    ''' <summary>
    ''' Supplies the next numeric code for each new company.
    ''' </summary>
    Private prvAziendaID As contatore 'Contatore Codici di default
    Private Script As ScriptSQL
    ''' <summary>
    ''' Scratch values shared by the two Validated handlers; they hold only the last computed
    ''' result.
    ''' </summary>
    Private CapitaleSociale As Decimal
    Private Quote As Integer
    Private prvCodice As Integer

    ' Variabili pubbliche della class
    Public AppEnv As AppEnv
    ''' <summary>
    ''' Captured before the save or delete, because AfterUpdate and AfterDelete need them once the
    ''' current row has changed or gone.
    ''' </summary>
    Private _AziendaID As Integer
    Private _SiglaAzienda As String

    Private ResourceMgr As Resources.ResourceManager
    Protected Msg01 As String

    ''' <summary>
    ''' Raised after every update and after each delete that was not cancelled, so listeners can
    ''' reconnect to the changed set of databases.
    ''' </summary>
    Public Event AziendaChenged()

    ''' <summary>
    ''' AppEnv must be assigned by the caller before the form loads, because everything below
    ''' dereferences it.
    ''' </summary>
    Private Sub Aziende_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' In the designer AppEnv is not set, so skipping setup keeps the form editable there.
        If Me.DesignMode Then
            Exit Sub
        End If

        ' Stabilisce la connessione del form alla variabile di connessione globale
        MyBase.Connection = AppEnv.EnvConnGlobal.Conn

        ' Istanziazione dell'oggetto Contatori per la gestione dei codici di default
        prvAziendaID = New contatore(AppEnv.EnvConnGlobal.Conn, "Contatori")
        prvAziendaID.GetCounter(AppDBBaseClass.Contatore.Contatori.Aziende)

        ' Creazione del database table associato al form
        prvAziende = New TabAziende(AppEnv.EnvConnGlobal.Conn, "Aziende")
        ' The table is loaded before it becomes the data source, so the bindings and the list see
        ' its rows.
        prvAziende.GetTable()
        Me.DataSource = prvAziende

        ' Collegamento dei singoli campi del database table con le componenti del form
        Me.BindComponent(txtCodAzienda, "Text", "CodAzienda")
        Me.BindComponent(txtRagioneSociale, "Text", "RagioneSociale")
        Me.BindComponent(txtIndirizzo, "Text", "Indirizzo")
        Me.BindComponent(txtCAP, "Text", "CAP")
        Me.BindComponent(txtCittà, "Text", "Citta")
        Me.BindComponent(txtProvincia, "Text", "Provincia")
        Me.BindComponent(txtStato, "Text", "Stato")
        Me.BindComponent(txtPartitaIVA, "Text", "PartitaIVA")
        Me.BindComponent(txtCapitaleSociale, "Text", "CapitaleSociale")
        Me.BindComponent(txtQuote, "Text", "Quote")
        Me.BindComponent(txtValoreNominale, "Text", "ValoreNominale", True)
        Me.BindComponent(txtCodEsterno, "Text", "CodiceEsterno")

        'Gestione della lista
        HideListGridColumnList("Codice,CodiceEsterno,PartitaIva,Indirizzo,Citta,Cap,Provincia,Stato,CapitaleSociale,Quote,ValoreNominale,CodiceEsterno,TabellaGlobale,StrutturaID,Tipo,EntitaLocale")

        ' Only CodAzienda and RagioneSociale stay visible after the hide list above, so the two
        ' widths below add up to fit this grid width.
        Me.ListGrid.Width = 250

        ListGrid.ColumnWidthList = "70,180"
        Me.ListGrid.ColumnCaption("CodAzienda") = ResourceMgr.GetObject("Col_Azienda")
        Me.ListGrid.ColumnCaption("RagioneSociale") = ResourceMgr.GetObject("Col_RagioneSociale")
        Me.ListGrid.MasterView.Columns("RagioneSociale").SortIndex = 1
        Me.ListGrid.MasterView.Columns("RagioneSociale").SortOrder = DevExpress.XtraGrid.ColumnSortOrder.Ascending

        ' Only Administrators and Power_Users keep the command bar; every other group gets a
        ' read-only view.
        If Not (AppEnv.EnvUser.UserGroup = UserGroup.Administrators Or AppEnv.EnvUser.UserGroup = UserGroup.Power_Users) Then
            Me.DisableCommandBar()
        End If

        'Disabilitazione del pulsante Nuovo se il numero dei DB creati sul server è maggiore del numero
        'dei DB gestiti dalla licenza
        If prvAziende.RecordCount >= AppEnv.NumeroDBGestiti Then
            ' Once the table holds as many companies as the licence allows, the first toolbar
            ' button is disabled; BeforeUpdate repeats the check at save time.
            CmdToolBar.Buttons(0).Enabled = False
        End If

        'Crea l'oggetto per l'esecuzione dello script sql
        Script = New ScriptSQL(AppEnv.Path & "\Documenti")
    End Sub

    Private Sub Aziende_AfterExecDataEntryCommand() Handles MyBase.AfterExecDataEntryCommand
        Select Case OperationSelected
            Case Operation.NEW_RECORD
                'Compilazione del codice azienda
                prvCodice = prvAziendaID.GetCounterValue(1)
                prvAziende.Item("Codice") = prvCodice
                Me.txtCodAzienda.EditValue = prvCodice.ToString.PadLeft(3, "0"c)
                Me.txtCodAzienda.DoValidate()
            Case Operation.MODIFY_RECORD
                ' The visible code names the company's folders under Documenti and Nota, so
                ' changing it on an existing record would leave those folders behind.
                Me.txtCodAzienda.Properties.ReadOnly = True
        End Select
    End Sub

    ''' <summary>
    ''' Runs only when the delete went through; it relies on the ID and abbreviation saved by
    ''' BeforeDeleteQuery.
    ''' </summary>
    Private Sub Aziende_AfterDelete(ByVal Cancel As Boolean) Handles MyBase.AfterDelete
        If Cancel = False Then

            'Genera l'evento per dare la possibilita' di connettersi al nuovo database
            RaiseEvent AziendaChenged()

            'Eliminazione del database dal server
            Script.ParamSQL(0, 1) = "Merger" & _AziendaID.ToString.PadLeft(3, "0"c)
            ' The database name is built from the ID, e.g. ID 12 gives "Merger012", and the "Drop
            ' DB Azienda" section of the provider's script removes it.
            Script.ExecuteScriptSQL(AppEnv.EnvConnGlobal.Conn, System.Windows.Forms.Application.StartupPath & "\" & Me.GetScriptName, "Drop DB Azienda")

            Dim cmdTmp As AppDb.AppDbCommand
            cmdTmp = New AppDb.AppDbCommand(AppEnv.EnvConnGlobal.Conn.ProviderType)
            cmdTmp.Connection = AppEnv.EnvConnGlobal.Conn

            ' The ID is an integer, so the SQL text only ever contains digits.
            cmdTmp.CommandText = "DELETE FROM Aziende_ParametriBilancio WHERE AziendaID = " & _AziendaID.ToString
            cmdTmp.ExecuteNonQuery()

            cmdTmp.CommandText = "DELETE FROM ParametriBilancio WHERE AziendaID = " & _AziendaID.ToString
            cmdTmp.ExecuteNonQuery()

            'Eliminazione delle associazioni tra Utenti e Aziende
            cmdTmp.CommandText = "DELETE FROM UtentiAziende WHERE AziendaID = " & _AziendaID.ToString
            cmdTmp.ExecuteNonQuery()

            ' Without this check an empty abbreviation would make each path the parent Documenti
            ' or Nota folder, and the recursive delete would erase every company's files.
            If _SiglaAzienda <> "" Then

                Dim path As String

                'Cancellazione delle directory del documenti
                path = AppEnv.Path & "\Documenti\" & _SiglaAzienda
                If System.IO.Directory.Exists(path) Then
                    System.IO.Directory.Delete(path, True)
                End If

                'Cancellazione delle directory delle strutture nota personalizzate
                path = AppEnv.Path & "\Strutture Base\Nota\" & _SiglaAzienda
                If System.IO.Directory.Exists(path) Then
                    System.IO.Directory.Delete(path, True)
                End If

            End If

        End If
    End Sub

    ''' <summary>
    ''' Nominal value is capital divided by shares, rounded to five decimals, e.g. 10000 / 3 gives
    ''' 3333.33333. An empty box counts as zero, and a zero in either box gives "0" instead of
    ''' dividing.
    ''' </summary>
    Private Sub txtCapitaleSociale_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCapitaleSociale.Validated
        If Me.DataEntryStatus = Operation.MODIFY_RECORD Or Me.DataEntryStatus = Operation.NEW_RECORD Then

            'Rinforza assegnamento ----------------------------------
            CapitaleSociale = CDec(IIf(txtCapitaleSociale.Text = "", 0, txtCapitaleSociale.Text))
            Quote = CInt(IIf(txtQuote.Text = "", 0, txtQuote.Text))

            If Quote = 0 Or CapitaleSociale = 0 Then
                txtValoreNominale.Text = "0"
            Else
                CapitaleSociale /= Quote
                txtValoreNominale.Text = CStr(Decimal.Round(CapitaleSociale, 5))
            End If

        End If
    End Sub

    ''' <summary>
    ''' Same calculation as the capital handler, so editing either box refreshes the nominal value.
    ''' </summary>
    Private Sub txtQuote_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtQuote.Validated
        If Me.DataEntryStatus = Operation.MODIFY_RECORD Or Me.DataEntryStatus = Operation.NEW_RECORD Then

            'Rinforza assegnamento ----------------------------------
            CapitaleSociale = CDec(IIf(txtCapitaleSociale.Text = "", 0, txtCapitaleSociale.Text))
            Quote = CInt(IIf(txtQuote.Text = "", 0, txtQuote.Text))

            If Quote = 0 Or CapitaleSociale = 0 Then
                txtValoreNominale.Text = "0"
            Else
                CapitaleSociale /= Quote
                txtValoreNominale.Text = CStr(Decimal.Round(CapitaleSociale, 5))
            End If
        End If
    End Sub

    Private Sub Aziende_BeforeDeleteQuery(ByRef Cancel As Boolean) Handles MyBase.BeforeDeleteQuery
        ' Saved here because AfterDelete runs after the row is gone and can no longer read these
        ' columns.
        _AziendaID = prvAziende.Item("Codice")
        _SiglaAzienda = prvAziende.Item("CodAzienda")
    End Sub

    Private Sub Aziende_RowIndexViolatedError() Handles MyBase.RowIndexViolatedError
        ' Raised on an index violation, for example a duplicate company code.
        MsgBox(Msg01, MsgBoxStyle.Critical)
    End Sub

    Private Sub Aziende_RowValidatingError(ByVal e As AppDb.AppDbValidatingErrorEventArgs) Handles MyBase.RowValidatingError
        ' Only error codes 1 and 2 show a message; any other code passes silently.
        Select Case e.ErrorCode
            Case 1
                MsgBox(ResourceMgr.GetObject("ErrorMsg_2"), MsgBoxStyle.Critical)
            Case 2
                MsgBox(ResourceMgr.GetObject("ErrorMsg_3"), MsgBoxStyle.Critical)
        End Select
    End Sub

    Private Sub Aziende_AfterUpdate() Handles MyBase.AfterUpdate
        ' Only new companies get a database; edits just raise the event below.
        If Me.DataEntryStatus = Operation.NEW_RECORD Then
            'Creazione del database sul server
            Try
                ' _AziendaID was captured in BeforeUpdate; the three script sections must run in
                ' this order because tables need the database and the inserted records need the
                ' tables.
                Script.ParamSQL(0, 1) = "Merger" & _AziendaID.ToString.PadLeft(3, "0"c)

                'Generazione Database
                Script.ExecuteScriptSQL(AppEnv.EnvConnGlobal.Conn, System.Windows.Forms.Application.StartupPath & "\" & GetScriptName, "Crea DB Azienda") 'Creazione Database

                'Generazione tabelle Documenti
                Script.ExecuteScriptSQL(AppEnv.EnvConnGlobal.Conn, System.Windows.Forms.Application.StartupPath & "\" & GetScriptName, "Crea Tabelle") 'Creazione tabelle

                'Inserimento record Rettifiche
                Script.ExecuteScriptSQL(AppEnv.EnvConnGlobal.Conn, System.Windows.Forms.Application.StartupPath & "\" & GetScriptName, "Record Rettifiche")

                'Creazione delle directory delle strutture nota personalizzate
                Dim path As String = AppEnv.Path & "\Strutture Base\Nota\" & _SiglaAzienda
                System.IO.Directory.CreateDirectory(path)

                'Creazione delle directory dei documenti
                path = AppEnv.Path & "\Documenti\" & _SiglaAzienda
                ' path now points to the documents folder, so the template files below are copied
                ' there.
                System.IO.Directory.CreateDirectory(path)

                'Copia delle strutture nota personalizzate

                If System.IO.File.Exists(AppEnv.Path & "\Strutture Base\Strutture Nota\" & "Nota.Dot") Then
                    ' Each template is copied only if the source exists. File.Copy without
                    ' overwrite throws if the target is already present, which ends the remaining
                    ' steps.
                    System.IO.File.Copy(AppEnv.Path & "\Strutture Base\Strutture Nota\" & "Nota.Dot", path & "\" & "Nota.Dot")
                End If

                If System.IO.File.Exists(AppEnv.Path & "\Strutture Base\Strutture Layout\" & "Layout.Dot") Then
                    System.IO.File.Copy(AppEnv.Path & "\Strutture Base\Strutture Layout\" & "Layout.Dot", path & "\" & "Layout.Dot")
                End If

                If System.IO.File.Exists(AppEnv.Path & "\Strutture Base\Strutture Nota\" & "Nota.Dotx") Then
                    System.IO.File.Copy(AppEnv.Path & "\Strutture Base\Strutture Nota\" & "Nota.Dotx", path & "\" & "Nota.Dotx")
                End If

                If System.IO.File.Exists(AppEnv.Path & "\Strutture Base\Strutture Layout\" & "Layout.Dotx") Then
                    System.IO.File.Copy(AppEnv.Path & "\Strutture Base\Strutture Layout\" & "Layout.Dotx", path & "\" & "Layout.Dotx")
                End If

            Catch ex As Exception
                ' Any failure in creation just shows its message; the steps after it are skipped
                ' and the event is still raised.
                MsgBox(ex.Message)
            End Try
        End If

        'Genera l'evento per dare la possibilita' di connettersi ai nuovi database
        RaiseEvent AziendaChenged()
    End Sub

    ''' <summary>
    ''' Picks the script file from the connection's provider; any other provider returns an empty
    ''' name, so the script path becomes the bare startup folder.
    ''' </summary>
    Private Function GetScriptName() As String
        Dim _ScriptName As String = ""
        Select Case AppEnv.EnvConnGlobal.Conn.ProviderType
            Case AppDb.ProviderSupported.MSDE
                _ScriptName = "ScriptMSDE.Sql"

            Case AppDb.ProviderSupported.MSSQL
                _ScriptName = "ScriptMSSQL.Sql"
        End Select
        Return _ScriptName
    End Function

    Private Sub Aziende_BeforeUpdate(ByRef Cancel As Boolean) Handles MyBase.BeforeUpdate
        If Me.DataEntryStatus = Operation.NEW_RECORD Then
            'Controlla che non si sia raggiunto  il limite dei DB che è possibile generare 
            '(valore contenuto nel file di licenza)
            If prvAziende.RecordCount >= AppEnv.NumeroDBGestiti Then
                ' Cancelling and switching to UNDO_RECORD discards the new row once the licensed
                ' database limit is reached.
                Cancel = True
                Me.SetDataEntryStatus(Operation.UNDO_RECORD)
                MsgBox(ResourceMgr.GetObject("ErrorMsg_4"), MsgBoxStyle.Information)
                Exit Sub
            End If

            ' Captured here so AfterUpdate can name the new database and folders from the row
            ' being saved.
            _AziendaID = prvAziende.Item("Codice")
            _SiglaAzienda = prvAziende.Item("CodAzienda")
        End If
    End Sub
End Class
End Namespace
