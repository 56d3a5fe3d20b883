' Provides an editor window for a rich-text note document that is loaded from and saved to an RTF
' file, with edit and format toolbars and commands that insert coloured bracketed markers
' (sections, page and column breaks, tables, formulas, bookmarks, comments, XBRL taxonomy tags).
' The constructor builds the editor and loads the file, while frmNota_Load reads the public fields
' the creator sets afterwards to pick the database connection, fill the chapter lookup and add the
' extra Insert menu items that fit the note type. The Open and Modified properties drive which
' toolbar items are enabled and whether a save is offered. Table, taxonomy and formula choices
' come back through modal selection dialogs whose events write the marker text into rtPad.
Imports System.ComponentModel
Imports DorleMex.XtraBars
Imports AppObject
Imports AppDBBaseClass
Imports AppComponents

Namespace AppBase
Public Class frmNota
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Client coordinates inside rtPad; it holds (0,0) until the first mouse press, so RimuoviTag
    ''' before any click works on the first character position.
    ''' </summary>
    Private Point As Point

    ''' <summary>
    ''' The Find and Replace dialogs are mutually exclusive: opening either one closes whichever of
    ''' the two is already open.
    ''' </summary>
    Private dlgFind As frmFind
    Private dlgReplace As frmReplace
    Dim cp As ColorPopup
    ''' <summary>
    ''' The public fields from here to TestaBilancioColl are read only in frmNota_Load and the
    ''' toolbar handlers, so the creator must set them after New and before the form is shown.
    ''' </summary>
    Public AppEnv As AppObject.AppEnv
    Public NotaID As Integer
    Public TipoNota As AppDBBaseClass.Nota.TipoNota
    Public CodEntitaColl As Integer
    Public TipoBilancio As Integer
    Public TipoBilRif As Integer
    Public DivisaTabRif As Integer
    Public Capitoli As AppDBBaseClass.NotaCapitoli
    ''' <summary>
    ''' Row of the linked balance sheet; several handlers read it by column position (0, 2, 5) as
    ''' well as by name, so the column order of its table matters.
    ''' </summary>
    Public TestaBilancioColl As DataRow

    Public DocumentError As Boolean = False '.n0011 - errore aprendo il testo, non si apre in mdi

    Public CodTassonomiaColl As Integer

    ''' <summary>
    ''' Shared by the plain table and balance-sheet table commands; WithEvents attaches
    ''' currZoom_SelectedTab to whichever instance was assigned last.
    ''' </summary>
    Private WithEvents currZoom As SelezionaTabella
    Private WithEvents currZoomTassonomiaXBRL As SelezionaTassonomiaXBRL
    Private WithEvents frmCapitoliStandard As Capitoli

    Private WithEvents SelTabelleNota As SelezionaTabelleNota


    Public Sub New()
    End Sub
    ''' <summary>
    ''' Backing fields for Modified and Open; the constructor writes _modified directly to skip the
    ''' property's side effects.
    ''' </summary>
    Private _modified As Boolean
    Private _open As Boolean

    Private Const docNameDefault As String = "document1.rtf"

    Private _docName As String

    ''' <summary>
    ''' Cursor saved by RefreshForm(True) and restored by RefreshForm(False).
    ''' </summary>
    Private currentCursor As Cursor
    ''' <summary>
    ''' Set only while the balance-sheet table dialog is showing, so currZoom_SelectedTab writes a
    ''' "Tabella Bilancio" marker instead of a plain "Tabella" one.
    ''' </summary>
    Private Insert_TabBilSoc As Boolean = False
    ''' <summary>
    ''' The order matters: controls must exist before any property touches them, InitOpen runs while
    ''' _open is still False so every edit and format item starts disabled, and OpenDoc then
    ''' switches Open on and loads the file named by DocName.
    ''' </summary>
    Public Sub New(ByVal NameDocumento As String) '.n0011 messo come primo parametro il nome del documento
        InitializeComponent()

        DocName = NameDocumento
        InitOpen()
        AddHandler rtPad.SelectionChanged, AddressOf rtPad_SelectionChanged
        ' Clearing also pushes the empty selection state into the format buttons and status bar
        ' before the real content arrives.
        rtPadClear()
        iSave.Enabled = False
        _modified = False
        cp = New ColorPopup()
        AddHandler cp.EnterColor, New EnterColorHandler(AddressOf OnEnterColor)
        ' The hosting popup container is sized two pixels wider and taller than the control it
        ' holds.
        cp.Location = New Point(0, 0)
        cp.Size = New Size(10, 10)
        popupControlContainer1.Controls.Add(cp)
        popupControlContainer1.Width = cp.Width + 2
        popupControlContainer1.Height = cp.Height + 2

        ' If loading fails, OpenDoc sets DocumentError and returns early, leaving the form open
        ' but Modified untouched.
        OpenDoc()

        ' rtPad_MouseDown has no Handles clause, so this wiring is the only way the click position
        ' reaches the Point field.
        AddHandler rtPad.MouseDown, AddressOf rtPad_MouseDown
    End Sub

