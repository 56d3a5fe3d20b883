' Provides the form where a user reviews and edits the XBRL taxonomy rows of one note: a left grid
' lists the rows grouped by section, and bound editors show the current row's HTML content, table
' link and manual-values flag. The caller must set AppEnv and the public codes before the form
' loads, because Load builds DENotaRigheXBRL from them and every later handler reads the current
' row through that object. Content is stored with every ampersand escaped:
' BeforeExecDataEntryCommand decodes it for editing and BeforeUpdate encodes it again. Toolbar and
' menu handlers clear content, open the prospectus form, fill rows from balance data, write an
' HTML file, insert a balance table, or copy manual values from another note.
#Region "Imports"

Imports System.Data

Imports AppDB.AppDbConnection
Imports AppDB.AppDbTable

Imports AppObject
Imports AppDBBaseClass

Imports DocumentManager
Imports CrystalDecisions.Shared
Imports System.IO
Imports HtmlAgilityPack

Imports DorleMex.Utils

#End Region

Namespace AppBase
Public Class frmNotaXBRLRighe
    Inherits AppWindows.SinglePageForm

#Region "Dichiarazioni"

    ''' <summary>
    ''' Environment that supplies the global and local connections, the current company and period,
    ''' and the MDI container; it must be set before the form is shown.
    ''' </summary>
    Public AppEnv As AppObject.AppEnv
    ''' <summary>
    ''' Note code passed to DENotaRigheXBRL at load and used in the generated HTML file name.
    ''' </summary>
    Public CodNota As Integer
    ''' <summary>
    ''' Entity code used when UsaTabXBRLNotaColl is False; otherwise handlers read CodEntitaColl
    ''' from the NotaBilancio row whose Codice equals CodNotaColl.
    ''' </summary>
    Public CodEntitaColl As Integer
    Public CodTassonomia As Integer
    Public CodTraduzione As Integer

    ''' <summary>
    ''' When zero, Load checks MenuItem11, so filling values uses the current note as its own source
    ''' instead of this one.
    ''' </summary>
    Public CodNotaColl As Integer 'Codice della nota nel bilancio di esercizio
    Public CodStrutturaBil As Integer  'CodStruttura del bilancio da usare
    ''' <summary>
    ''' Selects where the entity code comes from; the same NotaBilancio lookup is repeated in the
    ''' Prospetto, Valorizza, HTML and table-picker handlers.
    ''' </summary>
    Public UsaTabXBRLNotaColl As Boolean
    Public DivisaTabRif As Analizzatore.TipiImporto
    Public TitoloNota As String

    ''' <summary>
    ''' ValueDescriptionItem pairs (Ordine, Descrizione) from XBRLTassonomieSezioni; the lookup
    ''' editor on the Ordine grouping column uses them to show a section name instead of its number.
    ''' </summary>
    Protected ElencoSezioni As New ArrayList

    Protected Nota As AppDBBaseClass.Nota
    ''' <summary>
    ''' Data source of the form; its current row is the row selected in the grid, and all handlers
    ''' read and write fields through Item.
    ''' </summary>
    Private DENotaRigheXBRL As DENotaRigheXBRL
    Private SezioniXBRL As XBRLTassonomieSezioni

    Private Stili As AppDBBaseClass.Stili

    ''' <summary>
    ''' Class-level variable that Load reuses as the loop variable over the style rows.
    ''' </summary>
    Private wrow As DataRow

    Protected btnValorizza As ToolBarButton
    Protected btnProspetto As ToolBarButton
    Protected btnElimina As ToolBarButton
    Protected btnStampa As ToolBarButton

    ''' <summary>
    ''' Declared WithEvents so SelNota_SelectedRow receives the note picked in the dialog.
    ''' </summary>
    Private WithEvents SelNota As SelezionaNota
    ''' <summary>
    ''' Declared WithEvents so currZoom_SelectedTab receives the balance table picked in the dialog.
    ''' </summary>
    Private WithEvents currZoom As SelezionaTabella

#End Region

