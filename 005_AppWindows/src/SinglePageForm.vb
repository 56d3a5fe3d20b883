' Provides a base window for browsing and editing one table. A list grid shows the rows, bound
' editors in a data-entry panel show the current row, and a command toolbar switches between
' reading and entry. Derived forms assign Connection and then DataSource, whose setter loads the
' table and builds the binding manager that BindComponent, Seek and the toolbar handlers all use,
' so DataSource must be set before any editor is bound. Insert or modify swaps the command toolbar
' for a confirm toolbar and unlocks the editors, and save or undo there writes or discards the
' row, locks the editors again and returns the mode to READ_RECORD. Validation failures from the
' binding manager are held in ValidatingError and CurrValidatingError, and they either stop a save
' or pull the grid back to the row that was left.
Imports AppDb
Imports AppComponents

Public Class SinglePageForm
    Inherits System.Windows.Forms.Form

#Region " Costructors "

    Public Sub New()
        ' Passes Nothing, so the thread's current UI culture is left as it is.
        Me.New(Nothing)
    End Sub

    Public Sub New(ByVal Lenguage As String)
        MyBase.New()

        ' The culture is set before InitializeComponent so the localized designer resources load
        ' in the chosen language; an unknown culture name throws, the message is shown and the
        ' current culture stays.
        If Not Lenguage Is Nothing Then
            Try
                System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(Lenguage)
            Catch
                MessageBox.Show("The language you have selected is not avaiable!" & vbCrLf & _
                                "The application will use the default language", "Application message", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

#Region " Declarations "

    Private currcol As Integer

    ''' <summary>
    ''' Opened as soon as it is assigned through Connection.
    ''' </summary>
    Private prvConnection As AppDb.AppDbConnection

    ''' <summary>
    ''' The master table: new rows, deletes and updates all go through it and through
    ''' prvBindingManager built on it.
    ''' </summary>
    Private prvDataSource As AppDb.AppDbTable
    Private prvChildDataSource As AppDb.AppDbTable

    ''' <summary>
    ''' Built by the DataSource setter; WithEvents lets prvBindingManager_RowValidatingError receive
    ''' its validation failures.
    ''' </summary>
    Private WithEvents prvBindingManager As AppDb.AppBindingManager
    Private WithEvents prvChildBindingManager As AppDb.AppBindingManager

    ''' <summary>
    ''' Every control bound through BindComponent, in binding order; EnableDataEntry,
    ''' DisableDataEntry and AllineaControlli walk this list, and Contains on it makes a second
    ''' BindComponent for the same control do nothing.
    ''' </summary>
    Private BindComponents As New ArrayList()
    ''' <summary>
    ''' prvOperationSelected keeps the last command chosen, including SAVE_RECORD and UNDO_RECORD,
    ''' while prvDataEntryStatus holds the current mode and goes back to READ_RECORD once a save,
    ''' undo or delete finishes.
    ''' </summary>
    Private prvOperationSelected As Operation = Operation.READ_RECORD
    Private prvDataEntryStatus As Operation = Operation.READ_RECORD

    ''' <summary>
    ''' Shared so the Shared CheckDataType can read it without an instance; it supplies the delete
    ''' confirmation and the data type error texts.
    ''' </summary>
    Private Shared ResourceMgr As System.Resources.ResourceManager = New System.Resources.ResourceManager("AppWindows._SinglePageForm", System.Reflection.Assembly.GetExecutingAssembly())


    ''' <summary>
    ''' Set only by prvBindingManager_RowValidatingError while inserting or modifying, then read and
    ''' cleared by the save path and by ValidateRow.
    ''' </summary>
    Protected ValidatingError As Boolean = False
    Protected CurrValidatingError As AppDb.AppDbValidatingErrorEventArgs

    ''' <summary>
    ''' Passed to AfterDelete: True when the user answered No to the confirmation, False after a row
    ''' was deleted.
    ''' </summary>
    Private prvDeleteQueryAnswer As Boolean = False
    ''' <summary>
    ''' Column names in sort order, as given to DefaultGridOrderList.
    ''' </summary>
    Private prvGridOrderList As ArrayList = New ArrayList()
    ''' <summary>
    ''' When True, each resize stretches the list grid to the full width of Panel1.
    ''' </summary>
    Private prvExpandListGrid As Boolean = False


#End Region

#Region " Gestione delle Tabelle "

    ''' <summary>
    ''' BeforeUpdate, BeforeDeleteQuery and BeforeDelete take Cancel ByRef so a handler can stop
    ''' that step; RowValidatingError and RowIndexViolatedError tell why a save did not complete.
    ''' </summary>
    Public Event RowValidatingError(ByVal e As AppDb.AppDbValidatingErrorEventArgs)
    Public Event BeforeUpdate(ByRef Cancel As Boolean)
    Public Event AfterUpdate()
    Public Event BeforeDeleteQuery(ByRef Cancel As Boolean)
    Public Event BeforeDelete(ByRef Cancel As Boolean, ByVal DeleteQueryAnnswer As Boolean)
    Public Event AfterDelete(ByVal Cancel As Boolean)
    Public Event BeforeExecDataEntryCommand()
    Public Event AfterExecDataEntryCommand()
    Public Event RowIndexViolatedError()
    ''' <summary>
    ''' Raised in this class only with MASTER_UNEXPANDABLE.
    ''' </summary>
    Public Event RowChanged(ByRef sender As Object, ByVal rowtype As RowType)
    Public Event CustomButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs)

    Public Enum RowType
        MASTER_UNEXPANDABLE
        MASTER_EXPANDABLE
        MASTER_EXPANDED
        CHILD
    End Enum

    ''' <summary>
    ''' NEW_RECORD to DELETE_RECORD equal the Tag values 0 to 2 handled by CmdToolBar_ButtonClick,
    ''' and SAVE_RECORD and UNDO_RECORD equal the Tags 3 and 4 handled by ConfToolBar_ButtonClick;
    ''' READ_RECORD is the mode outside any command.
    ''' </summary>
    Public Enum Operation
        READ_RECORD = -1
        NEW_RECORD = 0
        MODIFY_RECORD = 1
        DELETE_RECORD = 2
        SAVE_RECORD = 3
        UNDO_RECORD = 4
    End Enum


    Protected Friend WriteOnly Property Connection() As AppDb.AppDbConnection
        Set(ByVal Value As AppDb.AppDbConnection)
            'Ok devo aprire la connessione al DB
            Me.prvConnection = Value
            Me.prvConnection.Open()
        End Set
    End Property

    Protected Friend WriteOnly Property DataSource() As AppDb.AppDbTable
        Set(ByVal Value As AppDb.AppDbTable)
            Dim view As DevExpress.XtraGrid.Views.Grid.GridView

            Me.prvDataSource = Value
            ' The table is loaded before the binding manager is built, so the grid binding and
            ' CheckTableEmpty see its rows.
            Me.prvDataSource.GetTable()
            Me.prvBindingManager = New AppDb.AppBindingManager(Me.DataEntryPanel.BindingContext, Value)
            Me.prvBindingManager.BindToComponent(Me.ListGrid)
            view = Me.ListGrid.ListDataGrid.DefaultView
            ' The focused row handler lets ValidateRow move the grid back when entry on the row
            ' that was left failed validation.
            AddHandler view.FocusedRowChanged, AddressOf ValidateRow
            'Controllare se ci sono righe
            Me.CheckTableEmpty(Me.prvDataSource)
            ' A filter change rechecks emptiness on the rows the view still shows rather than on
            ' the table's RecordCount.
            AddHandler view.ColumnFilterChanged, AddressOf Me.ColumnFilterChanged
        End Set
    End Property

    ''' <summary>
    ''' Example: setting "Code,Name" stores both names, gives Code SortIndex 0 and Name SortIndex 1,
    ''' both ascending, and the getter returns "Code,Name" again; setting an empty string only
    ''' clears the stored list, and the columns keep the sort they already had.
    ''' </summary>
    Protected Property DefaultGridOrderList() As String
        Get
            Return Join(prvGridOrderList.ToArray, ",")
        End Get

        Set(ByVal Value As String)
            prvGridOrderList.Clear()
            If Value = "" Then Return
            Dim cols() As String
            cols = Split(Value, ",")
            Dim i As Integer
            For i = cols.GetLowerBound(0) To cols.GetUpperBound(0)
                prvGridOrderList.Add(cols(i))
                ListGrid.GridView2.Columns(cols(i)).SortIndex = i
                ListGrid.GridView2.Columns(cols(i)).SortOrder = DevExpress.XtraGrid.ColumnSortOrder.Ascending
            Next

        End Set
    End Property

    Protected ReadOnly Property DataEntryStatus() As Operation
        Get
            Return Me.prvDataEntryStatus
        End Get
    End Property

    Protected WriteOnly Property ExpandListGrid() As Boolean
        Set(ByVal Value As Boolean)
            Me.prvExpandListGrid = Value
        End Set
    End Property

    Protected ReadOnly Property OperationSelected() As Operation
        Get
            Return prvOperationSelected
        End Get
    End Property

    ''' <summary>
    ''' The grid and its splitter are hidden or shown together.
    ''' </summary>
    Protected Friend WriteOnly Property ShowListGrid() As Boolean
        Set(ByVal Value As Boolean)
            Me.ListGrid.Visible = Value
            Me.Splitter1.Visible = Value
        End Set
    End Property

    ''' <summary>
    ''' Needs DataSource to be set first, since it uses prvBindingManager and prvDataSource; a
    ''' control is bound once, and later calls for the same control are ignored.
    ''' </summary>
    Protected Friend Overloads Sub BindComponent(ByRef Component As System.Windows.Forms.Control, ByVal PropertyName As String, ByVal ColumnName As String)
        Dim o As Object

        If Not Me.BindComponents.Contains(Component) Then
            ' The control goes through the Object variable o for the ByRef call and is copied back
            ' afterwards.
            o = Component
            Me.prvBindingManager.BindColumnToProperty(o, PropertyName, ColumnName)
            Component = o
            ' Each value typed into the control is checked by CheckDataType before it reaches the
            ' row.
            AddHandler Component.DataBindings(PropertyName).Parse, AddressOf CheckDataType
            BindComponents.Add(Component)

            ' For the text-like editor types listed here the column's maximum length is copied to
            ' the editor when the table reports one above zero; the type match is exact, so
            ' subclasses of these editors are not covered.
            If (Component.GetType.Equals(GetType(DorleMex.XtraEditors.TextEdit)) Or Component.GetType.Equals(GetType(DorleMex.XtraEditors.ButtonEdit)) Or Component.GetType.Equals(GetType(DorleMex.XtraEditors.SpinEdit)) Or Component.GetType.Equals(GetType(DorleMex.XtraEditors.ComboBox)) Or Component.GetType.Equals(GetType(DorleMex.XtraEditors.MemoEdit))) AndAlso Me.prvDataSource.MaxLength(ColumnName) > 0 Then
                CObj(Component).Properties.MaxLength = Me.prvDataSource.MaxLength(ColumnName)
            End If

            ' Newly bound editors start read-only, matching the READ_RECORD mode.
            o = Component
            SetInputComponentReadOnly(o, True)
            Component = o
        End If
    End Sub

    Protected Friend Overloads Sub BindComponent(ByRef Component As System.Windows.Forms.Control, ByVal PropertyName As String, ByVal ColumnName As String, ByVal Locked As Boolean)
        BindComponent(Component, PropertyName, ColumnName)
        ' Bit 1 of Tag marks the control as locked, so EnableDataEntry leaves it read-only; a Tag
        ' of Nothing becomes 1.
        If Locked Then Component.Tag = Component.Tag Or 1
    End Sub

    Protected Friend Sub EnableDataEntry()
        Dim i As Integer
        Dim o As Object

        For i = 0 To Me.BindComponents.Count - 1
            ' Controls whose Tag has bit 1 set are skipped, so locked fields stay read-only during
            ' entry; a Tag of Nothing counts as unlocked.
            If (BindComponents.Item(i).tag And 1) = 0 Then
                o = BindComponents.Item(i)
                SetInputComponentReadOnly(o, False)
                BindComponents.Item(i) = o
            End If
        Next

    End Sub

    Protected Friend Sub DisableDataEntry()
        Dim i As Integer
        Dim o As Object

        For i = 0 To Me.BindComponents.Count - 1
            ' Locked controls are skipped here too; BindComponent already made them read-only.
            If (BindComponents.Item(i).tag And 1) = 0 Then
                o = BindComponents.Item(i)
                SetInputComponentReadOnly(o, True)
                BindComponents.Item(i) = o
            End If
        Next

    End Sub

    Protected Friend Sub HideListGridColumn(ByVal ColumnName As String)
        Me.ListGrid.ColumnVisible(ColumnName) = False
    End Sub

    Protected Friend Sub HideListGridColumnList(ByVal ListColumnName As String)
        Dim text() As String
        Dim i As Integer

        text = Split(ListColumnName, ",")
        For i = text.GetLowerBound(0) To text.GetUpperBound(0)
            ' Names that are not columns of the grid view are skipped, so "A,Missing" hides only
            ' A.
            If ListGrid.GridView2.Columns(text(i)) Is Nothing Then
            Else
                Me.ListGrid.ColumnVisible(text(i)) = False
            End If
        Next

    End Sub

    Protected Friend Sub ShowListGridColumn(ByVal ColumnName As String)
        ListGrid.ColumnVisible(ColumnName) = True
    End Sub

    Protected Friend Property FieldErrorColor() As Drawing.Color
        Get
        End Get
        Set(ByVal Value As Drawing.Color)
        End Set
    End Property

    Private Sub SinglePageForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.AllowTransparency = False
        'Adatto le dimensioni della finestra

        Me.ListGrid.Height = Me.Panel1.Height
        ' The grid fills Panel1's height and reaches the splitter's left edge: a splitter at 300
        ' and a grid at 8 give a width of 292.
        Me.ListGrid.Width = Me.Splitter1.Left - Me.ListGrid.Left
    End Sub

    Protected Property StatusBarVisible() As Boolean
        Get
            Return Me.FormStatusBar.Visible
        End Get
        Set(ByVal Value As Boolean)
            Me.FormStatusBar.Visible = Value
        End Set
    End Property

    Protected Sub DisableCommandBar()
        Dim i As Integer
        With Me.CmdToolBar.Buttons
            For i = 0 To .Count - 1
                .Item(i).Enabled = False
            Next
        End With
    End Sub

    ''' <summary>
    ''' Both bounds are inclusive button indexes.
    ''' </summary>
    Protected Sub DisableCommandBar(ByVal FromIndex As Integer, ByVal ToIndex As Integer)
        Dim i As Integer
        With Me.CmdToolBar.Buttons
            For i = FromIndex To ToIndex
                .Item(i).Enabled = False
            Next
        End With
    End Sub

    Protected Sub EnableCommandBar()
        Dim i As Integer
        With Me.CmdToolBar.Buttons
            For i = 0 To .Count - 1
                .Item(i).Enabled = True
            Next
        End With

    End Sub

    Protected Friend Sub LockGrid()
        ' And Not clears only the AllowRowSizing flag, and UnLockGrid sets it back with Or; the
        ' other behavior flags stay as they are.
        ListGrid.GridView2.BehaviorOptions = ListGrid.GridView2.BehaviorOptions And Not DevExpress.XtraGrid.Views.Grid.BehaviorOptionsFlags.AllowRowSizing
    End Sub

    Protected Friend Sub UnLockGrid()
        ListGrid.GridView2.BehaviorOptions = ListGrid.GridView2.BehaviorOptions Or DevExpress.XtraGrid.Views.Grid.BehaviorOptionsFlags.AllowRowSizing
    End Sub

    Protected Sub SetSplitPos(ByVal pos As Integer)
        Me.Splitter1.Left = pos
    End Sub

