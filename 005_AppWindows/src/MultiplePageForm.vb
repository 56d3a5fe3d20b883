''' <summary>
''' Master/detail data entry. The list of the master rows, each with its detail rows, fills the
''' search panel; the data panels bound to a level take its place through the buttons of the
''' bottom panel. The toolbar commands work on the level of the focused row (0 master, 1 detail)
''' and a save writes both tables.
''' </summary>
Public Class MultiplePageForm
    Inherits System.Windows.Forms.Form

#Region " Costructors "

    Public Sub New()
        Me.New(Nothing)
    End Sub

    Public Sub New(ByVal Lenguage As String)
        MyBase.New()

        ' As in SinglePageForm, the culture is set before InitializeComponent.
        If Not Lenguage Is Nothing Then
            Try
                System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(Lenguage)
            Catch
                MessageBox.Show("The language you have selected is not avaiable!" & vbCrLf & _
                                "The application will use the default language", "Application message", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

        InitializeComponent()

        ' The search panel is the first panel of the bottom panel; its button is Ricerca.
        Me.prvPanels.Add(Me.RicercaPanel)
        AddHandler Me.Ricerca.Click, AddressOf Me.PanelButton_Click
        AddHandler Me.ListGrid.ExpandingDetailView, AddressOf Me.ListGrid_ExpandingDetailView
    End Sub

#End Region

#Region " Declarations "

    Private prvConnection As AppDbConnection

    ' Level 0 is the master table, level 1 the detail table.
    Private prvLevelTable(1) As AppDbTable
    Private WithEvents prvBindingManager As AppBindingManager
    Private WithEvents prvDetailBindingManager As AppBindingManager
    Private prvRelationName As String = ""
    Private prvMasterFields() As String
    Private prvDetailFields() As String

    Private BindComponents() As ArrayList = {New ArrayList, New ArrayList}
    Private prvGridOrderList() As String = {"", ""}
    Private prvPanels As New ArrayList

    Private prvOperationSelected As Operation = Operation.READ_RECORD
    Private prvDataEntryStatus As Operation = Operation.READ_RECORD
    ' Level of the command in progress.
    Private prvLevel As Integer = 0
    ' A level fixed by SetDetailLevelForInsert; -1 lets the focused row decide.
    Private prvInsertLevel As Integer = -1
    Private prvShowInsertPanel As Boolean = True
    Private prvDeleteQueryAnswer As Boolean = False

    ' The delete prompt is the one of SinglePageForm.
    Private ResourceMgr As New System.Resources.ResourceManager("AppWindows._SinglePageForm", System.Reflection.Assembly.GetExecutingAssembly())

    Protected ValidatingError As Boolean = False
    Protected CurrValidatingError As AppDbValidatingErrorEventArgs

#End Region

#Region " Gestione delle Tabelle "

    Public Event RowValidatingError(ByVal e As AppDbValidatingErrorEventArgs)
    Public Event BeforeUpdate(ByRef Cancel As Boolean)
    Public Event AfterUpdate()
    Public Event BeforeDeleteQuery(ByRef Cancel As Boolean)
    Public Event BeforeDelete(ByRef Cancel As Boolean, ByVal DeleteQueryAnnswer As Boolean)
    Public Event AfterDelete(ByVal Cancel As Boolean)
    Public Event BeforeExecDataEntryCommand()
    Public Event AfterExecDataEntryCommand()
    Public Event RowIndexViolatedError()
    Public Event RowNoNullAllowedError()
    Public Event RowChanged(ByRef sender As Object, ByVal rowtype As RowType)
    Public Event CustomButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs)
    ''' <summary>
    ''' Raised by an insert on a master row when a detail level exists. Master comes in True and
    ''' Detail False; a handler that sets Detail inserts a detail row of the focused master row.
    ''' </summary>
    Public Event AmbiguosInsertType(ByRef Master As Boolean, ByRef Detail As Boolean, ByRef LevelName As String)
    ''' <summary>
    ''' Raised first by an insert; Cancel leaves the form as it was.
    ''' </summary>
    Public Event BeforeNewRecord(ByRef Cancel As Boolean)

    Public Enum RowType
        MASTER_UNEXPANDABLE
        MASTER_EXPANDABLE
        MASTER_EXPANDED
        CHILD
    End Enum

    Public Enum Operation
        READ_RECORD = -1
        NEW_RECORD = 0
        MODIFY_RECORD = 1
        DELETE_RECORD = 2
        SAVE_RECORD = 3
        UNDO_RECORD = 4
    End Enum

    ''' <summary>
    ''' Positions of the command buttons in CmdToolBar.
    ''' </summary>
    Public Enum BarCommand
        BtInserisci = 0
        BtModifica = 1
        BtElimina = 2
    End Enum

    Protected Friend WriteOnly Property Connection() As AppDbConnection
        Set(ByVal Value As AppDbConnection)
            Me.prvConnection = Value
            Me.prvConnection.Open()
        End Set
    End Property

    Protected Friend WriteOnly Property DataSource() As AppDbTable
        Set(ByVal Value As AppDbTable)
            Me.prvLevelTable(0) = Value
            Value.GetTable()
            Me.prvBindingManager = New AppBindingManager(Me.BindingContext, Value)
            Me.prvBindingManager.BindToComponent(Me.ListGrid)
            RemoveHandler Me.ListGrid.MasterView.FocusedRowChanged, AddressOf Me.ValidateRow
            AddHandler Me.ListGrid.MasterView.FocusedRowChanged, AddressOf Me.ValidateRow
            Me.HandleRowChanged()
            Me.CheckTableEmpty()
        End Set
    End Property

    ''' <summary>
    ''' The detail table of a level, joined to the level above on MasterFieldsList and
    ''' DetailFieldsList, which must be set first. Without a relation name the relation is named
    ''' after the two tables, e.g. "Conti_SottoConti".
    ''' </summary>
    Protected Friend Property DetailDataSource(Optional ByVal RelationName As String = Nothing, Optional ByVal Level As Integer = 1) As AppDbTable
        Get
            Return Me.prvLevelTable(Level)
        End Get
        Set(ByVal Value As AppDbTable)
            If RelationName Is Nothing Then RelationName = Me.prvLevelTable(Level - 1).TableName & "_" & Value.TableName
            Me.prvRelationName = RelationName
            Me.prvLevelTable(Level) = Value
            Value.GetTable()
            Me.prvDetailBindingManager = New AppBindingManager(Me.BindingContext, Value, Me.prvLevelTable(Level - 1), RelationName)
            Me.prvDetailBindingManager.MasterFields = Me.prvMasterFields
            Me.prvDetailBindingManager.ChildFields = Me.prvDetailFields
            Me.prvDetailBindingManager.BindToComponent(Me.ListGrid, True)
            ' The binding manager moves the detail table on the grid's RowChanged; the form's
            ' handler goes after it so RowChanged sees the detail row.
            Me.HandleRowChanged()
        End Set
    End Property

    Protected Friend ReadOnly Property RelationName() As String
        Get
            Return Me.prvRelationName
        End Get
    End Property

    Protected Friend ReadOnly Property LevelBindManager(ByVal Level As Integer) As AppBindingManager
        Get
            If Level = 0 Then Return Me.prvBindingManager
            Return Me.prvDetailBindingManager
        End Get
    End Property

    Protected Friend WriteOnly Property MasterFieldsList() As String
        Set(ByVal Value As String)
            Me.prvMasterFields = Split(Value, ",")
        End Set
    End Property

    Protected Friend WriteOnly Property DetailFieldsList() As String
        Set(ByVal Value As String)
            Me.prvDetailFields = Split(Value, ",")
        End Set
    End Property

    ''' <summary>
    ''' Sort columns of a level, in order; level 1 is applied each time a detail view opens.
    ''' </summary>
    Protected Property DefaultGridOrderList(ByVal Level As Integer) As String
        Get
            Return Me.prvGridOrderList(Level)
        End Get
        Set(ByVal Value As String)
            Me.prvGridOrderList(Level) = Value
            If Level = 0 Then SetGridOrder(Me.ListGrid.GridView2, Value)
        End Set
    End Property

    Protected ReadOnly Property DataEntryStatus() As Operation
        Get
            Return Me.prvDataEntryStatus
        End Get
    End Property

    Protected ReadOnly Property OperationSelected() As Operation
        Get
            Return prvOperationSelected
        End Get
    End Property

    Protected Property StatusBarVisible() As Boolean
        Get
            Return Me.FormStatusBar.Visible
        End Get
        Set(ByVal Value As Boolean)
            Me.FormStatusBar.Visible = Value
        End Set
    End Property

    Protected Friend Sub HideListGridColumnList(ByVal ListColumnName As String)
        Dim Name As String
        For Each Name In Split(ListColumnName, ",")
            If Not Me.ListGrid.GridView2.Columns(Name) Is Nothing Then Me.ListGrid.ColumnVisible(Name) = False
        Next
    End Sub

    Protected Friend Sub HideDetailListGridColumnList(ByVal ListColumnName As String)
        Me.ListGrid.ColumnVisibleList(Me.prvRelationName) = ListColumnName
    End Sub

    ''' <summary>
    ''' Master columns shown read-only even while the grid is unlocked.
    ''' </summary>
    Protected Friend WriteOnly Property LockGridColumnList() As String
        Set(ByVal Value As String)
            Dim Name As String
            For Each Name In Split(Value, ",")
                If Not Me.ListGrid.GridView2.Columns(Name) Is Nothing Then Me.ListGrid.GridView2.Columns(Name).ColumnEdit = Me.ListGrid.TextEditLocked
            Next
        End Set
    End Property

    Protected Friend WriteOnly Property LockDetailGridColumnList() As String
        Set(ByVal Value As String)
            Me.ListGrid.ColumnLockedList(Me.prvRelationName) = Value
        End Set
    End Property

    ''' <summary>
    ''' The grid cells can be edited only between UnLockGrid and LockGrid.
    ''' </summary>
    Protected Friend Sub LockGrid()
        SetGridEditable(False)
    End Sub

    Protected Friend Sub UnLockGrid()
        SetGridEditable(True)
    End Sub

    Protected Friend Overloads Sub BindComponent(ByRef Component As System.Windows.Forms.Control, ByVal PropertyName As String, ByVal ColumnName As String)
        BindLevelComponent(0, Component, PropertyName, ColumnName, False)
    End Sub

    Protected Friend Overloads Sub BindComponent(ByRef Component As System.Windows.Forms.Control, ByVal PropertyName As String, ByVal ColumnName As String, ByVal Locked As Boolean)
        BindLevelComponent(0, Component, PropertyName, ColumnName, Locked)
    End Sub

    Protected Friend Sub BindDetailComponent(ByRef Component As System.Windows.Forms.Control, ByVal PropertyName As String, ByVal ColumnName As String, Optional ByVal Level As Integer = 1, Optional ByVal Locked As Boolean = False)
        BindLevelComponent(Level, Component, PropertyName, ColumnName, Locked)
    End Sub

    Protected Friend Sub SetDetailLevelForInsert(ByVal Level As Integer)
        Me.prvInsertLevel = Level
    End Sub

    ''' <summary>
    ''' True shows the data panel of the level when an insert or a modify starts.
    ''' </summary>
    Protected Friend WriteOnly Property ShowInsertPanel() As Boolean
        Set(ByVal Value As Boolean)
            Me.prvShowInsertPanel = Value
        End Set
    End Property

#End Region

#Region " Pannelli "

    ''' <summary>
    ''' Adds a button for the panel to the bottom panel. The panel holds the data of the level and
    ''' takes the place of the search panel when its button is pressed.
    ''' </summary>
    Protected Friend Sub BindPanel(ByVal Caption As String, ByVal Panel As System.Windows.Forms.Control, Optional ByVal Level As Integer = 0)
        Dim Button As New PanelButton
        Dim Last As System.Windows.Forms.Control = CType(Me.prvPanels(Me.prvPanels.Count - 1), System.Windows.Forms.Control).Tag

        Button.Text = Caption
        Button.BackColor = Me.Ricerca.BackColor
        Button.Bounds = New Rectangle(Last.Right + 4, Me.Ricerca.Top, Me.Ricerca.Width, Me.Ricerca.Height)
        Button.Tag = New Integer() {Level, Me.prvPanels.Count}
        Button.Value = False
        AddHandler Button.Click, AddressOf Me.PanelButton_Click
        Me.BottonPanel.Controls.Add(Button)

        Panel.Tag = Button
        Panel.Visible = False
        Me.prvPanels.Add(Panel)
    End Sub

    ''' <summary>
    ''' Shows the panel in place of the others and marks its button.
    ''' </summary>
    Protected Friend Sub SetPanel(ByVal Panel As System.Windows.Forms.Control)
        Dim p As System.Windows.Forms.Control
        For Each p In Me.prvPanels
            p.Visible = p Is Panel
            CType(p.Tag, PanelButton).Value = p Is Panel
        Next
        Panel.BringToFront()
    End Sub

    ''' <summary>
    ''' Enables or disables the button of a bound panel; a panel not yet bound is left alone.
    ''' </summary>
    Protected Friend Sub PanelAccessStatus(ByVal Panel As System.Windows.Forms.Control, ByVal Status As Boolean)
        If TypeOf Panel.Tag Is PanelButton Then CType(Panel.Tag, PanelButton).Enabled = Status
    End Sub

    Protected Friend Sub HideBottonPanel()
        If Me.BottonPanel.Visible Then
            Me.BottonPanel.Visible = False
            Me.RicercaPanel.Top -= Me.BottonPanel.Height
            Me.RicercaPanel.Height += Me.BottonPanel.Height
        End If
    End Sub

    Private Sub PanelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        SetPanel(Me.prvPanels(CType(sender.Tag, Integer())(1)))
    End Sub

    Private Sub ShowLevelPanel(ByVal Level As Integer)
        Dim p As System.Windows.Forms.Control
        For Each p In Me.prvPanels
            If CType(p.Tag.Tag, Integer())(0) = Level Then
                SetPanel(p)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' A button of the bottom panel. Value marks the button of the panel shown.
    ''' </summary>
    Public Class PanelButton
        Inherits System.Windows.Forms.Button

        Private prvValue As Boolean

        Public Sub New()
            Me.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.TabStop = False
        End Sub

        Public Property Value() As Boolean
            Get
                Return prvValue
            End Get
            Set(ByVal Value As Boolean)
                prvValue = Value
                Me.ForeColor = IIf(Value, Color.White, Color.Gainsboro)
                Me.Font = New Font(Me.Font, IIf(Value, FontStyle.Bold, FontStyle.Regular))
            End Set
        End Property
    End Class