#Region "Proprietà"
    ''' <summary>
    ''' Assigns only when the value differs; no other state depends on the change.
    ''' </summary>
    Protected Property DocName() As String
        Get
            Return _docName
        End Get
        Set(ByVal Value As String)
            If Value <> _docName Then
                _docName = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Acts only on a real change: it re-runs InitOpen to enable or disable the toolbars and
    ''' editor, and keeps the selection visible while the control is unfocused only when a document
    ''' is open.
    ''' </summary>
    Protected Property Open() As Boolean
        Get
            Return _open
        End Get
        Set(ByVal Value As Boolean)
            If Not Value = _open Then
                _open = Value
                InitOpen()
                rtPad.HideSelection = Not _open
            End If
        End Set
    End Property

    ''' <summary>
    ''' On a real change the Save button follows the flag and the status panel shows "Modifica"
    ''' while dirty; when cleared, Undo is also disabled so a freshly loaded or saved text offers
    ''' nothing to undo.
    ''' </summary>
    Protected Property Modified() As Boolean
        Get
            Return _modified
        End Get
        Set(ByVal Value As Boolean)
            If Not Value = _modified Then
                _modified = Value
                iSave.Enabled = _modified

                If _modified Then
                    sModifier.Caption = "Modifica"
                Else
                    sModifier.Caption = " "
                    iUndo.Enabled = False
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' RichTextBox.SelectionFont is Nothing when the selection spans more than one font, so the
    ''' control's base font is used instead to keep callers from receiving Nothing.
    ''' </summary>
    Protected ReadOnly Property SelectFont() As Font
        Get
            If Not rtPad.SelectionFont Is Nothing Then
                Return rtPad.SelectionFont
            Else
                Return rtPad.Font
            End If
        End Get
    End Property
#End Region
    ''' <summary>
    ''' Adds menu items at run time that the designer does not create, choosing the set by TipoNota
    ''' and application code, so it must run after those fields are set (it is called at the end of
    ''' frmNota_Load). Each item gets a manual Id, is registered with barManager1 and is linked into
    ''' the Inserisci menu before an existing link index.
    ''' </summary>
    Private Sub AddBarButtonItemCommento()
        InterruzioneDiColonna = New BarButtonItem
        barManager1.Items.AddRange(New DorleMex.XtraBars.BarItem() {Me.InterruzioneDiColonna})
        Me.Inserisci.InsertItem(Me.Inserisci.GetLink(1), Me.InterruzioneDiColonna)
        Me.InterruzioneDiColonna.Caption = "Interruzione di Colonna"
        Me.InterruzioneDiColonna.CategoryIndex = 5
        Me.InterruzioneDiColonna.Hint = "Interruzione di Colonna"
        Me.InterruzioneDiColonna.Id = 63
        Me.InterruzioneDiColonna.Name = "InterruzioneDiColonna"

        Commento = New BarButtonItem
        barManager1.Items.AddRange(New DorleMex.XtraBars.BarItem() {Me.Commento})
        Me.Inserisci.InsertItem(Me.Inserisci.GetLink(3), Me.Commento)
        Me.Commento.Caption = "Commento"
        Me.Commento.CategoryIndex = 5
        Me.Commento.Hint = "Commento"
        Me.Commento.Id = 64
        Me.Commento.Name = "Commento"
        ' Draws a group separator above Commento, splitting the comment markers from the break
        ' items.
        Commento.Links(0).BeginGroup = True

        FineCommento = New DorleMex.XtraBars.BarButtonItem
        barManager1.Items.AddRange(New DorleMex.XtraBars.BarItem() {Me.FineCommento})
        Me.Inserisci.InsertItem(Me.Inserisci.GetLink(4), Me.FineCommento)
        Me.FineCommento.Caption = "Fine Commento"
        Me.FineCommento.CategoryIndex = 5
        Me.FineCommento.Hint = "Fine Commento"
        Me.FineCommento.Id = 65
        Me.FineCommento.Name = "FineCommento"
        barManager1.MaxItemId = 66
        ' Only Locale and XBRL notes get extra items; Layout and Globale notes end with the three
        ' items added above.
        If TipoNota = AppDBBaseClass.Nota.TipoNota.Locale Then
            If AppEnv.CodiceApplicazione = EnvCodApp.APP_BILANCIO Then
                ' Three items are each inserted before link 6 in turn, so each pushes the earlier
                ' ones down: the finished order is TabellaBilSoc, ElencoTabelle, ElencoTabelleBil.
                ElencoTabelleBil = New DorleMex.XtraBars.BarButtonItem
                barManager1.Items.AddRange(New DorleMex.XtraBars.BarItem() {Me.ElencoTabelleBil})
                Me.Inserisci.InsertItem(Me.Inserisci.GetLink(6), Me.ElencoTabelleBil)
                Me.ElencoTabelleBil.Caption = "Elenco Tabelle Bilancio"
                Me.ElencoTabelleBil.CategoryIndex = 5
                Me.ElencoTabelleBil.Hint = "Elenco Tabelle Bilancio"
                Me.ElencoTabelleBil.Id = 66
                Me.ElencoTabelleBil.Name = "ElencoTabelleBilancio"
                'ElencoTabelle
                '
                ElencoTabelle = New DorleMex.XtraBars.BarButtonItem
                barManager1.Items.AddRange(New DorleMex.XtraBars.BarItem() {Me.ElencoTabelle})
                Me.Inserisci.InsertItem(Me.Inserisci.GetLink(6), Me.ElencoTabelle)
                Me.ElencoTabelle.Caption = "Elenco Tabelle"
                Me.ElencoTabelle.CategoryIndex = 5
                Me.ElencoTabelle.Hint = "Elenco Tabelle"
                Me.ElencoTabelle.Id = 67
                Me.ElencoTabelle.Name = "ElencoTabelle"
                Me.ElencoTabelle.Links(0).BeginGroup = True

                TabellaBilSoc = New BarButtonItem
                barManager1.Items.AddRange(New DorleMex.XtraBars.BarItem() {Me.TabellaBilSoc})
                Me.Inserisci.InsertItem(Me.Inserisci.GetLink(6), Me.TabellaBilSoc)
                Me.TabellaBilSoc.Caption = "Tabella Bilancio"
                Me.TabellaBilSoc.CategoryIndex = 5
                Me.TabellaBilSoc.Hint = "Tabella Bilancio"
                Me.TabellaBilSoc.Id = 69
                Me.TabellaBilSoc.Name = "TabellaBilancio"
                '
                'TassonomieXBRL
                '
                Me.TassonomieXBRL = New DorleMex.XtraBars.BarButtonItem
                barManager1.Items.AddRange(New DorleMex.XtraBars.BarItem() {Me.TassonomieXBRL})
                Me.Inserisci.AddItem(Me.TassonomieXBRL)
                Me.TassonomieXBRL.Caption = "Tassonomie XBRL"
                Me.TassonomieXBRL.CategoryIndex = 5
                Me.TassonomieXBRL.Hint = "Tassonomie XBRL"
                Me.TassonomieXBRL.Id = 70
                Me.TassonomieXBRL.Name = "TassonomieXBRL"
                Me.TassonomieXBRL.Links(0).BeginGroup = True
                barManager1.MaxItemId = 70
                Formula.Links(0).BeginGroup = True
                Segnalibro.Links(0).BeginGroup = False
            Else
                ' Outside the balance-sheet application, a local note gets the generic
                ' cross-company table command instead of the balance-sheet table commands.
                TabellaNota = New DorleMex.XtraBars.BarButtonItem
                barManager1.Items.AddRange(New DorleMex.XtraBars.BarItem() {Me.TabellaNota})
                Me.Inserisci.InsertItem(Me.Inserisci.GetLink(6), Me.TabellaNota)
                Me.TabellaNota.Caption = "Tabella Generica"
                Me.TabellaNota.CategoryIndex = 5
                Me.TabellaNota.Hint = "Tabella Nota altro Bilancio"
                Me.TabellaNota.Id = 66
                Me.TabellaNota.Name = "TabellaNota"
                'ElencoTabelle
                '
                ElencoTabelle = New DorleMex.XtraBars.BarButtonItem
                barManager1.Items.AddRange(New DorleMex.XtraBars.BarItem() {Me.ElencoTabelle})
                Me.Inserisci.InsertItem(Me.Inserisci.GetLink(7), Me.ElencoTabelle)
                Me.ElencoTabelle.Caption = "Elenco Tabelle"
                Me.ElencoTabelle.CategoryIndex = 5
                Me.ElencoTabelle.Hint = "Elenco Tabelle"
                Me.ElencoTabelle.Id = 67
                Me.ElencoTabelle.Name = "ElencoTabelle"

                Me.TassonomieXBRL = New DorleMex.XtraBars.BarButtonItem
                barManager1.Items.AddRange(New DorleMex.XtraBars.BarItem() {Me.TassonomieXBRL})
                Me.Inserisci.AddItem(Me.TassonomieXBRL)
                Me.TassonomieXBRL.Caption = "Tassonomie XBRL"
                Me.TassonomieXBRL.CategoryIndex = 5
                Me.TassonomieXBRL.Hint = "Tassonomie XBRL"
                Me.TassonomieXBRL.Id = 68
                Me.TassonomieXBRL.Name = "TassonomieXBRL"
                Me.TassonomieXBRL.Links(0).BeginGroup = True
                barManager1.MaxItemId = 69
                Formula.Links(0).BeginGroup = True
                Segnalibro.Links(0).BeginGroup = False
            End If
        End If
        ' XBRL notes get only the taxonomy command, with Id 66, the first free Id after the three
        ' items added above.
        If TipoNota = AppDBBaseClass.Nota.TipoNota.XBRL Then

            Me.TassonomieXBRL = New DorleMex.XtraBars.BarButtonItem
            barManager1.Items.AddRange(New DorleMex.XtraBars.BarItem() {Me.TassonomieXBRL})
            Me.Inserisci.AddItem(Me.TassonomieXBRL)
            Me.TassonomieXBRL.Caption = "Tassonomie XBRL"
            Me.TassonomieXBRL.CategoryIndex = 5
            Me.TassonomieXBRL.Hint = "Tassonomie XBRL"
            Me.TassonomieXBRL.Id = 66
            Me.TassonomieXBRL.Name = "TassonomieXBRL"
            Me.TassonomieXBRL.Links(0).BeginGroup = True
            barManager1.MaxItemId = 67
            Formula.Links(0).BeginGroup = True
            Segnalibro.Links(0).BeginGroup = False
        End If
    End Sub
#Region "Codice che copre l'interfaccia MDI"
    ''' <summary>
    ''' Runs when a colour is picked from the popup: it applies the colour to the selection and
    ''' paints an 8x8 swatch at (7,7) on the font-colour button's image so the button shows the last
    ''' choice.
    ''' </summary>
    Private Sub OnEnterColor(ByVal clr As Color)
        'elimina il paletta e imposta il colore del font
        popupControlContainer1.HidePopup()

        rtPad.SelectionColor = clr

        'aggiorna l'icona del colore del font
        Dim g As Graphics
        Dim b As Bitmap

        Dim x As Integer = iFontColor.ImageIndex
        b = iFontColor.Images.Images(x)
        g = Graphics.FromImage(b)
        Using br As New SolidBrush(clr)
            g.FillRectangle(br, New Rectangle(7, 7, 8, 8))
        End Using
        g.Dispose()

        ' If the button already shows an image added here (the last one in the list), that image
        ' is removed first, so repeated picks keep at most one extra image; e.g. with 10 images
        ' the first pick adds index 10, and every later pick removes and re-adds index 10.
        If x = iFontColor.Images.Images.Count - 1 Then
            iFontColor.Images.Images.RemoveAt(x)
        End If

        iFontColor.Images.Images.Add(b)
        iFontColor.ImageIndex = iFontColor.Images.Images.Count - 1
    End Sub

    ''' <summary>
    ''' Starts from Regular (value 0) and ORs in a flag for each pressed toggle; the Object variable
    ''' makes the Or work late-bound on the enum. Bold and Underline down, for instance, give 1 Or 4
    ''' = 5.
    ''' </summary>
    Private Function rtPadFontStyle() As FontStyle
        Dim style As Object, f As FontStyle
        f = New FontStyle 'long specification of Regular
        style = f

        If iBold.Down Then style = style Or FontStyle.Bold
        If iItalic.Down Then style = style Or FontStyle.Italic
        If iUnderline.Down Then style = style Or FontStyle.Underline

        Return CType(style, FontStyle)
    End Function


    ''' <summary>
    ''' After any item in the Format category, Undo is offered only while the document has unsaved
    ''' changes.
    ''' </summary>
    Private Sub barManager1_ItemClick(ByVal sender As Object, ByVal e As ItemClickEventArgs) Handles barManager1.ItemClick
        If e.Item.CategoryIndex = barManager1.Categories.IndexOf("Format") Then iUndo.Enabled = Modified
    End Sub

    ''' <summary>
    ''' Enables or hides everything that edits the text according to Open: the third toolbar, the
    ''' Edit and Format menus, every item whose category is "Edit" or "Format", and rtPad itself,
    ''' then rechecks Paste.
    ''' </summary>
    Protected Sub InitOpen()
        barManager1.Bars(2).Visible = Open 'chiude toolbar
        mEdit.Enabled = Open 'itemedit
        mFormat.Enabled = Open 'itemformat

        'comandi di modifica
        Dim idx As Integer = barManager1.Categories.IndexOf("Edit")
        Dim i As BarItem
        For Each i In barManager1.Items
            If i.CategoryIndex = idx Then i.Enabled = Open
        Next

        idx = barManager1.Categories.IndexOf("Format")
        For Each i In barManager1.Items
            If i.CategoryIndex = idx Then i.Enabled = Open
        Next

        rtPad.Enabled = Open
        InitPaste()
    End Sub

    ''' <summary>
    ''' Switches the form to the open state before loading, because InitOpen enables rtPad and the
    ''' toolbars only when Open is True.
    ''' </summary>
    Protected Sub OpenDoc()
        Open = True
        RefreshForm(True)

        Try
            rtPad.LoadFile(DocName)
        Catch
            MsgBox("Errore durante l'apertura del documento.", MsgBoxStyle.Critical)
            '.n0011
            DocumentError = True
            '.n0011
            Exit Sub
        End Try

        ' LoadFile raises TextChanged, which sets Modified; clearing it here afterwards is what
        ' makes a freshly loaded document count as unchanged.
        Modified = False
        RefreshForm(False)
    End Sub

    ''' <summary>
    ''' Mirrors the selection's formatting into the toggle buttons; an alignment outside the three
    ''' cases leaves the alignment buttons as they were.
    ''' </summary>
    Protected Sub InitFormat()
        iBold.Down = SelectFont.Bold
        iItalic.Down = SelectFont.Italic
        iUnderline.Down = SelectFont.Underline
        iProtected.Down = rtPad.SelectionProtected
        iBullets.Down = rtPad.SelectionBullet

        Dim al As HorizontalAlignment = rtPad.SelectionAlignment

        Select Case al
            Case HorizontalAlignment.Left
                iAlignLeft.Down = True
            Case HorizontalAlignment.Center
                iCenter.Down = True
            Case HorizontalAlignment.Right
                iAlignRight.Down = True
        End Select
    End Sub

    Protected Sub InitPaste()
        ' Paste is offered only when the clipboard holds data the control can paste and a document
        ' is open; And evaluates both sides.
        iPaste.Enabled = rtPad.CanPaste(DataFormats.GetFormat(0)) And Open
    End Sub

    ''' <summary>
    ''' Cut, Copy and Clear need a non-empty selection; Undo and Select All follow the control's own
    ''' state.
    ''' </summary>
    Protected Sub InitEdit(ByVal b As Boolean)
        iCut.Enabled = b
        iCopy.Enabled = b
        iClear.Enabled = b
        iUndo.Enabled = rtPad.CanUndo
        iSelectAll.Enabled = rtPad.CanSelect
    End Sub

    ''' <summary>
    ''' Refreshes the format buttons, the edit buttons and the status text on every caret move. The
    ''' line is zero-based and the position is the absolute character index: after typing "abc",
    ''' Enter and one more character, the caret shows Linea 1, Posizione 5.
    ''' </summary>
    Private Sub rtPad_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rtPad.SelectionChanged
        InitFormat()
        InitEdit(rtPad.SelectionLength > 0)
        Dim line As Integer = rtPad.GetLineFromCharIndex(rtPad.SelectionStart)
        Dim pos As Integer = rtPad.SelectionStart

        sPosition.Caption = "Linea: " + line.ToString() + "  Posizione: " + pos.ToString()
    End Sub

    Private Sub rtPad_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rtPad.TextChanged
        ' Any text change, including the one caused by LoadFile, marks the document dirty.
        Modified = True
    End Sub

    ''' <summary>
    ''' Empties the editor and its undo history, then calls the selection handler directly (it
    ''' ignores its arguments) so the buttons and status bar match the empty text.
    ''' </summary>
    Protected Sub rtPadClear()
        RefreshForm(True)
        rtPad.SelectionBullet = False
        rtPad.SelectionProtected = False
        rtPad.Clear()
        rtPad.ClearUndo()
        iUndo.Enabled = False
        rtPad.Focus()
        rtPad_SelectionChanged(Nothing, Nothing)
        RefreshForm(False)
    End Sub

    ''' <summary>
    ''' Must be called in pairs, True then False: True saves the current cursor and shows the wait
    ''' cursor, False restores the saved one. Two True calls in a row would save the wait cursor
    ''' itself.
    ''' </summary>
    Protected Sub RefreshForm(ByVal b As Boolean)
        If b Then
            currentCursor = Cursor.Current
            Cursor.Current = Cursors.WaitCursor

            Me.Refresh() 'rappresenta
        Else
            Cursor.Current = currentCursor
        End If
    End Sub