#End Region

#Region " Status del Record e Conferma "

    ''' <summary>
    ''' Runs the same handler as a click on the matching toolbar button, so the same events fire and
    ''' the same toolbar and editor changes happen; READ_RECORD does nothing.
    ''' </summary>
    Protected Sub SetDataEntryStatus(ByVal NewStatus As Operation)

        Select Case NewStatus
            Case Operation.NEW_RECORD
                Me.CmdToolBar_ButtonClick(Me, New System.Windows.Forms.ToolBarButtonClickEventArgs(Me.Inserisci))
            Case Operation.MODIFY_RECORD
                Me.CmdToolBar_ButtonClick(Me, New System.Windows.Forms.ToolBarButtonClickEventArgs(Me.Modifica))
            Case Operation.DELETE_RECORD
                Me.CmdToolBar_ButtonClick(Me, New System.Windows.Forms.ToolBarButtonClickEventArgs(Me.Elimina))
            Case Operation.SAVE_RECORD
                Me.ConfToolBar_ButtonClick(Me, New System.Windows.Forms.ToolBarButtonClickEventArgs(Me.Conferma))
            Case Operation.UNDO_RECORD
                Me.ConfToolBar_ButtonClick(Me, New System.Windows.Forms.ToolBarButtonClickEventArgs(Me.Annulla))
        End Select
    End Sub

    Protected Sub Seek(ByRef Key() As Object)
        ' Find runs with a sort in place: when no sort field list is set and the default sort is
        ' off, the default sort is switched on first.
        If Me.prvBindingManager.SortFieldList = "" And Not Me.prvBindingManager.ApplyDefaultSort Then Me.prvBindingManager.ApplyDefaultSort = True
        Me.prvBindingManager.Find(Key)
        ' RowChanged is raised only when the table has rows.
        If Me.prvDataSource.RecordCount > 0 Then RaiseEvent RowChanged(Me, RowType.MASTER_UNEXPANDABLE)
    End Sub

    Private Sub SinglePageForm_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.SuspendLayout()

        ' Panel1 is 24 pixels narrower than the form, so a form 800 wide gives a panel 776 wide;
        ' its height ends 10 pixels above the status bar when that is visible, otherwise 10 pixels
        ' above the client bottom.
        Me.Panel1.Width = Me.Width - 3 * 8
        If Me.StatusBarVisible Then
            Me.Panel1.Height = Me.ClientSize.Height - Me.Panel1.Top - Me.FormStatusBar.Height - 10
        Else
            Me.Panel1.Height = Me.ClientSize.Height - Me.Panel1.Top - 10
        End If

        Me.ListGrid.Height = Me.Panel1.Height
        If Me.prvExpandListGrid Then Me.ListGrid.Width = Me.Panel1.Width

        Me.ResumeLayout()
    End Sub

    Private Sub CmdToolBar_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles CmdToolBar.ButtonClick
        ' Focus moves to the toolbar first so the editor being left runs its validation before the
        ' command.
        Me.CmdToolBar.Focus()
        Dim Cancel As Boolean

        ' Buttons added through AddToolBarButton or AddDropDownButton have no Tag, so they reach
        ' derived forms through CustomButtonClick and do not raise AfterExecDataEntryCommand.
        If e.Button.Tag Is Nothing Then
            'Comando non generico
            RaiseEvent CustomButtonClick(sender, e)
        Else
            Select Case CType(e.Button.Tag, Integer)
                Case 0
                    'Inserisci
                    Me.prvOperationSelected = Operation.NEW_RECORD
                    Me.prvDataEntryStatus = Operation.NEW_RECORD
                    RaiseEvent BeforeExecDataEntryCommand()
                    Me.EnableDataEntry()
                    ' The grid is disabled while a new row is entered, so the current row cannot
                    ' move away from it.
                    Me.ListGrid.Enabled = False
                    Me.CmdToolBar.Visible = False
                    Me.ConfToolBar.Visible = True
                    Me.prvBindingManager.GetNewRow()

                Case 1
                    'Modifica
                    Me.prvOperationSelected = Operation.MODIFY_RECORD
                    Me.prvDataEntryStatus = Operation.MODIFY_RECORD
                    RaiseEvent BeforeExecDataEntryCommand()
                    ' Reloads the editors from the current row before they are unlocked.
                    Me.AllineaControlli(True)
                    Me.EnableDataEntry()
                    Me.CmdToolBar.Visible = False
                    Me.ConfToolBar.Visible = True

                Case 2
                    'Elimina

                    Me.prvOperationSelected = Operation.DELETE_RECORD
                    Me.prvDataEntryStatus = Operation.DELETE_RECORD

                    Dim i As Integer

                    RaiseEvent BeforeExecDataEntryCommand()

                    ' BeforeDeleteQuery can cancel before the user is asked; then nothing is
                    ' deleted and AfterDelete is not raised.
                    RaiseEvent BeforeDeleteQuery(Cancel)

                    If Not Cancel Then
                        'Chiedo conferma
                        i = MsgBox(CStr(Me.ResourceMgr.GetObject("DeleteMsg")), MsgBoxStyle.Information Or MsgBoxStyle.YesNo)

                        ' MsgBox returns 6 for Yes, so BeforeDelete handlers learn the answer and
                        ' can still cancel.
                        RaiseEvent BeforeDelete(Cancel, i = 6)

                        If Not Cancel Then
                            If i = 6 Then
                                Me.prvBindingManager.Delete()
                                ' The deletion is written to the database at once, not on a later
                                ' save.
                                Me.prvDataSource.Update()
                                Me.prvDeleteQueryAnswer = False
                            Else
                                Me.prvDeleteQueryAnswer = True
                            End If
                        End If

                        RaiseEvent AfterDelete(Me.prvDeleteQueryAnswer)
                    End If


                    ' Delete never shows the confirm toolbar, so the mode goes straight back to
                    ' READ_RECORD, and the buttons are rechecked because the table may now be
                    ' empty.
                    Me.CheckTableEmpty(Me.prvDataSource)
                    Me.prvDataEntryStatus = Operation.READ_RECORD
                    RaiseEvent RowChanged(Me, RowType.MASTER_UNEXPANDABLE)

            End Select

            RaiseEvent AfterExecDataEntryCommand()
        End If
    End Sub

    Private Sub ConfToolBar_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ConfToolBar.ButtonClick
        ' Focus on the toolbar makes the editor being left validate before its value is read.
        Me.ConfToolBar.Focus()
        Dim Cancel As Boolean
        Dim IndxErr As AppDb.AppDbViolatedIndex

        ' Tag 3 (save) becomes case 0 and Tag 4 (undo) case 1; any other Tag goes straight to the
        ' closing steps.
        Select Case CInt(e.Button.Tag) - 3
            Case 0
                'Conferma
                Me.prvOperationSelected = Operation.SAVE_RECORD
                ' The editor values are written into the row's edit before BeforeUpdate, so its
                ' handlers see the entered values and can change them.
                Me.AllineaControlli(False)
                RaiseEvent BeforeExecDataEntryCommand()
                RaiseEvent BeforeUpdate(Cancel)

                ' A cancelled save returns before the closing steps, leaving the confirm toolbar
                ' shown and the editors open.
                If Cancel Then Return
                ' Shows in the editors any values the BeforeUpdate handlers wrote into the row.
                Me.AllineaControlli(True)

                ' Only the check made by this save counts: a row move while the row was being
                ' entered (the refresh after GetNewRow is one) can leave the flag set.
                Me.ValidatingError = False
                Try
                    Cursor = Cursors.WaitCursor
                    ' During Update the binding manager may raise RowValidatingError, which sets
                    ' ValidatingError through prvBindingManager_RowValidatingError; a repeated key
                    ' throws AppDbViolatedIndex instead.
                    Me.prvBindingManager.Update()
                Catch IndxErr

                    Cursor = Cursors.Default
                    ' The form stays in entry mode so the user can correct the key.
                    RaiseEvent RowIndexViolatedError()

                    Return

                End Try

                Cursor = Cursors.Default

                ' A failed validation also keeps entry mode, and the flag is cleared so the next
                ' check starts clean.
                If Me.ValidatingError Then
                    RaiseEvent RowValidatingError(Me.CurrValidatingError)
                    Me.ValidatingError = False
                    Return
                End If

                RaiseEvent AfterUpdate()

            Case 1
                'Annulla

                Me.prvOperationSelected = Operation.UNDO_RECORD
                RaiseEvent BeforeExecDataEntryCommand()
                ' Undo restores the row, and the editors are then reloaded from it.
                Me.prvBindingManager.Undo()
                Me.AllineaControlli(True)

        End Select

        ' Closing steps shared by a completed save, an undo and an unknown Tag: the grid is
        ' unlocked, the editors go read-only, the command toolbar returns, the buttons are
        ' rechecked and the mode becomes READ_RECORD.
        Me.ListGrid.Enabled = True
        Me.DisableDataEntry()
        Me.CmdToolBar.Visible = True
        Me.ConfToolBar.Visible = False
        Me.CheckTableEmpty(Me.prvDataSource)
        Me.prvDataEntryStatus = Operation.READ_RECORD
        RaiseEvent AfterExecDataEntryCommand()

    End Sub