#End Region

#Region " Status del Record e Conferma "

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

    Private Sub CmdToolBar_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles CmdToolBar.ButtonClick
        Me.CmdToolBar.Focus()
        Dim Cancel As Boolean

        If e.Button.Tag Is Nothing Then
            RaiseEvent CustomButtonClick(sender, e)
            Return
        End If

        Select Case CType(e.Button.Tag, Integer)
            Case 0
                'Inserisci
                RaiseEvent BeforeNewRecord(Cancel)
                If Cancel Then Return
                Me.prvLevel = Me.InsertLevel()
                Me.prvOperationSelected = Operation.NEW_RECORD
                Me.prvDataEntryStatus = Operation.NEW_RECORD
                RaiseEvent BeforeExecDataEntryCommand()
                Me.EnableDataEntry(Me.prvLevel)
                Me.ListGrid.Enabled = False
                Me.CmdToolBar.Visible = False
                Me.ConfToolBar.Visible = True
                Me.LevelBindManager(Me.prvLevel).GetNewRow()
                ' A new detail row belongs to the current master row.
                If Me.prvLevel > 0 Then
                    Dim i As Integer
                    For i = 0 To Me.prvDetailFields.Length - 1
                        Me.prvLevelTable(Me.prvLevel).Item(Me.prvDetailFields(i)) = Me.prvLevelTable(Me.prvLevel - 1).Item(Me.prvMasterFields(i))
                    Next
                End If
                If Me.prvShowInsertPanel Then Me.ShowLevelPanel(Me.prvLevel)

            Case 1
                'Modifica
                Me.prvLevel = Me.FocusedLevel()
                Me.prvOperationSelected = Operation.MODIFY_RECORD
                Me.prvDataEntryStatus = Operation.MODIFY_RECORD
                RaiseEvent BeforeExecDataEntryCommand()
                Me.EnableDataEntry(Me.prvLevel)
                Me.CmdToolBar.Visible = False
                Me.ConfToolBar.Visible = True
                If Me.prvShowInsertPanel Then Me.ShowLevelPanel(Me.prvLevel)

            Case 2
                'Elimina
                Me.prvLevel = Me.FocusedLevel()
                Me.prvOperationSelected = Operation.DELETE_RECORD
                Me.prvDataEntryStatus = Operation.DELETE_RECORD
                RaiseEvent BeforeExecDataEntryCommand()
                RaiseEvent BeforeDeleteQuery(Cancel)

                If Not Cancel Then
                    Dim i As Integer = MsgBox(CStr(Me.ResourceMgr.GetObject("DeleteMsg")), MsgBoxStyle.Information Or MsgBoxStyle.YesNo)
                    RaiseEvent BeforeDelete(Cancel, i = 6)

                    If Not Cancel Then
                        If i = 6 Then
                            Me.LevelBindManager(Me.prvLevel).Delete()
                            ' The detail rows of a deleted master row go with it, so the levels
                            ' are written from the bottom up.
                            Dim Level As Integer
                            For Level = Me.prvLevelTable.Length - 1 To Me.prvLevel Step -1
                                If Not Me.prvLevelTable(Level) Is Nothing Then Me.prvLevelTable(Level).Update()
                            Next
                            Me.prvDeleteQueryAnswer = False
                        Else
                            Me.prvDeleteQueryAnswer = True
                        End If
                    End If

                    RaiseEvent AfterDelete(Me.prvDeleteQueryAnswer)
                End If

                Me.CheckTableEmpty()
                Me.prvDataEntryStatus = Operation.READ_RECORD
                Me.RaiseRowChanged(Me.ListGrid.FocusedView)

        End Select

        RaiseEvent AfterExecDataEntryCommand()
    End Sub

    Private Sub ConfToolBar_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ConfToolBar.ButtonClick
        Me.ConfToolBar.Focus()
        Dim Cancel As Boolean
        Dim Level As Integer

        ' Buttons a form adds to this toolbar have no Tag.
        If e.Button.Tag Is Nothing Then
            RaiseEvent CustomButtonClick(sender, e)
            Return
        End If

        Select Case CInt(e.Button.Tag) - 3
            Case 0
                'Conferma
                Me.prvOperationSelected = Operation.SAVE_RECORD
                RaiseEvent BeforeExecDataEntryCommand()
                RaiseEvent BeforeUpdate(Cancel)
                If Cancel Then Return

                ' No level is written while the row of one of them fails its check.
                For Level = 0 To Me.prvLevelTable.Length - 1
                    If Not Me.prvLevelTable(Level) Is Nothing AndAlso Not Me.prvLevelTable(Level).Validating() Then
                        RaiseEvent RowValidatingError(New AppDbValidatingErrorEventArgs(Me.prvLevelTable(Level)))
                        Return
                    End If
                Next

                ' Both levels are written, master first, so detail rows entered while the master
                ' row is edited are saved with it. An error keeps the form in edit mode. Only the
                ' checks of this save count, as in SinglePageForm.
                Me.ValidatingError = False
                Dim Salvata As DataRow = Me.prvLevelTable(Me.prvLevel).GetCurrentRow
                Try
                    Cursor = Cursors.WaitCursor
                    For Level = 0 To Me.prvLevelTable.Length - 1
                        If Not Me.prvLevelTable(Level) Is Nothing Then Me.LevelBindManager(Level).Update()
                        If Me.ValidatingError Then Exit For
                    Next
                Catch IndxErr As AppDbViolatedIndex
                    Cursor = Cursors.Default
                    RaiseEvent RowIndexViolatedError()
                    Return
                Catch NullErr As AppDbNoNullAllowedException
                    Cursor = Cursors.Default
                    RaiseEvent RowNoNullAllowedError()
                    Return
                End Try
                Cursor = Cursors.Default

                If Me.ValidatingError Then
                    RaiseEvent RowValidatingError(Me.CurrValidatingError)
                    Me.ValidatingError = False
                    Return
                End If

                ' A saved row moves to its sorted place while the level's binding stays on the last
                ' position, and a row added in a Modifica (Rettifiche' Inserisci riga) is not
                ' focused: the list focuses the saved row where it shows it, under its master row
                ' when it was inserted from that row, and every level follows the list, as after a
                ' click on it.
                Dim Vista As DevExpress.XtraGrid.Views.Grid.GridView = Me.ListGrid.FocusedView
                If Me.prvLevel > Vista.DetailLevel Then
                    Vista.SetMasterRowExpanded(Vista.FocusedRowHandle, True)
                    Vista = CType(Vista.GetDetailView(Vista.FocusedRowHandle, 0), DevExpress.XtraGrid.Views.Grid.GridView)
                    Vista.Focus()
                End If
                For Riga As Integer = 0 To Vista.RowCount - 1
                    If Vista.GetDataRow(Riga) Is Salvata Then Vista.FocusedRowHandle = Riga
                Next
                Me.ListGrid.InvokeRowChanged()

                RaiseEvent AfterUpdate()

            Case 1
                'Annulla
                Me.prvOperationSelected = Operation.UNDO_RECORD
                RaiseEvent BeforeExecDataEntryCommand()
                For Level = 0 To Me.prvLevelTable.Length - 1
                    If Not Me.prvLevelTable(Level) Is Nothing Then Me.LevelBindManager(Level).Undo()
                Next
                ' The levels go back to the row the list shows focused, as the grid's RowChanged puts
                ' them: an undone new detail row leaves its binding on the last row of the table.
                Me.ListGrid.InvokeRowChanged()
                For Level = 0 To Me.prvLevelTable.Length - 1
                    ' As in SinglePageForm: under Mono no bound control follows the row by itself.
                    For Each Controllo As Control In Me.BindComponents(Level)
                        For Each Legame As Binding In Controllo.DataBindings
                            Legame.ReadValue()
                        Next
                    Next
                Next

        End Select

        Me.ListGrid.Enabled = True
        Me.DisableDataEntry()
        Me.CmdToolBar.Visible = True
        Me.ConfToolBar.Visible = False
        Me.CheckTableEmpty()
        Me.prvDataEntryStatus = Operation.READ_RECORD
        RaiseEvent AfterExecDataEntryCommand()
    End Sub

    ''' <summary>
    ''' The level of a new row: the fixed one, the focused detail level, or on a master row what
    ''' the handlers of AmbiguosInsertType choose.
    ''' </summary>
    Private Function InsertLevel() As Integer
        Dim Master As Boolean = True
        Dim Detail As Boolean = False
        Dim LevelName As String = Me.prvRelationName

        If Me.prvInsertLevel >= 0 Then Return Me.prvInsertLevel
        If Me.prvLevelTable(1) Is Nothing Then Return 0
        If Me.FocusedLevel() > 0 Then Return Me.FocusedLevel()
        ' A detail row needs a master row.
        If Me.prvLevelTable(0).RecordCount <= 0 Then Return 0
        RaiseEvent AmbiguosInsertType(Master, Detail, LevelName)
        Return IIf(Detail, 1, 0)
    End Function

    Private Function FocusedLevel() As Integer
        If Me.ListGrid.FocusedView Is Nothing OrElse Me.prvLevelTable(1) Is Nothing Then Return 0
        Return Math.Min(Me.ListGrid.FocusedView.DetailLevel, 1)
    End Function