#End Region
#Region "Codice che gestisce la toolbar"
    ''' <summary>
    ''' Reloads the file from disk only on Yes; No and Cancel both leave the current text untouched.
    ''' </summary>
    Private Sub iOpen_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles iOpen.ItemClick
        If MessageBox.Show("Ritornare alla Nota precedendtemente salvata?", _
                            "", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question) _
                            = DialogResult.Yes Then
            OpenDoc()
        End If
    End Sub

    ''' <summary>
    ''' Writes RTF to DocName only when there are changes, then clears Modified, which also disables
    ''' Save and Undo.
    ''' </summary>
    Private Sub iSave_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles iSave.ItemClick
        If Modified Then
            RefreshForm(True)
            rtPad.SaveFile(DocName, RichTextBoxStreamType.RichText) 'salvo il documento
            Modified = False
            RefreshForm(False)
        End If

    End Sub
    ''' <summary>
    ''' Runs only if SaveQuestion lets it through (it returns False only on Cancel); it then resets
    ''' the name, empties the editor and switches the form to the closed state.
    ''' </summary>
    Private Sub iClose_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs)
        If SaveQuestion() Then
            'form resetting
            DocName = " "
            rtPadClear()
            Open = False
            Modified = False
        End If
    End Sub

    Private Sub iExit_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles iExit.ItemClick
        Me.Close()
    End Sub

#End Region
#Region "Codice che gestisce la toolbar Modifica"
    ''' <summary>
    ''' After undoing, Undo stays enabled only while more steps remain, and the format buttons are
    ''' resynced because undo may restore different formatting.
    ''' </summary>
    Private Sub iUndo_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles iUndo.ItemClick
        rtPad.Undo()
        iUndo.Enabled = rtPad.CanUndo
        InitFormat()
    End Sub

    ''' <summary>
    ''' Cut and Copy change the clipboard, so the Paste button is rechecked.
    ''' </summary>
    Private Sub iCut_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles iCut.ItemClick
        rtPad.Cut()
        InitPaste()
    End Sub
    Private Sub iCopy_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles iCopy.ItemClick
        rtPad.Copy()
        InitPaste()
    End Sub
    Private Sub iPaste_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles iPaste.ItemClick
        rtPad.Paste()
    End Sub
    Private Sub iClear_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles iClear.ItemClick
        ' Replacing the selected RTF with an empty string deletes the selection.
        rtPad.SelectedRtf = ""
    End Sub
    Private Sub iSelectAll_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles iSelectAll.ItemClick
        rtPad.SelectAll()
    End Sub
    ''' <summary>
    ''' The dialog receives rtPad and the form's bounds and is made an owned form, so it stays above
    ''' this window and closes with it.
    ''' </summary>
    Private Sub iFind_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles iFind.ItemClick
        If Not dlgReplace Is Nothing Then dlgReplace.Close()
        If Not dlgFind Is Nothing Then dlgFind.Close()
        dlgFind = New frmFind(rtPad, Bounds)
        Me.AddOwnedForm(dlgFind)
        dlgFind.Show()
    End Sub
    Private Sub iReplace_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles iReplace.ItemClick
        If Not dlgReplace Is Nothing Then dlgReplace.Close()
        If Not dlgFind Is Nothing Then dlgFind.Close()
        dlgReplace = New frmReplace(rtPad, Bounds)
        Me.AddOwnedForm(dlgReplace)
        dlgReplace.Show()
    End Sub