#End Region

#Region " Gestione Dati DataEntry "
    ''' <summary>
    ''' Writes the values the bound editors hold into the row, as their validation does when the
    ''' focus leaves them for a toolbar (Leggi False), or shows in them the values the handlers of
    ''' the commands have written into the row (Leggi True). Mono validates neither the composite
    ''' editors on that focus change nor updates bound controls when the row changes. The values go
    ''' into the row's edit, as a .NET binding writes them, so a repeated key is found when Update
    ''' ends the edit.
    ''' </summary>
    Private Sub AllineaControlli(ByVal Leggi As Boolean)
        For Each Controllo As Control In Me.BindComponents
            For Each Legame As Binding In Controllo.DataBindings
                ' BeginEdit opens the row edit before each write, so WriteValue puts the value
                ' into the edit that Update later ends.
                If Not Leggi Then CType(Legame.BindingManagerBase.Current, System.ComponentModel.IEditableObject).BeginEdit()
                If Leggi Then Legame.ReadValue() Else Legame.WriteValue()
            Next
        Next
    End Sub

    ''' <summary>
    ''' Button 0 is never touched, so insert stays available on an empty table; the other buttons
    ''' are disabled when RecordCount is zero or less and enabled otherwise, and only in that second
    ''' case is RowChanged raised with the focused view.
    ''' </summary>
    Private Sub CheckTableEmpty(ByRef DataSource As AppDb.AppDbTable)
        Dim ndx As Integer

        With Me.CmdToolBar.Buttons
            If DataSource.RecordCount <= 0 Then
                For ndx = 1 To .Count - 1
                    If .Item(ndx).Enabled Then .Item(ndx).Enabled = False
                Next
            Else
                For ndx = 1 To .Count - 1
                    If Not .Item(ndx).Enabled Then .Item(ndx).Enabled = True
                Next

                RaiseEvent RowChanged(Me.ListGrid.FocusedView, RowType.MASTER_UNEXPANDABLE)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Same rule as CheckTableEmpty but counted on the rows the view shows: a filter that leaves no
    ''' rows disables every button but insert, even when the table has records.
    ''' </summary>
    Private Sub CheckViewEmpty(ByRef GridView As DevExpress.XtraGrid.Views.Grid.GridView)
        Dim ndx As Integer

        With Me.CmdToolBar.Buttons
            If GridView.RowCount <= 0 Then
                For ndx = 1 To .Count - 1
                    If .Item(ndx).Enabled Then .Item(ndx).Enabled = False
                Next
            Else
                For ndx = 1 To .Count - 1
                    If Not .Item(ndx).Enabled Then .Item(ndx).Enabled = True
                Next

                RaiseEvent RowChanged(GridView, RowType.MASTER_UNEXPANDABLE)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Parse handler attached by BindComponent; it only tests the conversion and leaves e.Value as
    ''' it is, except that empty text for a non-string column becomes DBNull.
    ''' </summary>
    Friend Shared Sub CheckDataType(ByVal sender As Object, ByVal e As System.Windows.Forms.ConvertEventArgs)
        If Not e.DesiredType.Equals(e.Value.GetType) Then
            If e.DesiredType.FullName <> "System.String" And (e.Value.GetType.FullName = "System.String" AndAlso e.Value = "") Then
                'Evitiamo che Convert.ChangeType abbia dei problemi con i DBNull
                e.Value = DBNull.Value
            End If

            Try
                ' The converted value is discarded; the call only shows whether the conversion
                ' would succeed.
                System.Convert.ChangeType(e.Value, e.DesiredType)
            Catch ex As System.OverflowException
                SetInputComponentBackColor(sender.control, Color.Red)
                MsgBox(CStr(ResourceMgr.GetObject("CheckDataTypeErrMsg1")) & e.DesiredType.ToString, MsgBoxStyle.Critical)
            Catch ex As System.InvalidCastException
                'Valuto il caso di OC di una colonna Null-able in un control di tipo stringa trattato da sql server come char
                If e.Value Is DBNull.Value Then
                    ' A DBNull for a column that allows nulls in a DataView source is accepted
                    ' with no message.
                    If CType(sender, Binding).DataSource.GetType.Name = "DataView" AndAlso CType(sender, Binding).DataSource.table.columns(CType(sender, Binding).BindingMemberInfo.BindingField).allowdbnull Then
                        Exit Sub
                    End If
                End If

                SetInputComponentBackColor(sender.control, Color.Red)
                MsgBox(CStr(ResourceMgr.GetObject("CheckDataTypeErrMsg2")) & e.DesiredType.ToString, MsgBoxStyle.Critical)
            Catch ex As System.FormatException
                'Valuto il caso di OC di una colonna Null-able in un control stringa trattato da sql server come char
                If e.Value Is DBNull.Value Then
                    If CType(sender, Binding).DataSource.GetType.Name = "DataView" AndAlso CType(sender, Binding).DataSource.table.columns(CType(sender, Binding).BindingMemberInfo.BindingField).allowdbnull Then
                        Exit Sub
                    End If
                End If

                SetInputComponentBackColor(sender.control, Color.Red)
                MsgBox(CStr(ResourceMgr.GetObject("CheckDataTypeErrMsg2")) & e.DesiredType.ToString, MsgBoxStyle.Critical)
            Finally
                SetInputComponentBackColor(sender.control, Color.White)
            End Try

        End If
    End Sub

#End Region

#Region " Gestione del Validating "

    ''' <summary>
    ''' Mono's Form validates every editor when it closes (WmClose calls ValidateChildren); .NET
    ''' validates there only the active control, through Validate.
    ''' </summary>
    Public Overrides Function ValidateChildren() As Boolean
        Return Validate()
    End Function

    ''' <summary>
    ''' Handler of the grid's FocusedRowChanged, attached by the DataSource setter.
    ''' </summary>
    Private Sub ValidateRow(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs)
        Dim view As DevExpress.XtraGrid.Views.Grid.GridView
        ' When the row that was left had a validation failure, focus goes back to it with
        ' validation suspended, so the move back does not report the failure again, and the stored
        ' error is raised once.
        If Me.ValidatingError Then
            Me.ValidatingError = False
            view = ListGrid.ListDataGrid.DefaultView
            Me.prvBindingManager.SuspendValidation()
            view.FocusedRowHandle = e.PrevFocusedRowHandle
            view.CancelSelection()
            Me.prvBindingManager.ResumeValidation()
            RaiseEvent RowValidatingError(Me.CurrValidatingError)
        End If
    End Sub