#End Region

#Region " Gestione Dati DataEntry "

    Private Sub BindLevelComponent(ByVal Level As Integer, ByRef Component As System.Windows.Forms.Control, ByVal PropertyName As String, ByVal ColumnName As String, ByVal Locked As Boolean)
        Dim o As Object

        ' As in SinglePageForm: a control is bound once, gets the data type check and the column
        ' length, and starts read-only.
        If Not Me.BindComponents(Level).Contains(Component) Then
            o = Component
            Me.LevelBindManager(Level).BindColumnToProperty(o, PropertyName, ColumnName)
            Component = o
            AddHandler Component.DataBindings(PropertyName).Parse, AddressOf SinglePageForm.CheckDataType
            Me.BindComponents(Level).Add(Component)

            If (Component.GetType.Equals(GetType(DorleMex.XtraEditors.TextEdit)) Or Component.GetType.Equals(GetType(DorleMex.XtraEditors.ButtonEdit)) Or Component.GetType.Equals(GetType(DorleMex.XtraEditors.SpinEdit)) Or Component.GetType.Equals(GetType(DorleMex.XtraEditors.ComboBox)) Or Component.GetType.Equals(GetType(DorleMex.XtraEditors.MemoEdit))) AndAlso Me.prvLevelTable(Level).MaxLength(ColumnName) > 0 Then
                CObj(Component).Properties.MaxLength = Me.prvLevelTable(Level).MaxLength(ColumnName)
            End If

            o = Component
            SinglePageForm.SetInputComponentReadOnly(o, True)
            Component = o
        End If
        ' Bit 1 of Tag keeps the control read-only.
        If Locked Then Component.Tag = Component.Tag Or 1
    End Sub

    Private Sub EnableDataEntry(ByVal Level As Integer)
        Dim o As Object
        For Each o In Me.BindComponents(Level)
            If (o.Tag And 1) = 0 Then SinglePageForm.SetInputComponentReadOnly(o, False)
        Next
    End Sub

    Private Sub DisableDataEntry()
        Dim Components As ArrayList
        Dim o As Object
        For Each Components In Me.BindComponents
            For Each o In Components
                SinglePageForm.SetInputComponentReadOnly(o, True)
            Next
        Next
    End Sub

    Private Sub CheckTableEmpty()
        Dim ndx As Integer

        ' As in SinglePageForm: only insert stays enabled on an empty master table.
        With Me.CmdToolBar.Buttons
            If Me.prvLevelTable(0).RecordCount <= 0 Then
                For ndx = 1 To .Count - 1
                    If .Item(ndx).Enabled Then .Item(ndx).Enabled = False
                Next
            Else
                For ndx = 1 To .Count - 1
                    If Not .Item(ndx).Enabled Then .Item(ndx).Enabled = True
                Next

                RaiseRowChanged(Me.ListGrid.FocusedView)
            End If
        End With
    End Sub

    Public Sub RefreshWindowState()
        CheckTableEmpty()
    End Sub