#End Region

#Region "Codice che gestisce la toolbar formato"
    ''' <summary>
    ''' All four alignment buttons share this handler and it reads which one is down. Justified text
    ''' has no HorizontalAlignment value, so that case swaps the selection for RTF rebuilt by
    ''' Giustifica.
    ''' </summary>
    Private Sub iAlign_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles iAlignLeft.ItemClick, iCenter.ItemClick, iAlignRight.ItemClick, iAlignQJ.ItemClick
        If iAlignLeft.Down Then rtPad.SelectionAlignment = HorizontalAlignment.Left
        If iCenter.Down Then rtPad.SelectionAlignment = HorizontalAlignment.Center
        If iAlignRight.Down Then rtPad.SelectionAlignment = HorizontalAlignment.Right
        If iAlignQJ.Down Then rtPad.SelectedRtf = Giustifica()
    End Sub


    Private Sub iFontStyle_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles iBold.ItemClick, iItalic.ItemClick, iUnderline.ItemClick
        ' Keeps the family and size of the current selection font (or the control font on a mixed
        ' selection) and applies the style combined from the three toggles.
        rtPad.SelectionFont = New Font(SelectFont.FontFamily.Name, SelectFont.Size, rtPadFontStyle)
    End Sub

    ''' <summary>
    ''' The dialog starts from a copy of the selection font and colour; font and colour are applied
    ''' only on OK.
    ''' </summary>
    Private Sub iFont_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles iFont.ItemClick
        Dim aFont = New FontDialog()
        aFont.Font = SelectFont.Clone()
        aFont.ShowColor = True
        aFont.Color = rtPad.SelectionColor

        If (aFont.ShowDialog = DialogResult.OK) Then
            rtPad.SelectionFont = aFont.Font.Clone()
            rtPad.SelectionColor = aFont.Color
        End If
    End Sub

    Private Sub iFontColor_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles iFontColor.ItemClick
        rtPad.SelectionColor = cp.Color
    End Sub

    ''' <summary>
    ''' The protected and bullet toggles write their pressed state straight to the selection.
    ''' </summary>
    Private Sub iProtected_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles iProtected.ItemClick
        rtPad.SelectionProtected = iProtected.Down
    End Sub

    Private Sub iBullets_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles iBullets.ItemClick
        rtPad.SelectionBullet = iBullets.Down
    End Sub
#End Region