#Region "Routine"

    ''' <summary>
    ''' Builds the toolbar, loads the rows, binds the editors and sets up the grouped grid. The
    ''' order matters: DENotaRigheXBRL must be created and filled before it becomes DataSource,
    ''' because the column hiding and BindComponent calls work on its columns.
    ''' </summary>
    Private Sub frmNotaXBRLRighe_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Stops here in the designer, where AppEnv is Nothing and the data calls would fail.
        If Me.DesignMode Then Return

        'Disabilitazione bottoni non usati
        Me.CmdToolBar.Buttons(0).Visible = False
        ' The inherited toolbar buttons at index 0 and 2 are hidden; the new buttons are appended
        ' after them and matched by reference in CustomButtonClick.
        Me.CmdToolBar.Buttons(2).Visible = False

        Me.btnElimina = Me.AddToolBarButton(System.Windows.Forms.ToolBarButtonStyle.PushButton, "Elimina", ImageList1.Images(2))
        Me.AddToolBarButton(System.Windows.Forms.ToolBarButtonStyle.Separator, "", Nothing)

        Me.btnProspetto = Me.AddToolBarButton(System.Windows.Forms.ToolBarButtonStyle.PushButton, "Prospetto", ImageList1.Images(5))

        Me.btnValorizza = Me.AddToolBarButton(System.Windows.Forms.ToolBarButtonStyle.DropDownButton, "Valorizza", ImageList1.Images(6))
        Me.btnValorizza.DropDownMenu = Me.ContextMenu3

        Me.btnStampa = Me.AddToolBarButton(System.Windows.Forms.ToolBarButtonStyle.DropDownButton, "HTML", ImageList1.Images(7))
        Me.btnStampa.DropDownMenu = Me.ContextMenu2
        ' The source-note option starts checked only when no source note was passed (CodNotaColl =
        ' 0).
        Me.MenuItem11.Checked = (CodNotaColl = 0)

        Me.Connection = Me.AppEnv.EnvConnGlobal.Conn
        ' Uses the global and local connections together, with the table name and the three codes
        ' that select the note, taxonomy and translation rows.
        Me.DENotaRigheXBRL = New DENotaRigheXBRL(Me.AppEnv.EnvConnGlobal.Conn, Me.AppEnv.EnvConnLocal.Conn, "TassonomieRigheNI", Me.CodNota, Me.CodTassonomia, Me.CodTraduzione)
        Me.DENotaRigheXBRL.GetTable()

        'Impostazione Dimensioni Lista Sinistra
        Me.ListGrid.Width = 380

        'Impostazione sorgente Dati
        Me.DataSource = Me.DENotaRigheXBRL

        'Nascondo alcune colonne
        Me.HideListGridColumnList("NotaID,CodTassonomia,ID,TassonomiaID,Colonna,TipoTassonomia,Contenuto,LinkTabella,TipoProspetto")

        'Associazione Campi Maschera->DEMaster

        Me.BindComponent(Me.txtTassonomiaID, "Text", "TassonomiaID", True)
        ' The remaining bound fields are hidden in the grid (see HideListGridColumnList), so they
        ' are edited only through these controls.
        Me.BindComponent(Me.txtDescrizione, "Text", "Descrizione", True)
        Me.BindComponent(Me.txtTipo, "Text", "TipoTassonomia", True)
        ' Contenuto is bound to the memo editor; the encode and decode handlers below convert it
        ' between stored and edited form.
        Me.BindComponent(Me.meContenuto, "EditValue", "Contenuto")
        Me.BindComponent(Me.txtLinkTab, "Text", "LinkTabella", True)
        Me.BindComponent(Me.chkValoriManuali, "EditValue", "UsaValoriManuali")

        'Impostazioni della griglia
        Me.ListGrid.ColumnCaption("TipoTassonomia") = "Tipo"
        Me.ListGrid.ColumnCaption("UsaValoriManuali") = "Valori Manuali"

        ' Comma-separated widths for the grid columns left visible after the hide list.
        Me.ListGrid.ColumnWidthList = "10,290,40,40"
        Me.ListGrid.RepositoryItemCheckEdit1.Properties.ReadOnly = True
        ' The flag columns hold "T"/"F" strings instead of booleans, so the shared check editor
        ' maps those values; a null shows as unchecked.
        Me.ListGrid.RepositoryItemCheckEdit1.Properties.ValueChecked = "T"
        Me.ListGrid.RepositoryItemCheckEdit1.Properties.ValueUnchecked = "F"
        Me.ListGrid.RepositoryItemCheckEdit1.Properties.AllowGrayed = False
        Me.ListGrid.RepositoryItemCheckEdit1.Properties.CheckStyle = DorleMex.XtraEditors.Controls.CheckStyles.Standard
        Me.ListGrid.RepositoryItemCheckEdit1.Properties.NullStyle = DorleMex.XtraEditors.Controls.StyleIndeterminate.Unchecked

        ' Both flag columns share one read-only check editor, so they are shown in the list but
        ' not edited in it.
        Me.ListGrid.GridView2.Columns("UsaValoriManuali").ColumnEdit = Me.ListGrid.RepositoryItemCheckEdit1
        Me.ListGrid.GridView2.Columns("Valorizzato").ColumnEdit = Me.ListGrid.RepositoryItemCheckEdit1

        'Carico gli stili di colonne
        Me.Stili = New AppDBBaseClass.Stili(Me.AppEnv.EnvConnGlobal.Conn, "Stili")
        ' Loads only style rows with a negative Codice; these are the styles the grid loads and
        ' that the format conditions below refer to.
        Me.Stili.WhereString = "Codice < 0"
        Me.Stili.GetTable()
        Me.ListGrid.LoadStyles(Me.Stili)

        Dim gv2 As DevExpress.XtraGrid.Views.Grid.GridView
        gv2 = CType(Me.ListGrid.MainView, DevExpress.XtraGrid.Views.Grid.GridView)

        'Carico le sezioni XBRL
        Me.SezioniXBRL = New XBRLTassonomieSezioni(Me.AppEnv.EnvConnGlobal.Conn, "XBRLTassonomieSezioni")
        Me.SezioniXBRL.GetTable()

        ' Iterates the section table with the NoMoreRows/GetNextRow cursor pattern; an empty table
        ' leaves ElencoSezioni empty and the Ordine column shows its raw value.
        While Not Me.SezioniXBRL.NoMoreRows
            Me.ElencoSezioni.Add(New ValueDescriptionItem(CInt(Me.SezioniXBRL.Item("Ordine")), CStr(Me.SezioniXBRL.Item("Descrizione"))))
            Me.SezioniXBRL.GetNextRow()
        End While

        'Seleziona la descrizione
        Dim rep As New DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit
        rep.Properties.LookUpData.DataSource = Me.ElencoSezioni
        rep.Properties.PopulateColumns()
        rep.Properties.LookUpData.DisplayField = "Description"
        rep.Properties.LookUpData.KeyField = "StoreValue"
        ' Hides the key column in the dropdown, so only the description is listed while Ordine
        ' still stores the numeric value.
        rep.Properties.LookUpData.ListFields("StoreValue").Visible = False

        ' Field names that differ only in case still match columns such as "Ordine".
        gv2.BehaviorOptions = gv2.BehaviorOptions Or DevExpress.XtraGrid.Views.Grid.BehaviorOptionsFlags.FieldsCaseInsensitive
        gv2.Columns("Ordine").Caption = "Sezione"
        ' Grouping by Ordine splits the list into sections; ExpandAllGroups opens them, and the
        ' Valorizza handler calls it again after reloading.
        gv2.Columns("Ordine").GroupIndex = 1
        gv2.Columns("Ordine").ColumnEdit = rep
        gv2.ExpandAllGroups()


        ' For each style named Capitolo, Prospetto or Testo, adds a grid format condition
        ' comparing column index 6 with a row type value. The Testo style is added twice, once for
        ' "Introduzione" and once for "Commento". Style rows with other names add no condition.
        For Each wrow In Me.Stili.GetDataTable.Rows

            If wrow("Nome").ToString = "Capitolo" Then
                Dim vcond As New DevExpress.XtraGrid.StyleFormatCondition(DevExpress.XtraGrid.FormatConditionEnum.Equal, Nothing, wrow("Codice").ToString, "Capitolo", Nothing, CType(Me.ListGrid.MainView, DevExpress.XtraGrid.Views.Grid.GridView).Columns(6), True)
                Me.ListGrid.GridView2.FormatConditions.Add(vcond)
            End If
            If wrow("Nome").ToString = "Prospetto" Then
                Dim vcond As New DevExpress.XtraGrid.StyleFormatCondition(DevExpress.XtraGrid.FormatConditionEnum.Equal, Nothing, wrow("Codice").ToString, "Prospetto", Nothing, CType(Me.ListGrid.MainView, DevExpress.XtraGrid.Views.Grid.GridView).Columns(6), True)
                Me.ListGrid.GridView2.FormatConditions.Add(vcond)
            End If
            If wrow("Nome").ToString = "Testo" Then
                Dim vcond As New DevExpress.XtraGrid.StyleFormatCondition(DevExpress.XtraGrid.FormatConditionEnum.Equal, Nothing, wrow("Codice").ToString, "Introduzione", Nothing, CType(Me.ListGrid.MainView, DevExpress.XtraGrid.Views.Grid.GridView).Columns(6), True)
                Me.ListGrid.GridView2.FormatConditions.Add(vcond)
            End If
            If wrow("Nome").ToString = "Testo" Then
                Dim vcond As New DevExpress.XtraGrid.StyleFormatCondition(DevExpress.XtraGrid.FormatConditionEnum.Equal, Nothing, wrow("Codice").ToString, "Commento", Nothing, CType(Me.ListGrid.MainView, DevExpress.XtraGrid.Views.Grid.GridView).Columns(6), True)
                Me.ListGrid.GridView2.FormatConditions.Add(vcond)
            End If
        Next


    End Sub

    ''' <summary>
    ''' Runs before the current row is saved: Contenuto is escaped and then checked with the HTML
    ''' parser. A parse error only shows a warning; Cancel is never set, so the save still goes
    ''' ahead.
    ''' </summary>
    Private Sub frmNotaXBRLRighe_BeforeUpdate(ByRef Cancel As Boolean) Handles Me.BeforeUpdate
        ' Every & is escaped before saving, including one that starts an entity: "A & B" is stored
        ' as "A &amp; B" and "&nbsp;" as "&amp;nbsp;". Opening the row for update reverses this,
        ' so the two steps must stay symmetrical.
        Me.DENotaRigheXBRL.Item("Contenuto") = encodeHTML(Me.DENotaRigheXBRL.Item("Contenuto") & "")

        Dim msg As String = validateHTML(Me.DENotaRigheXBRL.Item("Contenuto") & "")
        If msg <> "" Then
            MessageBox.Show("Attenzione testo HTML con errori." + vbCrLf + msg, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    ''' <summary>
    ''' Runs before a data-entry command starts; only the modify command needs the stored text
    ''' converted back for editing.
    ''' </summary>
    Private Sub frmNotaXBRL_BeforeExecDataEntryCommand() Handles Me.BeforeExecDataEntryCommand

        If Me.OperationSelected = AppWindows.SinglePageForm.Operation.MODIFY_RECORD Then
            Me.CheckEdit1.CheckState = CheckState.Unchecked
            ' Turns the stored &amp; back into & so the editor shows the text as typed. The
            ' preview is unchecked first, which hides Panel2 and blanks the browser during
            ' editing.
            Me.DENotaRigheXBRL.Item("Contenuto") = decodeHTML(Me.DENotaRigheXBRL.Item("Contenuto") & "")
        End If
    End Sub

    ''' <summary>
    ''' Splits the text at tables with recursion: text before each "&lt;table" goes through decode
    ''' then encode, so bare &amp; and existing &amp;amp; both end up as &amp;amp;, while the table
    ''' up to and including "&lt;/table&gt;" is copied as is. Example: "a &amp;
    ''' b&lt;table&gt;x&amp;y&lt;/table&gt;c" gives "a &amp;amp;
    ''' b&lt;table&gt;x&amp;y&lt;/table&gt;" followed by the result for "c", which is "c". If the
    ''' text holds no "&lt;table" past index 0, all of it is normalized in the else branch.
    ''' </summary>
    Private Function replaceHTML(ByVal msg As String) As String
        Dim endtable As Integer = 0
        Dim starttable As Integer = 0
        Dim ret As String = ""

        starttable = msg.IndexOf("<table")
        If starttable > 0 Then
            ret = msg.Substring(0, starttable)
            ret = decodeHTML(ret)
            ret = encodeHTML(ret)
            endtable = msg.IndexOf("</table>", starttable)
            ret += msg.Substring(starttable, (endtable - starttable) + Len("</table>"))
            Return ret + replaceHTML(msg.Substring(endtable + Len("</table>")))
        Else
            msg = decodeHTML(msg)
            msg = encodeHTML(msg)
            Return msg
        End If

    End Function

    ''' <summary>
    ''' Parses the text with HtmlAgilityPack and returns each ParseErrors reason on its own line. An
    ''' empty string means no errors, which BeforeUpdate uses as its test.
    ''' </summary>
    Private Function validateHTML(ByVal msg As String) As String
        Dim doc As New HtmlDocument()
        doc.LoadHtml(msg)
        Dim errList As List(Of HtmlParseError) = CType(doc.ParseErrors, List(Of HtmlParseError))
        Dim str As String = ""
        For i As Integer = 0 To errList.Count - 1
            str += errList(i).Reason + vbCrLf
        Next
        Return str
    End Function

    ''' <summary>
    ''' Replaces only the escaped ampersand "&amp;amp;"; other entities such as "&amp;lt;" are left
    ''' as they are. decodeHTML(encodeHTML(x)) always gives back x, because encoding turns every
    ''' &amp; into "&amp;amp;".
    ''' </summary>
    Private Function decodeHTML(ByVal msg As String) As String
        msg = msg.Replace("&amp;", "&")
        Return msg
    End Function

    ''' <summary>
    ''' Escapes every ampersand with no check for an existing entity, so running it twice doubles
    ''' the escape: "&amp;" becomes "&amp;amp;" and then "&amp;amp;amp;".
    ''' </summary>
    Private Function encodeHTML(ByVal msg As String) As String
        msg = msg.Replace("&", "&amp;")
        Return msg
    End Function


    ''' <summary>
    ''' Sets the form to match the type of the new current row. Example: a "Prospetto" row enables
    ''' the Prospetto button and shows the table link and the manual-values check, but hides the
    ''' text editor and disables Elimina. An "Introduzione" or "Commento" row shows the editor,
    ''' preview check and Elimina instead. Any other type hides all of these.
    ''' </summary>
    Private Sub frmNotaXBRLRighe_RowChanged(ByRef sender As Object, ByVal rowtype As AppWindows.SinglePageForm.RowType) Handles Me.RowChanged

        Me.btnElimina.Enabled = (DENotaRigheXBRL.Item("TipoTassonomia") = "Introduzione" Or DENotaRigheXBRL.Item("TipoTassonomia") = "Commento")
        Me.btnProspetto.Enabled = (Me.DENotaRigheXBRL.Item("TipoTassonomia") = "Prospetto")
        Me.txtLinkTab.Visible = (Me.DENotaRigheXBRL.Item("TipoTassonomia") = "Prospetto")
        Me.lblLinkTab.Visible = (Me.DENotaRigheXBRL.Item("TipoTassonomia") = "Prospetto")
        Me.chkValoriManuali.Visible = (Me.DENotaRigheXBRL.Item("TipoTassonomia") = "Introduzione" Or DENotaRigheXBRL.Item("TipoTassonomia") = "Commento" Or Me.DENotaRigheXBRL.Item("TipoTassonomia") = "Prospetto")

        Me.meContenuto.Visible = (Me.DENotaRigheXBRL.Item("TipoTassonomia") = "Introduzione" Or DENotaRigheXBRL.Item("TipoTassonomia") = "Commento")
        Me.lblTesto.Visible = (Me.DENotaRigheXBRL.Item("TipoTassonomia") = "Introduzione" Or DENotaRigheXBRL.Item("TipoTassonomia") = "Commento")
        ' Clears the editor's modified state, so the Annulla menu item starts disabled for the new
        ' row.
        Me.meContenuto.Reset()

        ' The HTML preview is always closed on a row change; the user must tick CheckEdit1 again
        ' to render the new row.
        Me.Panel2.Visible = False
        Me.CheckEdit1.CheckState = CheckState.Unchecked
        Me.CheckEdit1.Visible = (Me.DENotaRigheXBRL.Item("TipoTassonomia") = "Introduzione" Or DENotaRigheXBRL.Item("TipoTassonomia") = "Commento")

    End Sub

    ''' <summary>
    ''' Dispatches the buttons added in Load, matched by reference; other buttons do nothing here.
    ''' </summary>
    Private Sub frmNotaXBRLRighe_CustomButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles MyBase.CustomButtonClick

        If e.Button.Equals(btnProspetto) Then
            'Prospetto
            Dim frm As New frmNotaXBRLProspetto

            ' Opens the prospectus editor for the current row. The entity code defaults to
            ' CodEntitaColl and is replaced by the NotaBilancio value when UsaTabXBRLNotaColl is
            ' set.
            frm.AppEnv = AppEnv
            'Apro il prospetto
            Dim cod As Integer = CodEntitaColl
            If UsaTabXBRLNotaColl Then
                Dim tab As New AppDBBaseClass.Nota(AppEnv.EnvConnLocal.Conn, "NotaBilancio")
                tab.WhereString = "Codice = " & CodNotaColl.ToString
                tab.GetTable()
                cod = tab.Item("CodEntitaColl")
            End If

            frm.CodNota = DENotaRigheXBRL.Item("NotaID")
            frm.CodTassonomia = CodTassonomia
            ' The prospectus form is always opened with translation code 1, not with this form's
            ' CodTraduzione.
            frm.CodTraduzione = 1

            frm.ProspettoId = DENotaRigheXBRL.Item("ID")
            frm.CodProspetto = DENotaRigheXBRL.Item("TassonomiaID")
            frm.LinkTabella = DENotaRigheXBRL.Item("LinkTabella")
            frm.TipoProspetto = DENotaRigheXBRL.Item("TipoProspetto")
            frm.DescProspetto = DENotaRigheXBRL.Item("Descrizione")

            frm.CodStrutturaBil = CodStrutturaBil
            frm.CodBilColl = cod
            frm.MdiParent = AppEnv.ApplContainer
            frm.Show()
        ElseIf e.Button.Equals(Me.btnElimina) Then

            ' CancellaContenuto deletes the row's content in the local database; the in-memory row
            ' and the editor are cleared only if it returns True, so on failure the form still
            ' shows the old text.
            If MessageBox.Show("Cancellare il contenuto della tassominia selezionata?", "Avviso", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                If AppDBBaseClass.XBRLNotaRighe.CancellaContenuto(AppEnv.EnvConnLocal.Conn, DENotaRigheXBRL.Item("NotaID"), CodTassonomia, DENotaRigheXBRL.Item("ID"), DENotaRigheXBRL.Item("TassonomiaID")) Then
                    DENotaRigheXBRL.Item("Contenuto") = DBNull.Value
                    DENotaRigheXBRL.Item("UsaValoriManuali") = DBNull.Value
                    meContenuto.Text = ""
                End If
            End If
        ElseIf e.Button.Equals(btnValorizza) Then

            ' Fills the rows in two passes: ValorizzaProspetto fills the prospectus rows from the
            ' entity's balance data, then ValorizzaNota fills the note text. Rows flagged for
            ' manual values are kept, as the confirmation message says.
            If MessageBox.Show("Attenzione, la procedura cancella/sovrascrive tutti i contenuti che non sono marcati con il flag 'Usa valori manuali'. Continuare?", "Avviso", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                Exit Sub
            End If
            Cursor.Current = Cursors.WaitCursor
            If UsaTabXBRLNotaColl Then
                Dim tab As New AppDBBaseClass.Nota(AppEnv.EnvConnLocal.Conn, "NotaBilancio")
                tab.WhereString = "Codice = " & CodNotaColl.ToString
                tab.GetTable()
                DENotaRigheXBRL.ValorizzaProspetto(AppEnv, DENotaRigheXBRL.Item("NotaID"), CodTassonomia, tab.Item("CodEntitaColl"), DivisaTabRif, CodStrutturaBil)
            Else
                DENotaRigheXBRL.ValorizzaProspetto(AppEnv, DENotaRigheXBRL.Item("NotaID"), CodTassonomia, CodEntitaColl, DivisaTabRif, CodStrutturaBil)
            End If

            ' With MenuItem11 checked the current note is both source and target of ValorizzaNota;
            ' otherwise text is taken from the note CodNotaColl.
            If Me.MenuItem11.Checked Then
                DENotaRigheXBRL.ValorizzaNota(AppEnv, DENotaRigheXBRL.Item("NotaID"), DENotaRigheXBRL.Item("NotaID"), CodTassonomia)
            Else
                DENotaRigheXBRL.ValorizzaNota(AppEnv, CodNotaColl, DENotaRigheXBRL.Item("NotaID"), CodTassonomia)
            End If

            ' Reloads the rows so the grid shows the filled values; the groups are then expanded
            ' again as in Load.
            Me.DENotaRigheXBRL.GetTable()
            Cursor.Current = Cursors.Default

            MsgBox("Valorizzazione delle tassonomie completata.", MsgBoxStyle.Information, "Informazione")

            Dim gv2 As DevExpress.XtraGrid.Views.Grid.GridView
            gv2 = CType(Me.ListGrid.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
            gv2.ExpandAllGroups()
        ElseIf e.Button.Equals(btnStampa) Then

            ' Writes the note as an HTML file under AppEnv.Path\Documenti\<company
            ' code>\<Esercizio> <Mese>, with the month padded to two digits (3 becomes "03"). The
            ' file name is the title followed by the note code in brackets, for example "Title
            ' (12)".
            Cursor.Current = Cursors.WaitCursor
            'Stampa tassonomie
            Dim tabAziende As New AppDBBaseClass.Aziende(Me.AppEnv.EnvConnGlobal.Conn, "Aziende")
            tabAziende.FieldsNameList = "Codice,CodAzienda,RagioneSociale"
            tabAziende.WhereString = "Codice = " & AppEnv.EnvAziende.AziendaCorrente.ToString()
            tabAziende.GetTable()
            Dim path As String = Me.AppEnv.Path + "\Documenti" + "\" + tabAziende.Item("CodAzienda") + "\" _
                    + Me.AppEnv.EnvPeriodi.Esercizio.ToString() + " " + Me.AppEnv.EnvPeriodi.Mese.ToString().PadLeft(2, "0"c)
            Dim fileName As String = Me.TitoloNota & " (" & Me.CodNota.ToString() & ")"
            Dim codentita As Integer = CodEntitaColl
            If UsaTabXBRLNotaColl Then
                Dim tab As New AppDBBaseClass.Nota(AppEnv.EnvConnLocal.Conn, "NotaBilancio")
                tab.WhereString = "Codice = " & CodNotaColl.ToString
                tab.GetTable()
                codentita = tab.Item("CodEntitaColl")
            End If
            ' MenuItem10 is passed to StampaNotaHTML as the "T"/"F" flag pc.
            Dim pc As String = "F"
            If Me.MenuItem10.Checked Then
                pc = "T"
            End If
            DENotaRigheXBRL.StampaNotaHTML(AppEnv, DENotaRigheXBRL.Item("NotaID"), CodTassonomia, CodStrutturaBil, codentita, False, path, fileName, pc)
            Cursor.Current = Cursors.Default
            ' The message adds ".html" to the name passed to StampaNotaHTML.
            MsgBox("Il documento " + path + System.IO.Path.DirectorySeparatorChar + fileName + ".html è stato generato.")
        End If

    End Sub

    ''' <summary>
    ''' Shows the preview panel only while checked and renders the row's Contenuto as stored, with
    ''' ampersands escaped, so the browser shows entities as characters. Unchecking blanks the
    ''' browser.
    ''' </summary>
    Private Sub CheckEdit1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckEdit1.ValueChanged
        Me.Panel2.Visible = (Me.CheckEdit1.CheckState = CheckState.Checked)

        If Me.CheckEdit1.CheckState = CheckState.Checked Then
            Me.webContenuto.DocumentText = Me.DENotaRigheXBRL.Item("Contenuto") & ""
        Else
            Me.webContenuto.DocumentText = ""
        End If
    End Sub

    ''' <summary>
    ''' Sets the editor menu before it opens: editing items depend on the editor not being
    ''' read-only, while Copia needs only a selection. The indexes skip positions 1 and 5–7, which
    ''' this code does not set.
    ''' </summary>
    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup
        ' Annulla
        Me.ContextMenu1.MenuItems(0).Enabled = (Not Me.meContenuto.Properties.ReadOnly) And Me.meContenuto.IsModified
        ' Taglia
        Me.ContextMenu1.MenuItems(2).Enabled = (Not Me.meContenuto.Properties.ReadOnly) And Me.meContenuto.SelectionLength > 0
        ' Copia
        Me.ContextMenu1.MenuItems(3).Enabled = Me.meContenuto.SelectionLength > 0
        ' Incolla
        Me.ContextMenu1.MenuItems(4).Enabled = (Not Me.meContenuto.Properties.ReadOnly) And My.Computer.Clipboard.ContainsText
        ' Seleziona tutto
        Me.ContextMenu1.MenuItems(8).Enabled = (Not Me.meContenuto.Properties.ReadOnly)
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        Me.meContenuto.Undo()
    End Sub
    Private Sub MenuItem2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        Me.meContenuto.Cut()
    End Sub
    Private Sub MenuItem3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        Me.meContenuto.Copy()
    End Sub
    Private Sub MenuItem4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        Me.meContenuto.Paste()
    End Sub
    Private Sub MenuItem8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem8.Click
        Me.meContenuto.SelectAll()
    End Sub
    ''' <summary>
    ''' Opens the balance-table picker filtered on balance-type tables of the entity; the entity
    ''' code is resolved the same way as for the Prospetto button. The grid grows by the height of
    ''' the hidden checkboxes to fill their space.
    ''' </summary>
    Private Sub MenuItem6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        Dim cod As Integer = CodEntitaColl

        Me.currZoom = New SelezionaTabella
        Me.currZoom.ZoomName = "TabelleNota"
        Me.currZoom.Text = " Seleziona Tabella"

        Me.currZoom.CheckBox1.Visible = False
        Me.currZoom.CheckBox2.Visible = False
        Me.currZoom.CheckBox3.Visible = False

        Me.currZoom.ZoomGrid.Height += Me.currZoom.CheckBox1.Height

        If UsaTabXBRLNotaColl Then
            Dim tab As New AppDBBaseClass.Nota(AppEnv.EnvConnLocal.Conn, "NotaBilancio")
            tab.WhereString = "Codice = " & CodNotaColl.ToString
            tab.GetTable()
            cod = tab.Item("CodEntitaColl")
        End If

        Me.currZoom.Connection = Me.AppEnv.EnvConnLocal.Conn
        Me.currZoom.WhereString = "Tipo = " & AppDBBaseClass.TabelleTeste.TipoTabella.BILANCIO & " AND CodEntitaColl = " & cod
        Me.currZoom.FieldsNameList = "TabelleTesta.Codice, TabelleTesta.CodInterno, TabelleTesta.Descrizione"
        Me.currZoom.ViewDef = "TabelleTesta"
        Me.currZoom.VisibleColumnList = "CodInterno,Descrizione"
        ' The captions list is separated by semicolons, while the width list uses commas.
        Me.currZoom.ZoomGrid.ColumnCaptionList = "CodInterno;Codice"
        Me.currZoom.ZoomGrid.ColumnWidthList = "70,200"
        Me.currZoom.ShowDialog()
    End Sub

    ''' <summary>
    ''' Renders the picked balance table as HTML and inserts it at the editor's caret. The array is
    ''' sized from NumRighe and NumColonne (3 rows and 4 columns give upper bounds 2 and 3), and
    ''' Tipo is set to the note-structure type in memory before the conversion.
    ''' </summary>
    Private Sub currZoom_SelectedTab(ByVal RowSelected As System.Data.DataRow, ByVal OrientamentoStampa As Boolean, ByVal AutoFitWindow As Boolean, ByVal html As Boolean) Handles currZoom.SelectedTab
        Dim Tabella(,) As String
        Dim codtabella As Integer = -1
        Dim table As TabelleTeste

        codtabella = RowSelected("Codice")
        Dim doc As New DocumentMgr
        doc.NewDocument()
        table = New TabelleTeste(AppEnv.EnvConnLocal.Conn, "TesteTab")
        table.WhereString = "Codice = " & codtabella
        table.GetTable()
        ReDim Tabella(table.Item("NumRighe") - 1, table.Item("NumColonne") - 1)
        table.Item("Tipo") = AppDBBaseClass.TabelleTeste.TipoTabella.STRUTTURA_NOTA
        ToWord.TabellaToDocMgr(AppEnv, Me.AppEnv.EnvConnLocal.Conn, table, Nothing, doc, "F"c, "", Tabella)

        Dim options As String = "border=""1"" cellspacing=""0"" cellpadding=""4"""
        ' Converts the first table of the generated document, with a 1-pixel border, no cell
        ' spacing and 4-pixel padding.
        Dim testo As String = doc.Table2CleanHTML(0, options, False, True)

        ' The insertion goes through the clipboard, which is cleared before and after, so anything
        ' the user had copied is lost.
        My.Computer.Clipboard.Clear()
        My.Computer.Clipboard.SetText(testo)
        Me.meContenuto.Paste()
        My.Computer.Clipboard.Clear()

    End Sub

    ''' <summary>
    ''' Toggles the pc flag passed to StampaNotaHTML.
    ''' </summary>
    Private Sub MenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem10.Click
        MenuItem10.Checked = Not MenuItem10.Checked
    End Sub

    ''' <summary>
    ''' Toggles whether Valorizza uses the current note or CodNotaColl as source.
    ''' </summary>
    Private Sub MenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem11.Click
        MenuItem11.Checked = Not MenuItem11.Checked
    End Sub

    ''' <summary>
    ''' Opens the note picker for any structure, filtered to XBRL notes of this entity; the choice
    ''' arrives in SelNota_SelectedRow.
    ''' </summary>
    Private Sub MenuItem12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem12.Click

        Me.SelNota = New SelezionaNota
        Me.SelNota.AppEnv = Me.AppEnv
        Me.SelNota.CodEntitaColl = Me.CodEntitaColl
        Me.SelNota.CodiceStruttura = -1
        Me.SelNota.ApplicaFiltroStrutture = False
        Me.SelNota.FiltroNotaXBRL = True
        Me.SelNota.ShowDialog()

    End Sub

    ''' <summary>
    ''' Replaces this note's manual values with those of the picked note, after confirmation. A note
    ''' of another company is read through a new environment connection named "Merger" plus the
    ''' company code padded to three digits, for example 7 gives "Merger007".
    ''' </summary>
    Protected Sub SelNota_SelectedRow(ByRef Row As System.Data.DataRow) Handles SelNota.SelectedRow
        If MessageBox.Show("Attenzione, la procedura elimina tutti i contenuti che sono marcati con il flag 'Usa valori manuali' e poi copia quelli selezionati. Continuare?", "Avviso", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
            Exit Sub
        End If
        Dim connorig As AppDb.AppDbConnection
        If Row("CodAzienda") = AppEnv.EnvAziende.AziendaCorrente Then
            connorig = AppEnv.EnvConnLocal.Conn
        Else
            Dim conet As New EnvConn(AppEnv.CodiceApplicazione)
            conet.EnvConnOpen("Merger" & Row("CodAzienda").ToString().PadLeft(3, "0"c))
            connorig = conet.Conn
        End If
        Dim beOrigine As New AppDBBaseClass.BilanciTeste(connorig, "BilanciTeste")
        beOrigine.WhereString = "Codice = " & Row("CodEntitaColl").ToString
        beOrigine.GetTable()
        ' The source balance's structure gives its XBRL taxonomy code, so CopiaValoriManuali can
        ' map rows from the source taxonomy to this form's CodTassonomia.
        Dim codStrutturaXbrlOrig As Integer = AppDBBaseClass.StruttureTeste.GetCodTassonomiaNI(AppEnv.EnvConnGlobal.Conn, beOrigine.Item("CodStruttura"))
        Me.DENotaRigheXBRL.CopiaValoriManuali(connorig, AppEnv.EnvConnLocal.Conn, Row("Codice"), Me.DENotaRigheXBRL.Item("NotaID"), codStrutturaXbrlOrig, CodTassonomia)
        ' Reloads the rows so the copied values appear in the grid and editors.
        Me.DENotaRigheXBRL.GetTable()
        MsgBox("Copia delle tassonomie completata.", MsgBoxStyle.Information, "Informazione")
    End Sub

#End Region

End Class
End Namespace