#End Region

#Region " Gestione del Validating "

    ''' <summary>As in SinglePageForm: a window that closes validates only its active control, as in .NET.</summary>
    Public Overrides Function ValidateChildren() As Boolean
        Return Validate()
    End Function

    Private Sub ValidateRow(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs)
        ' As in SinglePageForm: a row that fails validation while edited takes the focus back.
        If Me.ValidatingError Then
            Me.ValidatingError = False
            Me.prvBindingManager.SuspendValidation()
            Me.ListGrid.MasterView.FocusedRowHandle = e.PrevFocusedRowHandle
            Me.prvBindingManager.ResumeValidation()
            RaiseEvent RowValidatingError(Me.CurrValidatingError)
        End If
    End Sub

    Private Sub prvBindingManager_RowValidatingError(ByVal e As AppDbValidatingErrorEventArgs) Handles prvBindingManager.RowValidatingError, prvDetailBindingManager.RowValidatingError
        If Me.prvDataEntryStatus = Operation.MODIFY_RECORD Or Me.prvDataEntryStatus = Operation.NEW_RECORD Then
            Me.ValidatingError = True
            Me.CurrValidatingError = e
        End If
    End Sub

#End Region

#Region " Gestione della visualizzazione in ListGrid "

    Private Sub HandleRowChanged()
        RemoveHandler Me.ListGrid.RowChanged, AddressOf Me.ListGrid_RowChanged
        AddHandler Me.ListGrid.RowChanged, AddressOf Me.ListGrid_RowChanged
    End Sub

    Private Sub ListGrid_RowChanged(ByVal sender As Object, ByRef CurrentRow As System.Data.DataRow)
        RaiseRowChanged(sender)
    End Sub

    ''' <summary>
    ''' RowChanged gets the view of the row: a detail view gives CHILD, the master view the state
    ''' of its row.
    ''' </summary>
    Private Sub RaiseRowChanged(ByVal View As DevExpress.XtraGrid.Views.Grid.GridView)
        Dim Type As RowType

        If View.DetailLevel > 0 Then
            Type = RowType.CHILD
        Else
            Select Case Me.ListGrid.RowType
                Case AppComponents.AppGrid.GridRowType.EXPANDABLE
                    Type = RowType.MASTER_EXPANDABLE
                Case AppComponents.AppGrid.GridRowType.EXPANDED
                    Type = RowType.MASTER_EXPANDED
                Case Else
                    Type = RowType.MASTER_UNEXPANDABLE
            End Select
        End If
        RaiseEvent RowChanged(View, Type)
    End Sub

    Private Sub ListGrid_ExpandingDetailView(ByVal e As DevExpress.XtraGrid.ViewOperationEventArgs)
        SetGridOrder(e.View, Me.prvGridOrderList(e.View.DetailLevel))
    End Sub

    Private Sub SetGridOrder(ByVal View As DevExpress.XtraGrid.Views.Grid.GridView, ByVal OrderList As String)
        Dim i As Integer
        Dim cols() As String

        If OrderList = "" Then Return
        cols = Split(OrderList, ",")
        For i = 0 To cols.Length - 1
            View.Columns(cols(i)).SortIndex = i
            View.Columns(cols(i)).SortOrder = DevExpress.XtraGrid.ColumnSortOrder.Ascending
        Next
    End Sub

    Private Sub SetGridEditable(ByVal Value As Boolean)
        Dim Views As New ArrayList
        Dim View As DevExpress.XtraGrid.Views.Grid.GridView

        Views.Add(Me.ListGrid.GridView2)
        If Me.prvRelationName <> "" Then Views.Add(Me.ListGrid.ChildView(Me.prvRelationName))
        ' Flag 16 of BehaviorOptions edits the cells in place.
        For Each View In Views
            If Value Then
                View.BehaviorOptions = View.BehaviorOptions Or CType(16, DevExpress.XtraGrid.Views.Grid.BehaviorOptionsFlags)
            Else
                View.BehaviorOptions = View.BehaviorOptions And Not CType(16, DevExpress.XtraGrid.Views.Grid.BehaviorOptionsFlags)
            End If
        Next
    End Sub

#End Region

#Region " Gestione della Toolbar "

    Protected Sub DisableCommandBar()
        DisableCommandBar(0, Me.CmdToolBar.Buttons.Count - 1)
    End Sub

    ''' <summary>
    ''' Both indices are inclusive.
    ''' </summary>
    Protected Sub DisableCommandBar(ByVal FromIndex As Integer, ByVal ToIndex As Integer)
        Dim i As Integer
        For i = FromIndex To ToIndex
            Me.CmdToolBar.Buttons(i).Enabled = False
        Next
    End Sub

    Public Function AddToolBarButton(ByVal Style As ToolBarButtonStyle, Optional ByVal Text As String = "", Optional ByVal Image As System.Drawing.Image = Nothing) As ToolBarButton
        Dim Button As New ToolBarButton

        Button.Style = Style
        Button.Text = Text
        If Not Image Is Nothing Then
            Me.ImageList1.Images.Add(Image)
            Button.ImageIndex = Me.ImageList1.Images.Count - 1
        End If
        Me.CmdToolBar.Buttons.Add(Button)
        Return Button
    End Function

    Public Function AddDropDownButton(ByVal Text As String, ByVal Image As System.Drawing.Image, ByVal DropDownMenu As System.Windows.Forms.ContextMenu) As ToolBarButton
        Dim Button As ToolBarButton = AddToolBarButton(ToolBarButtonStyle.DropDownButton, Text, Image)
        Button.DropDownMenu = DropDownMenu
        Return Button
    End Function

    Public Sub SetDropDownButton(ByVal Index As Integer, ByVal DropDownMenu As System.Windows.Forms.ContextMenu)
        Me.CmdToolBar.Buttons(Index).Style = ToolBarButtonStyle.DropDownButton
        Me.CmdToolBar.Buttons(Index).DropDownMenu = DropDownMenu
    End Sub

#End Region

End Class
