Imports System
Imports System.Globalization
Imports System.Threading
Imports AppObject
Imports AppWindows.SinglePageForm.Operation

Namespace AppBase
''' <summary>
''' Form che gestisce le celle unite delle tabelle.
''' </summary>
Partial Public Class TabelleCelleUnione
    Inherits AppWindows.SinglePageForm

    ' Gestione e lista della connessione corrente che si deve aprire!
    Private prvCelleUnione As DETabelleCelleUnione

    ''' <summary>
    ''' Row is Nothing when the event follows a delete.
    ''' </summary>
    Public Event DataChanged(ByRef Row As DataRow, Riga As Integer, Col As Integer) ' Sollevata ogni volta che modificano colonne/righe della tabella delle celle unione...

    ' Selettore ambiente
    Public AppEnv As AppObject.AppEnv

    ' Codice della tabella
    Public CodiceTabella As Integer

    Public oldRiga, oldCol As Integer

    ' Gestione tipo della tabella selezionata!
    Public TipoTabella As AppDBBaseClass.TabelleTeste.TipoTabella

    ' Definizione delle risorse
    Private ResourceMgr As System.Resources.ResourceManager

    Public Sub New(ByRef Language As String)
        MyBase.New(Language)

        ' Inizializza le risorse della form
        ResourceMgr = New System.Resources.ResourceManager("AppBase._TabelleCelleUnione", _
                System.Reflection.Assembly.GetExecutingAssembly)

        If Not [Language] Is Nothing Then
            Try
                ' An unknown culture name throws here. The message is shown and the current UI
                ' culture stays.
                Thread.CurrentThread.CurrentUICulture = New CultureInfo([Language])
            Catch
                MessageBox.Show("The language you have selected is not avaiable!" & vbCrLf & _
                              "The application will use the default language", "Application message", _
                              MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

        InitializeComponent()
    End Sub

    Private Sub TabelleCelleUnione_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Apro le connessioni alle tabelle principali, solo SE sono tabelle di sistema PRIMARIE, altrimenti apro le tabelle locali
        If TipoTabella = AppDBBaseClass.TabelleTeste.TipoTabella.STRUTTURA_BILANCIO Or _
           TipoTabella = AppDBBaseClass.TabelleTeste.TipoTabella.STRUTTURA_NOTA Or _
           TipoTabella = AppDBBaseClass.TabelleTeste.TipoTabella.STRUTTURA_LAYOUT_STAMPA Then
            ' Prodotti, Clienti and CoordVoci use the global connection. Every other type uses the
            ' local one.
            prvCelleUnione = New DETabelleCelleUnione(AppEnv.EnvConnGlobal.Conn, "TabelleCelleUnione")
        Else
            prvCelleUnione = New DETabelleCelleUnione(AppEnv.EnvConnLocal.Conn, "TabelleCelleUnione")
        End If

        ' Se richiesto riduco la selezione solamente ad una tabella particolare!
        If CodiceTabella <> -1 Then
            prvCelleUnione.WhereString = "Codice=?"
            ' Fills the single "?" placeholder of WhereString.
            prvCelleUnione.Param(0) = CodiceTabella
        End If

        DataSource = prvCelleUnione

        BindComponent(PosRiga, "EditValue", "PosRiga")
        BindComponent(DescPosCol, "EditValue", "DescCol")
        BindComponent(Lunghezza, "EditValue", "Lunghezza")
        BindComponent(Larghezza, "EditValue", "Larghezza")

        HideListGridColumnList("DescCol,Codice,Lunghezza,Larghezza")
        ListGrid.Width = 200

        ListGrid.ColumnCaptionList = _
            ResourceMgr.GetObject("ColumnCaptionList")

        ' Disabilito la possibilità di aggiungere nuovi elementi di uno specifica tabella....
        If Not (TipoTabella = AppDBBaseClass.TabelleTeste.TipoTabella.BILANCIO Or _
                AppEnv.CodiceApplicazione = AppObject.EnvCodApp.CadEditor And AppEnv.TipoApplicazione <> AppObject.EnvTypeApp.CadServer And _
                (TipoTabella = AppDBBaseClass.TabelleTeste.TipoTabella.STRUTTURA_BILANCIO Or TipoTabella = AppDBBaseClass.TabelleTeste.TipoTabella.STRUTTURA_NOTA)) AndAlso _
           (AppEnv.EnvUser.UserGroup <> AppObject.UserGroup.Administrators OrElse _
            Not (TipoTabella = AppDBBaseClass.TabelleTeste.TipoTabella.STRUTTURA_BILANCIO Or TipoTabella = AppDBBaseClass.TabelleTeste.TipoTabella.STRUTTURA_NOTA)) Then
            ' Reached unless the type is TipoContabilit, or CadEditor outside CadServer works on
            ' Prodotti/Conversioni, or an administrator works on Prodotti/Clienti. In the first
            ' test And binds tighter than Or.
            DisableCommandBar(0, 2)
        End If
    End Sub

    Private Sub TabelleCelleUnione_RowValidatingError(ByVal e As AppDb.AppDbValidatingErrorEventArgs) Handles MyBase.RowValidatingError
        ' Error codes other than 1 to 3 show no message.
        Select Case e.ErrorCode
            Case 1
                MsgBox(CStr(ResourceMgr.GetObject("ErrorMsg_1")), MsgBoxStyle.Critical)
            Case 2
                MsgBox(CStr(ResourceMgr.GetObject("ErrorMsg_2")), MsgBoxStyle.Critical)
            Case 3
                MsgBox(CStr(ResourceMgr.GetObject("ErrorMsg_3")), MsgBoxStyle.Critical)
        End Select
    End Sub

    Private Sub TabelleCelleUnione_BeforeUpdate(ByRef Cancel As Boolean) Handles MyBase.BeforeUpdate
        ' Rows saved without a table code take CodiceTabella. Existing codes are kept.
        If prvCelleUnione("Codice") Is DBNull.Value Then
            prvCelleUnione("Codice") = CodiceTabella
        End If
    End Sub

    Private Sub TabelleCelleUnione_BeforeExecDataEntryCommand() Handles MyBase.BeforeExecDataEntryCommand
        ' Validation runs when a region is added and when it is saved. Other commands, delete among
        ' them, skip it.
        If OperationSelected = NEW_RECORD Or OperationSelected = SAVE_RECORD Then
            prvCelleUnione.ActivateValidating = True
        Else
            prvCelleUnione.ActivateValidating = False
        End If
    End Sub

    Private Sub TabelleCelleUnione_AfterUpdate() Handles MyBase.AfterUpdate
        RaiseEvent DataChanged(prvCelleUnione.GetCurrentRow, prvCelleUnione("PosRiga"), prvCelleUnione("PosCol"))
    End Sub

    Private Sub TabelleCelleUnione_AfterDelete(ByVal Cancel As Boolean) Handles MyBase.AfterDelete
        If Not Cancel Then
            ' A cancelled delete sends no notification.
            RaiseEvent DataChanged(Nothing, oldRiga, oldCol)
        End If
    End Sub

    ''' <summary>
    ''' Saves the cell position before the row goes, so AfterDelete can still report it.
    ''' </summary>
    Private Sub TabelleCelleUnione_BeforeDelete(ByRef Cancel As Boolean, ByVal DeleteQueryAnnswer As Boolean) Handles MyBase.BeforeDelete
        oldRiga = prvCelleUnione("PosRiga")
        oldCol = prvCelleUnione("PosCol")
    End Sub
End Class
End Namespace