#End Region

#Region " Gestione del ridimensionamento della Lista "

    Private Sub Splitter1_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Keeps the grid's right edge at the splitter's left edge.
            Me.ListGrid.Width = Me.Splitter1.Left - Me.ListGrid.Left
    End Sub

#End Region

#Region " Gestione dell'Error Provider "

    Private Sub prvBindingManager_RowValidatingError(ByVal e As AppDb.AppDbValidatingErrorEventArgs) Handles prvBindingManager.RowValidatingError
        ' Failures outside insert or modify, such as while reading or deleting, are not recorded.
        If Me.prvDataEntryStatus = Operation.MODIFY_RECORD Or Me.prvDataEntryStatus = Operation.NEW_RECORD Then
            Me.ValidatingError = True
            Me.CurrValidatingError = e
        End If
    End Sub
#End Region

#Region " Gestione dei Campi di Input "

    ''' <summary>
    ''' Works on any control: one with a ReadOnly member gets it set late bound, and the listed
    ''' editor types also get Properties.ReadOnly and, where they have buttons, buttons that are
    ''' enabled only while editable; type matches are exact, so a subclass of an editor gets only
    ''' the ReadOnly member step.
    ''' </summary>
    Friend Shared Sub SetInputComponentReadOnly(ByRef Component As Object, ByVal Value As Boolean)
        Dim ndx As Integer
        If Component.GetType.GetMember("ReadOnly").Length > 0 Then Component.ReadOnly = Value
        If Component.GetType.Equals(GetType(DorleMex.XtraEditors.TextEdit)) Then
            Component.Properties.ReadOnly = Value
        ElseIf Component.GetType.Equals(GetType(DorleMex.XtraEditors.ButtonEdit)) Then
            Component.Properties.ReadOnly = Value

            With Component.Properties.Buttons
                For ndx = 0 To .Count - 1
                    .Item(ndx).Enabled = Not Value
                Next
            End With
        ElseIf Component.GetType.Equals(GetType(DorleMex.XtraEditors.LookUpEdit)) Then
            Component.Properties.ReadOnly = Value

            With Component.Properties.Buttons
                For ndx = 0 To .Count - 1
                    .Item(ndx).Enabled = Not Value
                Next
            End With
        ElseIf Component.GetType.Equals(GetType(DorleMex.XtraEditors.ComboBox)) Then
            Component.Properties.ReadOnly = Value

            With Component.Properties.Buttons
                For ndx = 0 To .Count - 1
                    .Item(ndx).Enabled = Not Value
                Next
            End With
        ElseIf Component.GetType.Equals(GetType(DorleMex.XtraEditors.DateEdit)) Then
            Component.Properties.ReadOnly = Value

            With Component.Properties.Buttons
                For ndx = 0 To .Count - 1
                    .Item(ndx).Enabled = Not Value
                Next
            End With
        ElseIf Component.GetType.Equals(GetType(DorleMex.XtraEditors.SpinEdit)) Then
            Component.Properties.ReadOnly = Value

            With Component.Properties.Buttons
                For ndx = 0 To .Count - 1
                    .Item(ndx).Enabled = Not Value
                Next
            End With
        ElseIf Component.GetType.Equals(GetType(DorleMex.XtraEditors.CheckEdit)) Then
            Component.Properties.ReadOnly = Value
        ElseIf Component.GetType.Equals(GetType(DorleMex.XtraEditors.MemoEdit)) Then
            Component.Properties.ReadOnly = Value
        End If
    End Sub

    ''' <summary>
    ''' Only the listed editor types change color; any other control is left as it is.
    ''' </summary>
    Friend Shared Sub SetInputComponentBackColor(ByRef Component As Object, ByVal color As Color)
        If Component.GetType.Equals(GetType(DorleMex.XtraEditors.TextEdit)) OrElse Component.GetType.Equals(GetType(DorleMex.XtraEditors.LookUpEdit)) OrElse Component.GetType.Equals(GetType(DorleMex.XtraEditors.ComboBox)) OrElse Component.GetType.Equals(GetType(DorleMex.XtraEditors.DateEdit)) OrElse Component.GetType.Equals(GetType(DorleMex.XtraEditors.SpinEdit)) OrElse Component.GetType.Equals(GetType(DorleMex.XtraEditors.CheckEdit)) OrElse Component.GetType.Equals(GetType(DorleMex.XtraEditors.ButtonEdit)) Then
            Component.Properties.Style.Backcolor = color
        End If
    End Sub

#End Region

#Region " Gestione della visualizzazione in ListGrid "

    ''' <summary>
    ''' Forwards the grid's row change; the row itself is not passed on.
    ''' </summary>
    Private Sub ListGrid_RowChanged(ByVal sender As Object, ByRef CurrentRow As System.Data.DataRow) Handles ListGrid.RowChanged
        RaiseEvent RowChanged(sender, AppWindows.SinglePageForm.RowType.MASTER_UNEXPANDABLE)
    End Sub

    Protected Sub HideSplitter()
        Me.Splitter1.Visible = False
    End Sub