#Region "Query sul salvataggio o la cancellazione"
    ''' <summary>
    ''' Returns False only when the user cancels; Yes saves through the Save handler, No discards.
    ''' An unchanged document returns True without asking.
    ''' </summary>
    Protected Function SaveQuestion() As Boolean
        If Modified Then
            Select Case MessageBox.Show("Vuoi salvare le modifiche fatte al documento Nota?", _
                "", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                Case DialogResult.Cancel
                    Return False
                Case DialogResult.Yes
                    iSave_ItemClick(Nothing, Nothing)
            End Select
        End If
        Return True
    End Function

    Private Sub frmNota_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Cancelling the save question also cancels the close.
        e.Cancel = Not SaveQuestion()
    End Sub

    Private Sub frmNota_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' The clipboard may have changed while another window was active, so Paste is rechecked on
        ' every activation.
        InitPaste()
    End Sub
#End Region

#Region ".n00010"
    Private Sub frmNota_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Skipped in the designer, where AppEnv and TipoNota are not set.
        If Not Me.DesignMode Then
            ' Layout and Globale notes read their chapters through the global connection and
            ' cannot be generated; Locale and XBRL notes use the local connection. The caption
            ' Text set by the creator is copied into the status panel before Text is replaced.
            Select Case TipoNota
                Case AppDBBaseClass.Nota.TipoNota.Layout
                    Capitoli = New AppDBBaseClass.NotaCapitoli(AppEnv.EnvConnGlobal.Conn, "CapitoliNota", NotaID)
                    GeneraNota.Enabled = False
                    sDocName.Caption = "Layout di stampa: " + Text
                    Text = "Dettaglio Layout di stampa"
                Case AppDBBaseClass.Nota.TipoNota.Globale
                    Capitoli = New AppDBBaseClass.NotaCapitoli(AppEnv.EnvConnGlobal.Conn, "CapitoliNota", NotaID)
                    GeneraNota.Enabled = False
                    sDocName.Caption = "Nota standard: " + Text
                    Text = "Dettaglio Nota standard"
                Case AppDBBaseClass.Nota.TipoNota.Locale
                    Capitoli = New AppDBBaseClass.NotaCapitoli(AppEnv.EnvConnLocal.Conn, "CapitoliNota", NotaID)
                    Text = "Dettaglio Nota"
                Case AppDBBaseClass.Nota.TipoNota.XBRL
                    Capitoli = New AppDBBaseClass.NotaCapitoli(AppEnv.EnvConnLocal.Conn, "CapitoliNota", NotaID)
                    Text = "Dettaglio Testo XBRL"
            End Select
            ' The chapter lookup shows Descrizione, keys on Capitolo (captioned "Sezione") and
            ' hides NotaID; the same four settings are repeated when the chapters form reports a
            ' change.
            Capitoli.GetTable()
            Me.RepositoryItemLookUpEdit1.Properties.LookUpData.DataSource = Capitoli.GetDataTable
            Me.RepositoryItemLookUpEdit1.Properties.PopulateColumns()
            Me.RepositoryItemLookUpEdit1.Properties.LookUpData.DisplayField = "Descrizione"
            Me.RepositoryItemLookUpEdit1.Properties.LookUpData.KeyField = "Capitolo"
            Me.RepositoryItemLookUpEdit1.Properties.LookUpData.ListFields("Capitolo").Caption = "Sezione"
            Me.RepositoryItemLookUpEdit1.Properties.LookUpData.ListFields("NotaID").Visible = False
            ' Items are addressed by their position in barManager1.Items, so reordering the
            ' designer items changes which commands these lines affect.
            Select Case TipoNota
                Case AppDBBaseClass.Nota.TipoNota.Layout
                    Me.barManager1.Items(2).Enabled = False
                    Me.barManager1.Items(42).Links(0).Visible = False
                    TabelleNota.Visibility = DorleMex.XtraBars.BarItemVisibility.Never
                Case AppDBBaseClass.Nota.TipoNota.Globale
                    Me.barManager1.Items(2).Enabled = False
                Case AppDBBaseClass.Nota.TipoNota.Locale
                    Me.barManager1.Items(2).Enabled = True
                Case AppDBBaseClass.Nota.TipoNota.XBRL
                    Me.barManager1.Items(2).Enabled = True
                    TabelleNota.Visibility = DorleMex.XtraBars.BarItemVisibility.Never
                    Tabella.Visibility = DorleMex.XtraBars.BarItemVisibility.Never
            End Select
            ' Runs last so it can read the TipoNota and AppEnv values already in use above.
            AddBarButtonItemCommento()
        End If
    End Sub
#End Region
#Region "Codice che gestisce la toolbar capitoli "
    ''' <summary>
    ''' The chapters form is modeless and shares this form's Capitoli object, so its edits appear in
    ''' the lookup once CapitoloChenged fires.
    ''' </summary>
    Private Sub GestioneCapitoli_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles GestioneCapitoli.ItemClick
        'aprire maschera gestione capitoli/sezioni possibilità aggiungere subito a menu
        frmCapitoliStandard = New Capitoli
        frmCapitoliStandard.CapitoliStandard = Capitoli
        frmCapitoliStandard.Show()
    End Sub
    Private Sub frmCapitoliStandard_CapitoloChenged() Handles frmCapitoliStandard.CapitoloChenged
        Me.RepositoryItemLookUpEdit1.Properties.PopulateColumns()
        Me.RepositoryItemLookUpEdit1.Properties.LookUpData.DisplayField = "Descrizione"
        Me.RepositoryItemLookUpEdit1.Properties.LookUpData.KeyField = "Capitolo"
        Me.RepositoryItemLookUpEdit1.Properties.LookUpData.ListFields("Capitolo").Caption = "Sezione"
        Me.RepositoryItemLookUpEdit1.Properties.LookUpData.ListFields("NotaID").Visible = False
    End Sub
    ''' <summary>
    ''' Inserts a blue "&lt; Inizio Sezione : X &gt;" marker for the chosen chapter;
    ''' RepositoryItemLookUpEdit1_CloseUp later searches for exactly this text.
    ''' </summary>
    Private Sub Capitolo_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles Sezione.ItemClick
        Dim StrutturaNote As New SelezionaCapitoli

        StrutturaNote.Capitoli = Capitoli
        If StrutturaNote.ShowDialog = DialogResult.OK Then

            rtPad.InsertTagLf("< Inizio Sezione : " & StrutturaNote.Capitolo & " >", Color.Blue)

        End If
    End Sub

    Private Sub SaltoPagina_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles SaltoPagina.ItemClick
        rtPad.InsertTagLf("< Interruzione di Pagina >", Color.Red)
    End Sub
    Private Sub InterruzioneDiColonna_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles InterruzioneDiColonna.ItemClick
        rtPad.InsertTagLf("< Interruzione di Colonna >", Color.Red)

    End Sub

    ''' <summary>
    ''' Builds the table lookup from TipoNota: Layout lists print-layout tables joined to their
    ''' templates for the structure CodEntitaColl, Globale lists note tables, and Locale and XBRL
    ''' list balance-sheet tables from the local connection. For a Globale note with CodEntitaColl
    ''' 12 the filter ends "AND CodEntitaColl = 12". The choice comes back through
    ''' currZoom_SelectedTab while the modal dialog is still open.
    ''' </summary>
    Private Sub Tabella_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles Tabella.ItemClick
        'message (bilancio selezionato) "Inserire tabella... (conto eco, stato pat, ecc)"
        'message (corpo dipendenti) "inserire tespo"
        currZoom = New SelezionaTabella
        currZoom.ZoomName = "TabelleNota"
        currZoom.Text = "Seleziona Tabella"
        Select Case TipoNota
            Case AppDBBaseClass.Nota.TipoNota.Layout
                currZoom.Connection = AppEnv.EnvConnGlobal.Conn
                currZoom.WhereString = "StampaTemplateTeste.CodStruttura = " & CodEntitaColl.ToString & " And TabelleTesta.Tipo = " & CInt(TabelleTeste.TipoTabella.STRUTTURA_LAYOUT_STAMPA)
                currZoom.FieldsNameList = "TabelleTesta.Codice, TabelleTesta.CodInterno, TabelleTesta.Descrizione, TabelleTesta.CodEntitaColl, StampaTemplateTeste.CodInterno, StampaTemplateTeste.CodStruttura"
                currZoom.ViewDef = "TabelleTesta INNER JOIN StampaTemplateTeste ON TabelleTesta.CodEntitaColl = StampaTemplateTeste.Codice"
            Case AppDBBaseClass.Nota.TipoNota.Globale
                currZoom.Connection = AppEnv.EnvConnGlobal.Conn
                currZoom.WhereString = "Tipo = " + CStr(TabelleTeste.TipoTabella.Nota) + " AND CodEntitaColl = " & CStr(CodEntitaColl)
                currZoom.FieldsNameList = "TabelleTesta.Codice, TabelleTesta.CodInterno, TabelleTesta.Descrizione"
                currZoom.ViewDef = "TabelleTesta"
            Case AppDBBaseClass.Nota.TipoNota.Locale, AppDBBaseClass.Nota.TipoNota.XBRL
                currZoom.Connection = AppEnv.EnvConnLocal.Conn
                currZoom.WhereString = "Tipo = " + CStr(TabelleTeste.TipoTabella.Bilancio) + " AND CodEntitaColl = " & CStr(CodEntitaColl)
                currZoom.FieldsNameList = "TabelleTesta.Codice, TabelleTesta.CodInterno, TabelleTesta.Descrizione"
                currZoom.ViewDef = "TabelleTesta"

        End Select

        currZoom.VisibleColumnList = "CodInterno,Descrizione"
        currZoom.ZoomGrid.ColumnCaptionList = "CodInterno;Codice"
        currZoom.ZoomGrid.ColumnWidthList = "70,200"
        currZoom.ShowDialog()

    End Sub
    ''' <summary>
    ''' Writes the table marker with optional prefixes: OO; for print orientation and AUTOFIT; for
    ''' auto-fit. A Layout note with orientation on, auto-fit off and CodInterno T01 in both fields
    ''' gives "&lt; Tabella : OO;T01;T01 &gt;". For the other types the HTML form takes precedence,
    ''' then the balance-sheet flag, which is cleared at once so the next plain selection writes an
    ''' ordinary "Tabella" marker.
    ''' </summary>
    Private Sub currZoom_SelectedTab(ByVal RowSelected As System.Data.DataRow, ByVal OrientamentoStampa As Boolean, ByVal AutoFitWindow As Boolean, ByVal html As Boolean) Handles currZoom.SelectedTab
        Select Case TipoNota
            Case AppDBBaseClass.Nota.TipoNota.Layout
                rtPad.InsertTagLf("< Tabella : " & IIf(OrientamentoStampa, "OO;", "") & IIf(AutoFitWindow, "AUTOFIT;", "") & RowSelected.Item("CodInterno") & ";" & RowSelected.Item("CodInterno1") & " " & ">", Color.DarkViolet)
            Case AppDBBaseClass.Nota.TipoNota.Globale, AppDBBaseClass.Nota.TipoNota.Locale, AppDBBaseClass.Nota.TipoNota.XBRL
                If html Then
                    rtPad.InsertTagLf("< Tabella_HTML : " & RowSelected.Item("CodInterno") & " " & ">", Color.DarkViolet)
                ElseIf Insert_TabBilSoc Then
                    Insert_TabBilSoc = False
                    rtPad.InsertTagLf("< Tabella Bilancio : " & IIf(OrientamentoStampa, "OO;", "") & IIf(AutoFitWindow, "AUTOFIT;", "") & RowSelected.Item("CodInterno") & " " & ">", Color.DarkViolet)
                Else
                    rtPad.InsertTagLf("< Tabella : " & IIf(OrientamentoStampa, "OO;", "") & IIf(AutoFitWindow, "AUTOFIT;", "") & RowSelected.Item("CodInterno") & " " & ">", Color.DarkViolet)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' The formula editor is set up for a structure (Globale, Layout) or a balance-sheet period
    ''' (Locale, XBRL), and a green marker is inserted only when it returns a non-empty expression.
    ''' </summary>
    Private Sub Formula_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles Formula.ItemClick
        'message (bilancio selezionato) "Inserire una formula relativa ad una tabella....(conto economico, stato patrimoniale, corpo dipendente)"
        'crea oggetto con maschera apposita
        '.n0010 chiamare su struttura bilancio....variabile da istanziare a seconda dell'entità collegata
        Dim frmFormula As FormulaSintassi
        Select Case TipoNota
            Case AppDBBaseClass.Nota.TipoNota.Globale, AppDBBaseClass.Nota.TipoNota.Layout
                frmFormula = New FormulaSintassi(FormulaSintassi.DataEntryStatus.Strutture)
                ' The accounts (in the structure's default translation) and the tables (Tabelle of the Strutture screen) of the structure CodEntitaColl.
                frmFormula.CodiceStruttura = CodEntitaColl
                ' Reads the structure row whose Codice equals CodEntitaColl to obtain its default
                ' translation code CodTradDef.
                Dim Struttura As New AppDBBaseClass.StruttureTeste(AppEnv.EnvConnGlobal.Conn, "StruttureTeste")
                Struttura.WhereString = "Codice = ?"
                Struttura.Param(0) = CodEntitaColl
                Struttura.GetTable()
                frmFormula.CodiceTraduzione = Struttura("CodTradDef")
                frmFormula.TipoTabelle = TabelleTeste.TipoTabella.STRUTTURA_BILANCIO
                frmFormula.CodiceEntitaColl = CodEntitaColl
            Case AppDBBaseClass.Nota.TipoNota.Locale, AppDBBaseClass.Nota.TipoNota.XBRL
                frmFormula = New FormulaSintassi(FormulaSintassi.DataEntryStatus.Periodo)
                ' Balance-sheet ID and translation code come from TestaBilancioColl by column
                ' position 0 and 5.
                frmFormula.BilancioID = CInt(TestaBilancioColl.Item(0))
                frmFormula.CodiceTraduzione = CInt(TestaBilancioColl.Item(5))
                frmFormula.TipoTabelle = TabelleTeste.TipoTabella.Bilancio
                frmFormula.CodiceEntitaColl = CodEntitaColl
        End Select
        frmFormula.AppEnv = AppEnv
        frmFormula.ShowDialog()
        If frmFormula.Espressione <> "" Then
            rtPad.InsertTag("< Formula : " & frmFormula.Espressione & " >", Color.Green)
        End If
    End Sub
    Private Sub Segnalibro_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles Segnalibro.ItemClick
        rtPad.InsertTag("< SegnaLibro >", Color.Fuchsia)
    End Sub
    Private Sub VaiSegnalibro_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles VaiSegnalibro.ItemClick
        ' Searches from the start of the text, so it always finds the first bookmark.
        rtPad.Find("< SegnaLibro >", RichTextBoxFinds.MatchCase)
    End Sub
    Private Sub SegnalibroSuccessivo_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles SegnalibroSuccessivo.ItemClick

        ' Starts just past the current selection; with a bookmark selected at 100 (14 characters)
        ' the search begins at 114, so repeated clicks step forward through the bookmarks.
        rtPad.Find("< SegnaLibro >", rtPad.SelectionStart + rtPad.SelectionLength, RichTextBoxFinds.MatchCase)
    End Sub
    Private Sub RimuoviSegnalibri_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles RimuoviSegnalibri.ItemClick
        rtPad.RemoveBookMark()
    End Sub
    Private Sub RimuoviTag_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles RimuoviTag.ItemClick
        ' Converts the last mouse-press position into a character index and hands it to the
        ' editor's tag removal.
        rtPad.RemoveTag(rtPad.GetCharIndexFromPosition(Point))
    End Sub
    Private Sub RepositoryItemLookUpEdit1_CloseUp(ByVal sender As Object, ByVal e As DorleMex.XtraEditors.Controls.CloseUpEventArgs) Handles RepositoryItemLookUpEdit1.CloseUp
        ' Jumps to the start marker of the picked chapter: with the display value "Premessa" it
        ' searches for "< Inizio Sezione : Premessa >", the same text Capitolo_ItemClick writes.
        If Not ElencoCapitoli.EditValue = Nothing Then
            rtPad.Find("< Inizio Sezione : " & RepositoryItemLookUpEdit1.Properties.GetDisplayValueByKeyValue(ElencoCapitoli.EditValue) & _
                       " " & ">", RichTextBoxFinds.MatchCase)

        End If

    End Sub
    ''' <summary>
    ''' Sets right alignment so the selected RTF carries the \qr control word, swaps every \qr for
    ''' \qj (justified in RTF), then sets left alignment again; the caller then writes the returned
    ''' RTF back over the selection.
    ''' </summary>
    Private Function Giustifica() As String

        rtPad.SelectionAlignment = HorizontalAlignment.Right
        Giustifica = rtPad.SelectedRtf.Replace("\qr", "\qj")
        rtPad.SelectionAlignment = HorizontalAlignment.Left
    End Function


    ''' <summary>
    ''' Keeps the client position of the last click; RimuoviTag removes the tag found there.
    ''' </summary>
    Private Sub rtPad_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Point = New Point(e.X, e.Y)
    End Sub

    ''' <summary>
    ''' Shows the context menu only for a right-button release inside the editor's client area, at
    ''' the screen position of the mouse.
    ''' </summary>
    Private Sub rtPad_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rtPad.MouseUp
        If (e.Button And MouseButtons.Right) Then
            If rtPad.ClientRectangle.Contains(e.X, e.Y) Then
                Me.popupMenu1.ShowPopup(MousePosition)
            End If
        End If
    End Sub


