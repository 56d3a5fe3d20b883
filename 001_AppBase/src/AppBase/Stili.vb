' Editor form for text styles: each record holds a font name, size, four style flags stored as
' "T"/"F", and foreground and background colours stored as "r,g,b" strings. Load binds the form to
' the Stili table and sets up a counter. RowChanged then rebuilds the preview font and colours
' from the current record, while the font dialog, the colour editors and their handlers write the
' user's choices back to the same record. When built with DataSelect set, the form also works as a
' picker: a double-click raises SelectedRow and hides the form.
Namespace AppBase
Public Class Stili

  Public Sub New()
    MyBase.New()

    'Chiamata richiesta da Progettazione Windows Form.
    InitializeComponent()

    'Aggiungere il codice di inizializzazione dopo la chiamata a InitializeComponent

  End Sub

  ''' <summary>
  ''' With DataSelect True, Load wires the grid double-click to InvokeRowSelected, so the form
  ''' returns a row to its caller instead of only editing.
  ''' </summary>
  Public Sub New(ByVal DataSelect As Boolean)
    Me.New()
    prvDataSelect = DataSelect
  End Sub

  Public AppEnv As AppObject.AppEnv
  Public Event SelectedRow(ByRef RowSel As DataRow)

  Private prvStili As AppDBBaseClass.Stili
  Private prvCurrFont As System.Drawing.Font
  Private prvFCPopUpOpen As Boolean
  Private prvDataSelect As Boolean
  Private prvContStili As AppDBBaseClass.Contatore
  Private ResourceMgr As New System.Resources.ResourceManager("AppBase._Stili", System.Reflection.Assembly.GetExecutingAssembly())


  ''' <summary>
  ''' Positions the form on the record whose key is Codice, passing it as a one-element key array.
  ''' </summary>
  Public Sub CercaStile(ByVal Codice As Integer)
    Seek(New Object() {Codice})
  End Sub


  Private Sub Stili_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    prvStili = New AppDBBaseClass.Stili(AppEnv.EnvConnGlobal.Conn, "Stili")
    ' Only records with a Codice greater than zero are loaded.
    prvStili.WhereString = "Codice>0"
    prvContStili = New AppDBBaseClass.Contatore(AppEnv.EnvConnGlobal.Conn, "Stili_cont")
    prvContStili.GetCounter(13)


    ' The data source is assigned before BindComponent, whose field names refer to it.
    DataSource = prvStili

    BindComponent(Nome, "EditValue", "Nome")
    BindComponent(NomeFont, "EditValue", "NomeFont")
    ' The background colour editor starts locked; BeforeExecDataEntryCommand unlocks it only for
    ' editing operations.
    CEBackColor.Properties.ReadOnly = True
    CEBackColor.Properties.Buttons(0).Enabled = False

    ' The list shows only the columns not named here.
    HideListGridColumnList("Codice,NomeFont,SizeFont,Grassetto,Corsivo,Sottolineato,Barrato,BackColor,ForeColor,TabellaGlobale,EntitaLocale")
    ListGrid.Width = 250


    If prvDataSelect = True Then
      AddHandler ListGrid.GridView2.DoubleClick, AddressOf InvokeRowSelected
    End If

    If AppEnv.EnvLogin.UserGroup = AppObject.UserGroup.Assistenza Then
      DisableCommandBar()
    End If

    ListGrid.ColumnCaptionList = ResourceMgr.GetObject("ColumnCaptionList")
  End Sub

  ''' <summary>
  ''' Button 0 opens a font dialog seeded with the current record's font, flags and foreground
  ''' colour. On OK, the chosen family, size and flags are written back as "T"/"F" values.
  ''' </summary>
  Private Sub Font_ButtonClick(ByVal sender As Object, ByVal e As DorleMex.XtraEditors.Controls.ButtonClickEventArgs) Handles NomeFont.ButtonClick
    Dim StileFont As System.Drawing.FontStyle
    Dim FontColor(2) As String
    If e.Button = 0 Then
      If prvStili("Grassetto") = "T" Then
        StileFont = StileFont Or System.Drawing.FontStyle.Bold
      End If
      If prvStili("Corsivo") = "T" Then
        StileFont = StileFont Or System.Drawing.FontStyle.Italic
      End If
      If prvStili("Sottolineato") = "T" Then
        StileFont = StileFont Or System.Drawing.FontStyle.Underline
      End If
      If prvStili("Barrato") = "T" Then
        StileFont = StileFont Or System.Drawing.FontStyle.Strikeout
      End If
      ' The stored colour must be three comma-separated integers "r,g,b", since each part goes
      ' through CInt; a null colour is black, as RowChanged shows it.
      FontColor = Split(IIf(IsDBNull(prvStili("ForeColor")), "0,0,0", prvStili("ForeColor")), ",")
      Dim FontSel As System.Drawing.Font
      FontSel = New System.Drawing.Font(prvStili("NomeFont").ToString, prvStili("SizeFont"), StileFont)
      FontDialog1.Font = FontSel
      FontDialog1.Color = Color.FromArgb(CInt(FontColor(0)), CInt(FontColor(1)), CInt(FontColor(2)))
      If FontDialog1.ShowDialog = DialogResult.OK Then
        FontSel = FontDialog1.Font
        NomeFont.Properties.Style.Font = FontSel
        prvStili("NomeFont") = FontSel.FontFamily.Name
        ' Refreshing the binding makes the editor show the newly stored font name.
        CType(NomeFont.DataBindings("EditValue").BindingManagerBase, CurrencyManager).Refresh()
        prvStili("SizeFont") = FontSel.Size
        prvStili("Grassetto") = IIf(FontSel.Bold, "T", "F")
        prvStili("Corsivo") = IIf(FontSel.Italic, "T", "F")
        prvStili("Sottolineato") = IIf(FontSel.Underline, "T", "F")
        prvStili("Barrato") = IIf(FontSel.Strikeout, "T", "F")
        ' A larger font makes NomeFont taller, so the background colour editor and its label are
        ' moved to 11 pixels below it.
        CEBackColor.Top = NomeFont.Top + NomeFont.Height + 11
        LBackColor.Top = CEBackColor.Top
      End If
    End If
  End Sub

  ''' <summary>
  ''' A flag counts as set only when it equals "T"; any other value leaves that style off. For
  ''' example, Grassetto "T" with Corsivo "F" gives Bold alone.
  ''' </summary>
  Private Sub Stili_RowChanged(ByRef sender As Object, ByVal rowtype As AppWindows.SinglePageForm.RowType) Handles MyBase.RowChanged
    Dim NewStyle As System.Drawing.FontStyle
    If prvStili("Grassetto") = "T" Then
      NewStyle = NewStyle Or System.Drawing.FontStyle.Bold
    End If
    If prvStili("Corsivo") = "T" Then
      NewStyle = NewStyle Or System.Drawing.FontStyle.Italic
    End If
    If prvStili("Sottolineato") = "T" Then
      NewStyle = NewStyle Or System.Drawing.FontStyle.Underline
    End If
    If prvStili("Barrato") = "T" Then
      NewStyle = NewStyle Or System.Drawing.FontStyle.Strikeout
    End If
    Dim newFont As System.Drawing.Font
    Dim FontColor(2) As String
    ' Null colours become "0" in each part, so the preview falls back to black.
    If IsDBNull(prvStili("ForeColor")) Then
      FontColor(0) = 0
      FontColor(1) = 0
      FontColor(2) = 0
    Else
      FontColor = Split(prvStili("ForeColor"), ",")
    End If
    newFont = New System.Drawing.Font(prvStili("NomeFont").ToString, prvStili("SizeFont"), NewStyle)
    NomeFont.Properties.Style.ForeColor = Color.FromArgb(CInt(FontColor(0)), CInt(FontColor(1)), CInt(FontColor(2)))
    NomeFont.Properties.Style.Font = newFont
    CEBackColor.Top = NomeFont.Top + NomeFont.Height + 11
    LBackColor.Top = CEBackColor.Top
    If IsDBNull(prvStili("BackColor")) Then
      FontColor(0) = 0
      FontColor(1) = 0
      FontColor(2) = 0
    Else
      FontColor = Split(prvStili("BackColor"), ",")
    End If
    CEBackColor.Color = Color.FromArgb(CInt(FontColor(0)), CInt(FontColor(1)), CInt(FontColor(2)))
    CEForeColor.Properties.Style.Font = newFont
  End Sub

  ''' <summary>
  ''' ToArgb puts alpha in the top byte, red in bits 16-23, green in 8-15 and blue in 0-7. Masking
  ''' and dividing by a power of two extracts each byte and drops alpha. For example, R=200, G=100,
  ''' B=50 is stored as "200,100,50". Each masked value is an exact multiple of its divisor, so the
  ''' Double quotient prints without decimals.
  ''' </summary>
  Private Sub ForeColor_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CEForeColor.ValueChanged
    Dim NewColor As Integer
    Dim ColorString(2) As String
    NewColor = CEForeColor.Color.ToArgb
    ColorString(0) = ((NewColor And 16711680) / Math.Pow(2, 16)).ToString
    ColorString(1) = ((NewColor And 65280) / Math.Pow(2, 8)).ToString
    ColorString(2) = (NewColor And 255).ToString
    prvStili("ForeColor") = Join(ColorString, ",")
    NomeFont.Properties.Style.ForeColor = CEForeColor.Color
  End Sub


  ''' <summary>
  ''' Clears the flag once the colour popup has closed, so the next press of button 1 opens it
  ''' again.
  ''' </summary>
  Private Sub ForeColor_CloseUp(ByVal sender As Object, ByVal e As DorleMex.XtraEditors.Controls.CloseUpEventArgs) Handles CEForeColor.CloseUp
    prvFCPopUpOpen = False
  End Sub

  ''' <summary>
  ''' Button 1 toggles the foreground colour popup. The choice depends on the flag set in
  ''' NomeFont_MouseDown, which records whether the popup was open when the press began.
  ''' </summary>
  Private Sub NomeFont_ButtonPressed(ByVal sender As Object, ByVal e As DorleMex.XtraEditors.Controls.ButtonPressedEventArgs) Handles NomeFont.ButtonPressed
    If e.Button = 1 Then
      If prvFCPopUpOpen Then
        CEForeColor.DoCloseUp()
      Else
        CEForeColor.DoPopup()
      End If
    End If
  End Sub

  Private Sub NomeFont_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NomeFont.MouseDown
    If CEForeColor.IsPopupOpen Then
      prvFCPopUpOpen = True
    End If
  End Sub

  ''' <summary>
  ''' Uses the same byte extraction as ForeColor_ValueChanged. It only stores the string, because
  ''' the background preview is the editor itself.
  ''' </summary>
  Private Sub BackColor_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CEBackColor.ValueChanged
    Dim NewColor As Integer
    Dim ColorString(2) As String
    NewColor = CEBackColor.Color.ToArgb
    ColorString(0) = ((NewColor And 16711680) / Math.Pow(2, 16)).ToString
    ColorString(1) = ((NewColor And 65280) / Math.Pow(2, 8)).ToString
    ColorString(2) = (NewColor And 255).ToString
    prvStili("BackColor") = Join(ColorString, ",")
  End Sub

  Private Sub Stili_BeforeExecDataEntryCommand() Handles MyBase.BeforeExecDataEntryCommand
    ' Read, delete and undo lock the background colour editor; every other operation unlocks it.
    If OperationSelected = AppWindows.SinglePageForm.Operation.READ_RECORD Or _
       OperationSelected = AppWindows.SinglePageForm.Operation.DELETE_RECORD Or _
       OperationSelected = AppWindows.SinglePageForm.Operation.UNDO_RECORD Then
      CEBackColor.Properties.ReadOnly = True
      CEBackColor.Properties.Buttons(0).Enabled = False
    Else
      CEBackColor.Properties.ReadOnly = False
      CEBackColor.Properties.Buttons(0).Enabled = True
    End If
  End Sub

  ''' <summary>
  ''' Hands the focused grid row to SelectedRow handlers by reference, then hides the form.
  ''' </summary>
  Private Sub InvokeRowSelected(ByVal sender As Object, ByVal e As System.EventArgs)
    With ListGrid.GridView2
      RaiseEvent SelectedRow(.GetDataRow(.FocusedRowHandle))
      Visible = False
    End With
  End Sub

  ''' <summary>
  ''' A record without a Codice gets the next counter value before it is saved.
  ''' </summary>
  Private Sub Stili_BeforeUpdate(ByRef Cancel As Boolean) Handles MyBase.BeforeUpdate
    If IsDBNull(prvStili("Codice")) Then
      prvStili("Codice") = prvContStili.GetCounterValue(1)
    End If
  End Sub

End Class
End Namespace