#End Region

#Region " Gestione della Toolbar "

    ''' <summary>
    ''' The image goes to the end of ImageList1 and takes the last index, so with 5 images the
    ''' button gets index 5; the button has no Tag, so its clicks come out through
    ''' CustomButtonClick.
    ''' </summary>
    Public Function AddToolBarButton(ByVal Style As ToolBarButtonStyle, ByVal Text As String, ByVal Image As System.Drawing.Image) As ToolBarButton
        Dim Button As New ToolBarButton

        Button.Style = Style
        Button.Text = Text
        If Not Image Is Nothing Then
            Me.ImageList1.Images.Add(Image)
            Button.ImageIndex = Me.ImageList1.Images.Count - 1
        End If
        Dim a As System.Drawing.Size
        Me.CmdToolBar.ButtonSize = a
        Me.CmdToolBar.Buttons.Add(Button)
        Return Button
    End Function

    Public Function AddDropDownButton(ByVal Text As String, ByVal Image As System.Drawing.Image, ByVal DropDownMenu As System.Windows.Forms.ContextMenu) As ToolBarButton
        Dim Button As New ToolBarButton

        Button.Style = ToolBarButtonStyle.DropDownButton
        Button.DropDownMenu = DropDownMenu
        Button.Text = Text
        If Not Image Is Nothing Then
            Me.ImageList1.Images.Add(Image)
            Button.ImageIndex = Me.ImageList1.Images.Count - 1
        End If
        Dim a As System.Drawing.Size
        Me.CmdToolBar.ButtonSize = a
        Me.CmdToolBar.Buttons.Add(Button)
        ' Moves Panel1 to a top of 46 when a drop-down button is added.
        Me.PanelTopPosition(46)
        Return Button
    End Function

    Public Sub SetDropDownButton(ByVal Index As Integer, ByVal DropDownMenu As System.Windows.Forms.ContextMenu)
        Me.CmdToolBar.Buttons(Index).Style = ToolBarButtonStyle.DropDownButton
        Me.CmdToolBar.Buttons(Index).DropDownMenu = DropDownMenu
        Me.PanelTopPosition(46)
    End Sub

    Public Sub SetCmdToolBarButtonState(ByVal State As Boolean)
        Me.CmdToolBar.Buttons(0).Enabled = State
        ' Modify and delete stay off while the table is empty, whatever State is; insert follows
        ' State alone.
        Me.CmdToolBar.Buttons(1).Enabled = IIf(Me.prvDataSource.RecordCount <= 0, False, State)
        Me.CmdToolBar.Buttons(2).Enabled = IIf(Me.prvDataSource.RecordCount <= 0, False, State)
    End Sub

    ''' <summary>
    ''' Changing the height by one and back raises Resize, so SinglePageForm_Resize recomputes
    ''' Panel1's height from its new Top.
    ''' </summary>
    Private Sub PanelTopPosition(ByVal Top As Integer)
        If Me.Panel1.Top <> Top Then
            Me.Panel1.Top = Top

            'Force Resizing OnResize 
            Me.Height = Me.Height + 1
            Me.Height = Me.Height - 1
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Rechecks the toolbar buttons after the table changed outside the toolbar commands.
    ''' </summary>
    Public Sub RefreshWindowState()
        CheckTableEmpty(Me.prvDataSource)
    End Sub


    ''' <summary>
    ''' Attached by the DataSource setter to the view's ColumnFilterChanged.
    ''' </summary>
    Private Sub ColumnFilterChanged(ByVal sender As Object, ByVal e As EventArgs)
        CheckViewEmpty(Me.ListGrid.GridView2)
    End Sub
    
    Private Sub SinglePageForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        'Force Resizing OnResize 
        Me.Height = Me.Height + 1
        Me.Height = Me.Height - 1
    End Sub

End Class