#End Region

#Region "Inserimento Tabelle Note"
    ''' <summary>
    ''' Opens the tables editor offering reference types 1 and 2, for note tables when the note is
    ''' Globale and balance-sheet tables otherwise.
    ''' </summary>
    Protected Overridable Sub TabelleNota_ItemClick(ByVal sender As Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles TabelleNota.ItemClick
        Dim frmNotaTabella As New TabelleTesta
        frmNotaTabella.ElencoTipoBilRif.Add(New AppObject.ValueDescriptionItem(CShort(1), "Bilancio"))
        frmNotaTabella.ElencoTipoBilRif.Add(New AppObject.ValueDescriptionItem(CShort(2), "Bilancio Rettificato"))
        frmNotaTabella.AppEnv = AppEnv
        frmNotaTabella.CodiceEntitaColl = CodEntitaColl
        frmNotaTabella.TipoTabelle = IIf(TipoNota = AppDBBaseClass.Nota.TipoNota.Globale, TabelleTeste.TipoTabella.Nota, TabelleTeste.TipoTabella.Bilancio)
        frmNotaTabella.InfoEntitaColl = TestaBilancioColl
        frmNotaTabella.Show()
    End Sub
#End Region

#Region "Genera Nota"
    ''' <summary>
    ''' Runs only if the save question is not cancelled. When the linked balance-sheet row has both
    ''' PerConsolidare and CodHolding columns, those values and Ambito are passed on; otherwise
    ''' DBNull and "F" take their place. The editor control itself is handed to the generator before
    ''' Valorizza runs.
    ''' </summary>
    Private Sub GeneraNota_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles GeneraNota.ItemClick
        If SaveQuestion() Then
            Dim test_pubb As Boolean
            If TestaBilancioColl.Table.Columns.Contains("PerConsolidare") AndAlso TestaBilancioColl.Table.Columns.Contains("CodHolding") Then
                test_pubb = True
            End If
            Dim GeneraNotaIntegrativa As NotaValorizzata

            If test_pubb Then
                GeneraNotaIntegrativa = _
                    New NotaValorizzata(CodEntitaColl, CInt(TestaBilancioColl.Item(2)), TipoBilancio, TipoBilRif, DivisaTabRif, TestaBilancioColl.Item("CodHolding"), CStr(TestaBilancioColl.Item("PerConsolidare")), CInt(TestaBilancioColl.Item("Ambito")))

            Else
                GeneraNotaIntegrativa = _
                     New NotaValorizzata(CodEntitaColl, CInt(TestaBilancioColl.Item(2)), TipoBilancio, TipoBilRif, DivisaTabRif, DBNull.Value, "F")
            End If
            GeneraNotaIntegrativa.AppEnv = AppEnv
            GeneraNotaIntegrativa.rtfDocument = rtPad
            GeneraNotaIntegrativa.Valorizza()
        End If
    End Sub
#End Region
#Region "Commento"

    ''' <summary>
    ''' Comment start and end markers are inserted separately, both in dark orange, and nothing here
    ''' checks that they pair up.
    ''' </summary>
    Private Sub FineCommento_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles FineCommento.ItemClick
        rtPad.InsertTag("< Fine Commento >", Color.DarkOrange)
    End Sub

    Private Sub Commento_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles Commento.ItemClick
        rtPad.InsertTag("< Commento >", Color.DarkOrange)
    End Sub
#End Region
#Region "Inserimento Elenco Tabelle"
    ''' <summary>
    ''' These items are created only by AddBarButtonItemCommento, so those it skips for the current
    ''' note type stay Nothing and their Handles clauses never fire.
    ''' </summary>
    Private WithEvents Commento As DorleMex.XtraBars.BarButtonItem
    Private WithEvents FineCommento As DorleMex.XtraBars.BarButtonItem
    Private WithEvents InterruzioneDiColonna As DorleMex.XtraBars.BarButtonItem
    Private WithEvents TabellaBilSoc As DorleMex.XtraBars.BarButtonItem
    Private WithEvents ElencoTabelle As DorleMex.XtraBars.BarButtonItem
    Private WithEvents ElencoTabelleBil As DorleMex.XtraBars.BarButtonItem
    Private WithEvents TabellaNota As DorleMex.XtraBars.BarButtonItem
    Private WithEvents TassonomieXBRL As DorleMex.XtraBars.BarButtonItem

    Private Sub ElencoTabelle_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles ElencoTabelle.ItemClick
        rtPad.InsertTagLf("< Elenco Tabelle >", Color.DarkViolet)
    End Sub
    Private Sub ElencoTabelleBil_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles ElencoTabelleBil.ItemClick
        rtPad.InsertTagLf("< Elenco Tabelle Bilancio >", Color.DarkViolet)
    End Sub
    ''' <summary>
    ''' Raises the flag so the shared selection handler writes a "Tabella Bilancio" marker. Ambito 0
    ''' lists ordinary balance-sheet tables, any other value lists consolidated ones. ShowDialog is
    ''' modal, so the selection event has fired before the flag is cleared again below.
    ''' </summary>
    Private Sub TabellaBilSoc_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles TabellaBilSoc.ItemClick
        Insert_TabBilSoc = True
        currZoom = New SelezionaTabella
        currZoom.ZoomName = "TabelleBilancio"
        currZoom.Text = "Seleziona Tabella al Bilancio"
        currZoom.Connection = AppEnv.EnvConnLocal.Conn
        If TestaBilancioColl("Ambito") = 0 Then 'bilanci societari
            currZoom.WhereString = "Tipo = " + CStr(TabelleTeste.TipoTabella.BILANCIO) + " AND CodEntitaColl = " & CStr(CodEntitaColl)
            'ELSE TABELLE ANAGRAFICHE
        Else
            currZoom.WhereString = "Tipo = " + CStr(TabelleTeste.TipoTabella.BILANCIO_CONSOLIDATO) + " AND CodEntitaColl = " & CStr(CodEntitaColl)
        End If
        currZoom.FieldsNameList = "TabelleTesta.Codice, TabelleTesta.CodInterno, TabelleTesta.Descrizione"
        currZoom.ViewDef = "TabelleTesta"
        currZoom.VisibleColumnList = "CodInterno,Descrizione"
        currZoom.ZoomGrid.ColumnCaptionList = "CodInterno;Codice"
        currZoom.ZoomGrid.ColumnWidthList = "70,200"
        currZoom.ShowDialog()
        Insert_TabBilSoc = False
    End Sub
    ''' <summary>
    ''' CodiceStruttura -1 and LinkTabella True configure the dialog for linking a table; the pick
    ''' arrives through SelTabelleNota_SelectedRow.
    ''' </summary>
    Private Sub TabellaNota_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles TabellaNota.ItemClick
        SelTabelleNota = New SelezionaTabelleNota
        SelTabelleNota.AppEnv = AppEnv
        SelTabelleNota.CodEntitaColl = CodEntitaColl
        SelTabelleNota.CodiceStruttura = -1
        SelTabelleNota.LinkTabella = True

        SelTabelleNota.ShowDialog()
    End Sub
    ''' <summary>
    ''' Administrators load every company, other users use the overload that also takes their user
    ''' ID. The row matching the table's CodAzienda must be present, because the first match is read
    ''' without a check. With company A1, entity 7, descriptions Bil and P1, orientation on and
    ''' table T05 the marker is "&lt; Tabella Generica : A1; {7, 'Bil', 'P1'}; OO;T05 &gt;".
    ''' </summary>
    Private Sub SelTabelleNota_SelectedRow(ByRef Row As System.Data.DataRow, ByRef SrcConn As AppObject.EnvConn, ByVal OrientamentoStampa As Boolean, ByVal AutoFitWindow As Boolean) Handles SelTabelleNota.SelectedRow
        Dim TabAziende As AppDBBaseClass.Aziende
        If AppEnv.EnvUser.UserGroup = UserGroup.Administrators Then
            TabAziende = New AppDBBaseClass.Aziende(AppEnv.EnvConnGlobal.Conn, "Aziende")
        Else
            TabAziende = New AppDBBaseClass.Aziende(AppEnv.EnvConnGlobal.Conn, "Aziende", AppEnv.EnvUser.UserID)
        End If

        TabAziende.FieldsNameList = "Codice,CodAzienda,RagioneSociale,CodiceEsterno"
        TabAziende.OrderFieldsList = "RagioneSociale"
        TabAziende.GetTable()
        Dim aziendeRow As DataRow = TabAziende.SelectRow("Codice = '" & Row.Item("CodAzienda") & "'")(0)
        rtPad.InsertTagLf("< Tabella Generica : " & aziendeRow.Item("CodAzienda").ToString() + "; {" + Row.Item("CodEntitaColl").ToString() + ", '" + SelTabelleNota.Descrizione_Bilancio + "', '" + SelTabelleNota.Descrizione_Periodo + "'}; " & IIf(OrientamentoStampa, "OO;", "") & IIf(AutoFitWindow, "AUTOFIT;", "") & Row.Item("CodInterno").ToString() & " " & ">", Color.DarkViolet)
    End Sub
    Private Sub TassonomieXBRL_ItemClick(ByVal sender As System.Object, ByVal e As DorleMex.XtraBars.ItemClickEventArgs) Handles TassonomieXBRL.ItemClick
        Dim TabBilanci As New AppDBBaseClass.BilanciTeste(AppEnv.EnvConnLocal.Conn, "BilanciTeste")
        Dim TabStruttureTeste As New AppDBBaseClass.StruttureTeste(AppEnv.EnvConnGlobal.Conn, "StruttureTeste")
        Dim CodTassonomieNI, CodTassonomieNI_app, CodTassonomieNI_str As String
        CodTassonomieNI_str = ""
        CodTassonomieNI = ""
        ' With no taxonomy linked, every local balance sheet reclassified from CodEntitaColl
        ' contributes the taxonomy of its structure; with none found the user is told and the
        ' command stops.
        If CodTassonomiaColl = 0 Then 'se è un item senza tassonomia collegata recupero quella del bilancio in esame
            TabBilanci.WhereString = "RiclassificaBilSrc = " & CodEntitaColl.ToString
            TabBilanci.GetTable()

            If TabBilanci.NoMoreRows Then
                MessageBox.Show("Nessun bilancio XBRL collegato.", "Avviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            While Not TabBilanci.NoMoreRows

                CodTassonomieNI_app = CStr(TabStruttureTeste.GetCodTassonomiaNI(AppEnv.EnvConnGlobal.Conn, TabBilanci.Item("CodStruttura")))
                ' Wrapping both sides in commas makes the duplicate test match whole codes only:
                ' codes 3, 5, 3 build "3", then "3,5", then the second 3 is found in ",3,5," and
                ' skipped, while 1 would not match inside ",13,".
                If Not ("," & CodTassonomieNI & ",").Contains("," & CodTassonomieNI_app & ",") Then
                    If CodTassonomieNI = "" Then
                        CodTassonomieNI = CodTassonomieNI + CodTassonomieNI_app
                    Else
                        CodTassonomieNI = CodTassonomieNI + "," + CodTassonomieNI_app
                    End If
                End If
                TabBilanci.GetNextRow()
            End While

        Else
            ' The resulting comma-separated list goes straight into the IN (...) filter below.
            CodTassonomieNI = CStr(CodTassonomiaColl)
        End If

        currZoomTassonomiaXBRL = New SelezionaTassonomiaXBRL
        currZoomTassonomiaXBRL.ZoomName = "TassonomieXBRL"
        currZoomTassonomiaXBRL.Text = "Seleziona Tassonomie XBRL"
        currZoomTassonomiaXBRL.Connection = AppEnv.EnvConnGlobal.Conn
        currZoomTassonomiaXBRL.FieldsNameList = "XBRLTassonomieRigheNI.Codice, XBRLTassonomieTeste.Descrizione, XBRLTassonomieRigheNI.ID, XBRLTassonomieRigheNI.TassonomiaID, XBRLTassonomieRigheTrad.Descrizione AS TassonomiaDescr, XBRLTassonomieRigheNI.Tipo"
        currZoomTassonomiaXBRL.WhereString = "XBRLTassonomieRigheNI.Tipo IN ('Introduzione', 'Commento') AND XBRLTassonomieRigheTrad.CodTraduzione = 1 AND XBRLTassonomieRigheNI.Codice IN (" & CodTassonomieNI & ")"
        currZoomTassonomiaXBRL.OrderFieldsList = "ID"
        currZoomTassonomiaXBRL.ViewDef = "XBRLTassonomieRigheNI INNER JOIN XBRLTassonomieTeste ON XBRLTassonomieRigheNI.Codice = XBRLTassonomieTeste.Codice LEFT OUTER JOIN XBRLTassonomieRigheTrad ON XBRLTassonomieRigheNI.Codice = XBRLTassonomieRigheTrad.Codice AND XBRLTassonomieRigheNI.TassonomiaID = XBRLTassonomieRigheTrad.TassonomiaID"
        currZoomTassonomiaXBRL.VisibleColumnList = "Codice,Descrizione,TassonomiaID,TassonomiaDescr"
        currZoomTassonomiaXBRL.ZoomGrid.ColumnCaptionList = "Codice;Codice Tassonomia;Descrizione;Versione;TassonomiaDescr;Descrizione"
        currZoomTassonomiaXBRL.ZoomGrid.ColumnWidthList = "70,200"
        ' Rows in the taxonomy lookup are grouped by description and then by code.
        Dim zoomView As DevExpress.XtraGrid.Views.Grid.GridView = CType(currZoomTassonomiaXBRL.ZoomGrid.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
        zoomView.BehaviorOptions = zoomView.BehaviorOptions Or DevExpress.XtraGrid.Views.Grid.BehaviorOptionsFlags.EnableGroupOptions
        zoomView.Columns("Descrizione").GroupIndex = 1
        zoomView.Columns("Codice").GroupIndex = 2
        zoomView.ViewOptions = zoomView.ViewOptions Or DevExpress.XtraGrid.Views.Grid.ViewOptionsFlags.AllowChangeColumnParent


        currZoomTassonomiaXBRL.ShowDialog()
    End Sub
    ''' <summary>
    ''' Writes a brown XML-style opening tag "&lt;ID&gt;" or closing tag "&lt;/ID&gt;" from the
    ''' row's TassonomiaID; unlike the other markers it has no spaces inside the angle brackets.
    ''' </summary>
    Private Sub currZoomTassonomiaXBRL_SelectedTassonomia(ByVal RowSelected As System.Data.DataRow, ByVal TagChiusura As Boolean) Handles currZoomTassonomiaXBRL.SelectedTassonomia
        'se tagChiusura è vero il tag deve essere inserito alla chiusura
        If TagChiusura Then
            rtPad.InsertTag("</" & RowSelected.Item("TassonomiaID").ToString & ">", Color.Brown)
        Else
            rtPad.InsertTag("<" & RowSelected.Item("TassonomiaID").ToString & ">", Color.Brown)
        End If
    End Sub
#End Region


End Class
End Namespace
