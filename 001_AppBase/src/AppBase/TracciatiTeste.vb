' A window for editing the heads of import layouts, each naming the table it fills, the kind of
' source and flow, and the separators and delimiter the import reads. Load opens the head table on
' the global connection as the form's data source. It fills each lookup editor from a fixed list
' through ImpostaElenco and binds the editors to the head's columns. Saving runs BeforeUpdate,
' which assigns the code, then AfterUpdate, which adds missing parameter rows. Sample file names
' are not bound to any column; they live in ElencoFileEsempio for the life of the window, keyed by
' head code. RowChanged reads them back, and the Dettaglio button passes the current one to the
' field rows dialog.
Imports AppObject
Imports AppDBBaseClass
Imports System.Data.OleDb
Imports System.Resources
Imports System.Threading
Imports System.Globalization
Imports AppDB.AppDB
Imports ImpExpData.Data

Namespace AppBase
Partial Public Class TracciatiTeste
    Inherits AppWindows.SinglePageForm

    ''' <summary>
    ''' Must be set by the caller before the form loads, since Load takes every connection from it.
    ''' </summary>
    Public appenv As AppEnv
    ''' <summary>
    ''' Data source of the form: its current row is the head being shown and edited.
    ''' </summary>
    Dim prvTracciatiTeste As TracciatoTeste
    ''' <summary>
    ''' Parameter rows of one head, filtered by code and sequence before each read in AfterUpdate.
    ''' </summary>
    Dim prvTracciatiParam As TracciatoParametri
    Dim prvTraccDefTab As TracciatiDefTabelle
    ''' <summary>
    ''' Table definitions read once at Load; they feed the NomeTabella lookup and turn a table name
    ''' into its definition code.
    ''' </summary>
    Dim ElencoDefTab As TracciatiDefTabelle
    ''' <summary>
    ''' Parameters declared by one table definition, filtered by definition code.
    ''' </summary>
    Dim prvTraccDefParam As TracciatiDefParam

    ''' <summary>
    ''' Each of these lists is the data source of one lookup editor; Separatore_ProcessNewValue
    ''' appends to them, so a typed value stays offered until the window closes.
    ''' </summary>
    Dim ElencoTipoFileExt As New ArrayList
    Dim ElencoTipoFlusso As New ArrayList
    Dim ElencoDelimCampo As New ArrayList
    Dim ElencoDelimRiga As New ArrayList
    Dim ElencoDelimStringa As New ArrayList
    Dim ElencoSepDecimali As New ArrayList
    Dim ElencoSepMigliaia As New ArrayList

    Dim ValueItem As ValueDescriptionItem
    ''' <summary>
    ''' Counter for head codes, selected at Load and drawn from by BeforeUpdate.
    ''' </summary>
    Dim ContTrac As AppDBBaseClass.Contatore

    Dim prvCodTabDef As Integer
    ''' <summary>The sample file of each layout shown in this window, by its code.</summary>
    Dim ElencoFileEsempio As New Hashtable

    ''' <summary>
    ''' Replaced by a new dialog on each Dettaglio click.
    ''' </summary>
    Dim currDettaglioCampi As New TracciatiRighe(Nothing)
    ''' <summary>
    ''' Localised captions and messages; the UI culture set in the constructor picks their language.
    ''' </summary>
    Dim ResourceMgr As New ResourceManager("AppBase._TracciatiTeste", System.Reflection.Assembly.GetExecutingAssembly())
    ''' <summary>
    ''' Created at Load and recognised by reference in CustomButtonClick.
    ''' </summary>
    Dim btnDettaglio As System.Windows.Forms.ToolBarButton


    ''' <summary>
    ''' The culture is set before InitializeComponent so the designer's resources load in that
    ''' language. A name CultureInfo rejects raises an exception; the message is shown and the
    ''' thread keeps its culture. Nothing leaves the culture unchanged.
    ''' </summary>
    Public Sub New(ByRef Language As String)
        MyBase.New(Language)
        If Not Language Is Nothing Then
            Try
                Thread.CurrentThread.CurrentUICulture = New CultureInfo(Language)
            Catch
                MessageBox.Show("The language you have selected is not avaiable!" & vbCrLf & "The application will use the default language", "Application message", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call

    End Sub

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Intestazione As System.Windows.Forms.Label
    Friend WithEvents LDescrizione As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TipoFileExt As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents TipoFlusso As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents NomeTabella As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Descrizione As DorleMex.XtraEditors.TextEdit
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents SeparatoreRiga As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents SeparatoreCampo As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents DelimitStringa As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents NomeFilePredef As DorleMex.XtraEditors.ButtonEdit
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents NonImportareRigaSeErrore As DorleMex.XtraEditors.CheckEdit
    Friend WithEvents SeparatoreMigliaia As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents SeparatoreDecimali As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents Label8 As System.Windows.Forms.Label

    ''' <summary>
    ''' Heads of the import layouts (Tracciati_Teste) on the global connection: the table they fill
    ''' (TracciatiDefTabelle), the kind of file and flow, separators and delimiter. The Dettaglio
    ''' button opens the layout's field rows (TracciatiRighe) and records whether the layout is usable.
    ''' </summary>
    Private Sub TracciatiTeste_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' In the designer appenv is not set and there is no database, so loading stops here.
        If DesignMode Then Exit Sub

        ContTrac = New AppDBBaseClass.Contatore(appenv.EnvConnGlobal.Conn, "Contatori")
        ' Selects the Tracciati_Teste counter, so that GetCounterValue in BeforeUpdate returns
        ' head codes.
        ContTrac.GetCounter(AppDBBaseClass.Contatore.Contatori.Tracciati_Teste)

        prvTracciatiTeste = New TracciatoTeste(appenv.EnvConnGlobal.Conn, "Tracciati_Teste")
        prvTracciatiTeste.OrderFieldsList = "Descrizione"
        ' The list grid and every binding below follow this object's current row.
        DataSource = prvTracciatiTeste

        ElencoDefTab = New TracciatiDefTabelle(appenv.EnvConnGlobal.Conn, "TracciatiDefTabelle")
        ElencoDefTab.GetTable()
        NomeTabella.Properties.LookUpData.DataSource = ElencoDefTab.GetDataTable
        NomeTabella.Properties.PopulateColumns()
        NomeTabella.Properties.LookUpData.DisplayField = "Descrizione"
        ' The head stores the table's Nome, not its Codice; this is why AfterUpdate and the
        ' Dettaglio button call GetCodeFromName.
        NomeTabella.Properties.LookUpData.KeyField = "Nome"
        NomeTabella.Properties.LookUpData.ListFields("Codice").Visible = False
        prvTraccDefParam = New TracciatiDefParam(appenv.EnvConnGlobal.Conn, "TracciatiDefParam")
        ' The question marks are filled through Param before each GetTable in AfterUpdate.
        prvTraccDefParam.WhereString = "Codice=?"
        prvTracciatiParam = New TracciatoParametri(appenv.EnvConnGlobal.Conn, "Tracciati_Righe_Parametri")
        prvTracciatiParam.WhereString = "Codice=? AND Sequenza=?"

        ' The kinds of source and of text flow that the import engines read
        ' (ImpExpData.ExternalSourceType, ImpExpData.ExtSrcTxt.TypeIE).
        ElencoTipoFileExt.Add(New ValueDescriptionItem(CInt(ImpExpData.ExternalSourceType.TEXT), ResourceMgr.GetString("TipoFileExt_Testo")))
        ElencoTipoFileExt.Add(New ValueDescriptionItem(CInt(ImpExpData.ExternalSourceType.EXCEL), ResourceMgr.GetString("TipoFileExt_Excel")))
        ElencoTipoFileExt.Add(New ValueDescriptionItem(CInt(ImpExpData.ExternalSourceType.XML), ResourceMgr.GetString("TipoFileExt_XML")))
        ElencoTipoFlusso.Add(New ValueDescriptionItem(CInt(ImpExpData.ExtSrcTxt.TypeIE.Separator), ResourceMgr.GetString("TipoFlusso_Separatore")))
        ElencoTipoFlusso.Add(New ValueDescriptionItem(CInt(ImpExpData.ExtSrcTxt.TypeIE.Fixed), ResourceMgr.GetString("TipoFlusso_Fisso")))
        ' The stored value is the character itself and the description is what the user sees; the
        ' tab is shown by its localised name.
        ElencoDelimCampo.Add(New ValueDescriptionItem(";", ";"))
        ElencoDelimCampo.Add(New ValueDescriptionItem(",", ","))
        ElencoDelimCampo.Add(New ValueDescriptionItem(Chr(9), ResourceMgr.GetString("Tabulazione")))
        ElencoDelimCampo.Add(New ValueDescriptionItem("|", "|"))
        ElencoDelimRiga.Add(New ValueDescriptionItem(vbCrLf, "CR+LF"))
        ElencoDelimRiga.Add(New ValueDescriptionItem(vbLf, "LF"))
        ElencoDelimRiga.Add(New ValueDescriptionItem(vbCr, "CR"))
        ' DBNull stored means the flow has no text delimiter.
        ElencoDelimStringa.Add(New ValueDescriptionItem(System.DBNull.Value, ResourceMgr.GetString("Nessuno")))
        ElencoDelimStringa.Add(New ValueDescriptionItem("""", """"))
        ElencoDelimStringa.Add(New ValueDescriptionItem("'", "'"))
        ' A null separator makes the engines use those of the current culture.
        ElencoSepDecimali.Add(New ValueDescriptionItem(System.DBNull.Value, ResourceMgr.GetString("Predefinito")))
        ElencoSepDecimali.Add(New ValueDescriptionItem(",", ","))
        ElencoSepDecimali.Add(New ValueDescriptionItem(".", "."))
        ElencoSepMigliaia.Add(New ValueDescriptionItem(System.DBNull.Value, ResourceMgr.GetString("Predefinito")))
        ElencoSepMigliaia.Add(New ValueDescriptionItem(".", "."))
        ElencoSepMigliaia.Add(New ValueDescriptionItem(",", ","))
        ' ImpostaElenco needs the lists already filled.
        ImpostaElenco(TipoFileExt, ElencoTipoFileExt)
        ImpostaElenco(TipoFlusso, ElencoTipoFlusso)
        ImpostaElenco(SeparatoreCampo, ElencoDelimCampo)
        ImpostaElenco(SeparatoreRiga, ElencoDelimRiga)
        ImpostaElenco(DelimitStringa, ElencoDelimStringa)
        ImpostaElenco(SeparatoreDecimali, ElencoSepDecimali)
        ImpostaElenco(SeparatoreMigliaia, ElencoSepMigliaia)

        NonImportareRigaSeErrore.Properties.Caption = ResourceMgr.GetString("NonImportareRigaSeErrore")

        ' NomeFilePredef has no binding: its text is kept per head in ElencoFileEsempio instead.
        BindComponent(Descrizione, "EditValue", "Descrizione")
        BindComponent(NomeTabella, "EditValue", "NomeTabella")
        BindComponent(TipoFileExt, "EditValue", "TipoFileExt")
        BindComponent(TipoFlusso, "EditValue", "TipoFlusso")
        BindComponent(SeparatoreCampo, "EditValue", "SeparatoreCampo")
        BindComponent(DelimitStringa, "EditValue", "DelimitStringa")
        BindComponent(SeparatoreDecimali, "EditValue", "SeparatoreDecimali")
        BindComponent(SeparatoreMigliaia, "EditValue", "SeparatoreMigliaia")
        BindComponent(NonImportareRigaSeErrore, "EditValue", "NonImportareRigaSeErrore")

        ' Only Descrizione stays visible in the list grid.
        HideListGridColumnList("Codice,Sequenza,NomeTabella,TipoFileExt,TipoFlusso,SeparatoreCampo,DelimitStringa,SeparatoreDecimali,SeparatoreMigliaia,NonImportareRigaSeErrore,Utilizzabile,Ambito,TabellaLocale,TabellaGlobale")
        ListGrid.ColumnCaption("Descrizione") = ResourceMgr.GetString("Col_Descrizione")

        btnDettaglio = AddToolBarButton(ToolBarButtonStyle.PushButton, ResourceMgr.GetString("btnDettaglio"), ImageList2.Images(0))
    End Sub

    ''' <summary>
    ''' The editor shows Description and writes StoreValue into its bound column. PopulateColumns
    ''' builds the list columns from the items, so StoreValue can then be hidden from the drop-down.
    ''' </summary>
    Private Sub ImpostaElenco(ByVal Editor As DorleMex.XtraEditors.LookUpEdit, ByVal Elenco As ArrayList)
        Editor.Properties.LookUpData.DataSource = Elenco
        Editor.Properties.PopulateColumns()
        Editor.Properties.LookUpData.DisplayField = "Description"
        Editor.Properties.LookUpData.KeyField = "StoreValue"
        Editor.Properties.LookUpData.ListFields("StoreValue").Visible = False
    End Sub

    ''' <summary>
    ''' A new head takes its code from the Tracciati_Teste counter; its first table is sequence 1.
    ''' </summary>
    Private Sub TracciatiTeste_BeforeUpdate(ByRef Cancel As Boolean) Handles MyBase.BeforeUpdate
        ' A null code means the head was never saved; a saved head keeps its code and sequence.
        If IsDBNull(prvTracciatiTeste("Codice")) Then
            prvTracciatiTeste("Codice") = ContTrac.GetCounterValue(1)
            prvTracciatiTeste("Sequenza") = 1
        End If
    End Sub

    ''' <summary>
    ''' A saved head keeps its sample file and gets the parameters of its table's definition
    ''' (TracciatiDefParam) that it lacks, whose values the import sets (Tracciati_Righe_Parametri).
    ''' </summary>
    Private Sub TracciatiTeste_AfterUpdate() Handles MyBase.AfterUpdate
        ' Runs after the insert, so even a new head now has the code this entry is stored under.
        ElencoFileEsempio(prvTracciatiTeste("Codice")) = NomeFilePredef.Text
        ' & "" turns a null table name into an empty string before the lookup.
        prvTraccDefParam.Param(0) = ElencoDefTab.GetCodeFromName(prvTracciatiTeste("NomeTabella") & "")
        prvTraccDefParam.GetTable()
        prvTracciatiParam.Param(0) = prvTracciatiTeste("Codice")
        prvTracciatiParam.Param(1) = prvTracciatiTeste("Sequenza")
        ' Reads the parameter rows this head already has.
        prvTracciatiParam.GetTable()
        For Each Parametro As DataRow In prvTraccDefParam.GetDataTable.Rows
            ' Only a definition parameter with no row of the same NomeCampoInt is added. If the
            ' definition declares A, B and C and the head has A, rows for B and C are inserted,
            ' and a second save adds nothing.
            If prvTracciatiParam.SelectRow("NomeCampoInt='" & Parametro("Nome") & "'").Length = 0 Then
                ' The new row takes the head's code and sequence as its keys; its value is left
                ' for the import to set.
                prvTracciatiParam.GetNewRow()
                prvTracciatiParam("Codice") = prvTracciatiTeste("Codice")
                prvTracciatiParam("Sequenza") = prvTracciatiTeste("Sequenza")
                prvTracciatiParam("NomeCampoInt") = Parametro("Nome")
                prvTracciatiParam.Insert()
            End If
        Next
        ' Writes every row inserted in the loop in one call.
        prvTracciatiParam.Update()
    End Sub

    ''' <summary>
    ''' The head shown brings its own sample file and the separators its flow uses; a new head,
    ''' which the list focuses without a row change, none.
    ''' </summary>
    Private Sub TracciatiTeste_RowChanged() Handles MyBase.RowChanged, MyBase.AfterExecDataEntryCommand
        ' There is no current row when the head table is empty.
        If prvTracciatiTeste.GetCurrentRow Is Nothing Then Exit Sub
        ' A code never stored gives Nothing, which & "" turns into an empty text, so the previous
        ' head's file does not stay shown.
        NomeFilePredef.Text = ElencoFileEsempio(prvTracciatiTeste("Codice")) & ""
        AbilitaSeparatori(prvTracciatiTeste("TipoFlusso"))
    End Sub

    Private Sub TipoFlusso_CloseUp(ByVal sender As Object, ByVal e As DorleMex.XtraEditors.Controls.CloseUpEventArgs) Handles TipoFlusso.CloseUp
        ' e.Value is the choice just made, before the binding writes it back, so the editors
        ' switch at once.
        AbilitaSeparatori(e.Value)
    End Sub

    ''' <summary>
    ''' A fixed-width flow has no field separator, text delimiter or row separator.
    ''' </summary>
    Private Sub AbilitaSeparatori(ByVal Flusso As Object)
        ' Fixed gives False and disables the three editors; Separator, a null or no value gives
        ' True.
        Dim Separatori As Boolean = IsDBNull(Flusso) OrElse Flusso Is Nothing OrElse CInt(Flusso) <> ImpExpData.ExtSrcTxt.TypeIE.Fixed
        SeparatoreCampo.Enabled = Separatori
        DelimitStringa.Enabled = Separatori
        SeparatoreRiga.Enabled = Separatori
    End Sub

    ''' <summary>
    ''' A separator or delimiter typed by hand joins the list of its editor, which then keeps it.
    ''' </summary>
    Private Sub Separatore_ProcessNewValue(ByVal sender As Object, ByVal e As DorleMex.XtraEditors.Controls.ProcessNewValueEventArgs) Handles DelimitStringa.ProcessNewValue, SeparatoreCampo.ProcessNewValue, SeparatoreDecimali.ProcessNewValue, SeparatoreMigliaia.ProcessNewValue, SeparatoreRiga.ProcessNewValue
        ' sender is late bound; its DataSource is the ArrayList ImpostaElenco assigned. The typed
        ' text becomes both stored value and description, and Handled accepts it into the editor.
        CType(sender.LookUpData.DataSource, ArrayList).Add(New ValueDescriptionItem(e.DisplayValue, e.DisplayValue))
        e.Handled = True
    End Sub

    Private Sub TracciatiTeste_RowValidatingError(ByVal e As AppDb.AppDbValidatingErrorEventArgs) Handles MyBase.RowValidatingError
        ' Codes 1 to 4 show the resource messages ErrorMsg_1 to ErrorMsg_4; any other code shows
        ' nothing here.
        Select Case e.ErrorCode
            Case 1 To 4
                MsgBox(ResourceMgr.GetString("ErrorMsg_" & e.ErrorCode.ToString), MsgBoxStyle.Critical)
        End Select
    End Sub

    ''' <summary>
    ''' Deleting a head also deletes its field rows and parameters.
    ''' </summary>
    Private Sub TracciatiTeste_BeforeDelete(ByRef Cancel As Boolean, ByVal DeleteQueryAnnswer As Boolean) Handles MyBase.BeforeDelete
        ' Runs only when DeleteQueryAnnswer is true, using the key of the head being deleted.
        If DeleteQueryAnnswer Then prvTracciatiTeste.DeleteAll(prvTracciatiTeste("Codice"), prvTracciatiTeste("Sequenza"))
    End Sub

    Private Sub TracciatiTeste_CustomButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles MyBase.CustomButtonClick
        ' Other custom buttons are left to other handlers.
        If Not e.Button Is btnDettaglio Then Exit Sub
        ' Field rows need a saved head, so an empty list or an unsaved head opens nothing.
        If prvTracciatiTeste.RecordCount = 0 OrElse IsDBNull(prvTracciatiTeste("Codice")) Then Exit Sub

        ' The field rows are those of the definition of the layout's table.
        currDettaglioCampi = New TracciatiRighe(appenv.EnvLanguage)
        currDettaglioCampi.AppEnv = appenv
        ' The dialog shows the fields of the head's table definition for this head's code and
        ' sequence.
        currDettaglioCampi.CodiceDefinizione = ElencoDefTab.GetCodeFromName(prvTracciatiTeste("NomeTabella") & "")
        currDettaglioCampi.CodiceTracciato = prvTracciatiTeste("Codice")
        currDettaglioCampi.Sequenza = prvTracciatiTeste("Sequenza")
        ' A null flow type reaches the dialog as 0.
        currDettaglioCampi.TipoFlusso = IIf(IsDBNull(prvTracciatiTeste("TipoFlusso")), 0, prvTracciatiTeste("TipoFlusso"))
        currDettaglioCampi.FileName = NomeFilePredef.Text
        ' Modal: the lines below run only after the dialog closes.
        currDettaglioCampi.ShowDialog()

        ' The dialog's verdict is stored as T or F and saved at once; the dialog is disposed only
        ' after its property has been read.
        prvTracciatiTeste("Utilizzabile") = IIf(currDettaglioCampi.TracciatoUtilizzabile, "T", "F")
        prvTracciatiTeste.Update()
        currDettaglioCampi.Dispose()
    End Sub

    ''' <summary>
    ''' The file picked here is the sample that the field rows window shows for a fixed-width flow.
    ''' </summary>
    Private Sub NomeFilePredef_ButtonClick(ByVal sender As Object, ByVal e As DorleMex.XtraEditors.Controls.ButtonClickEventArgs) Handles NomeFilePredef.ButtonClick
        ' A cancelled dialog leaves the text as it was.
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then NomeFilePredef.Text = OpenFileDialog1.FileName
        ' Stores the text even after a cancel; with no current row there is no head to store it
        ' under.
        If prvTracciatiTeste.GetCurrentRow IsNot Nothing Then ElencoFileEsempio(prvTracciatiTeste("Codice")) = NomeFilePredef.Text
    End Sub

End Class
End Namespace
