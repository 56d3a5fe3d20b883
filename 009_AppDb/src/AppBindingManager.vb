' Binds an AppDbTable's internal DataTable to Windows Forms controls through a DataView and the
' binding manager the form's BindingContext returns for that view. Each move of that manager is
' mirrored into the table's own current row, and a check on the row being left is raised as
' RowValidatingError. That result is then reported to the bound component through RowValidating. A
' detail manager adds the master and child tables to one DataSet and a relation built from
' MasterFields and ChildFields, which must be set before BindToComponent is called with
' IsChildDataSource. Update pushes changed control values into the row, validates it, ends the
' edit and writes the table.
Option Explicit On


Imports Microsoft.Data.Odbc
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

''' <summary>
''' Zero is nothing_selected, so a variable of this type that was never assigned reads as no
''' provider.
''' </summary>
Public Enum ProviderSupported
	nothing_selected = 0
	OLEDB = 1
	MSSQL = 2
	MSDE = 3
	ODBC = 4
End Enum

''' <summary>
''' What a grid-like component offers so a manager can hand it a view, learn which row it moved to
''' and answer its validation question.
''' </summary>
Public Interface IAppBindingManagerManageable
	Delegate Sub RowChangedEventHandler(ByVal sender As Object, ByRef CurrentRow As DataRow)
	Event RowChanged As RowChangedEventHandler
	''' <summary>
	''' A handler sets ValidatingError; AppBindingManager sets it to the result of its last row
	''' check.
	''' </summary>
	Delegate Sub RowValidatingEventHandler(ByRef sender As Object, ByRef ValidatingError As Boolean)
	Event RowValidating As RowValidatingEventHandler
	Property DataSource() As Object
	''' <summary>
	''' Keyed by relation name: a detail manager hands its view to the master component under its
	''' own relation name.
	''' </summary>
	Default Property DetailDataSource(ByVal RelationName As String) As Object
End Interface

Public Class AppBindingManager
	''' <summary>
	''' Also hooked by AddHandler to PositionChanged, so every move of the view's position reaches
	''' SyncRow.
	''' </summary>
	Private WithEvents prvBindingManager As System.Windows.Forms.BindingManagerBase
	Private prvCurrTable As DataTable
	''' <summary>
	''' Controls bind to this view, not to the table, so positions follow the view's sort and not
	''' the table's row order.
	''' </summary>
	Private prvTableDataView As DataView
	Private prvAppDbTableObj As AppDbTable
	Private prvMasterAppDbTableObj As AppDbTable
	''' <summary>
	''' Cleared by SuspendValidation; while False, SyncRow moves the table's row without checking
	''' the row being left.
	''' </summary>
	Private IsValidationActive As Boolean = True

	''' <summary>
	''' Filled from names by MasterFields and ChildFields and used in pairs by the relation, so both
	''' arrays need the same length.
	''' </summary>
	Private prvMasterFields() As DataColumn
	Private prvChildFields() As DataColumn
	Private prvDataSet As DataSet
	Private prvRelationName As String

	Private MasterComponent As IAppBindingManagerManageable

	''' <summary>
	''' Set by SyncRow on each move and read back by RowValidating, so it describes only the latest
	''' move.
	''' </summary>
	Private prvValidationError As Boolean = False

	Public Event RowValidatingError(ByVal e As AppDbValidatingErrorEventArgs)

	''' <summary>
	''' The BindingContext indexer returns the manager for the given source object; because the view
	''' is new, this manager serves only this view.
	''' </summary>
	Public Sub New(ByRef CurrentBindingContext As BindingContext, ByRef AppDbTableObj As AppDbTable)
		prvCurrTable = AppDbTableObj.GetIntDataTable
		prvTableDataView = New DataView(prvCurrTable)
		prvBindingManager = CurrentBindingContext(prvTableDataView)
		prvAppDbTableObj = AppDbTableObj
		AddHandler prvBindingManager.PositionChanged, AddressOf Me.SyncRow
	End Sub


	''' <summary>
	''' The relation is not created here but in BindToComponent with IsChildDataSource True, after
	''' MasterFields and ChildFields are set.
	''' </summary>
	Public Sub New(ByRef CurrentBindingContext As BindingContext, ByRef AppDbTableObj As AppDbTable, ByRef MasterAppDbTableObj As AppDbTable, ByVal RelationName As String)
		prvCurrTable = AppDbTableObj.GetIntDataTable
		prvTableDataView = New DataView(prvCurrTable)
		prvBindingManager = CurrentBindingContext(prvTableDataView)
		prvAppDbTableObj = AppDbTableObj
		AddHandler prvBindingManager.PositionChanged, AddressOf Me.SyncRow
		prvMasterAppDbTableObj = MasterAppDbTableObj
		' A relation can only link tables of one DataSet, so the master's set is reused when it
		' has one.
		If prvMasterAppDbTableObj.GetIntDataTable.DataSet Is Nothing Then
			prvDataSet = New DataSet
		Else
			prvDataSet = prvMasterAppDbTableObj.GetIntDataTable.DataSet
		End If
		prvRelationName = RelationName
	End Sub

	''' <summary>
	''' Binds one property of a control to a column so that only values that changed reach the row:
	''' Format records what was shown, Parse swaps unchanged values for the row's own, and a
	''' property-changed event marks the binding as modified.
	''' </summary>
	Public Function BindColumnToProperty(ByRef Component As Object, ByVal PropertyName As String, ByVal ColumnName As String)
		Dim Legame As New Binding(PropertyName, prvTableDataView, ColumnName)
		AddHandler Legame.Format, AddressOf Me.ValoreMostrato
		AddHandler Legame.Parse, AddressOf Me.ValoreScritto
		' For PropertyName "Text" this looks up a "TextChanged" event; controls without such an
		' event rely on the text comparison in Modificato alone.
		Dim Evento As System.Reflection.EventInfo = Component.GetType.GetEvent(PropertyName & "Changed")
		' Once a change is seen the flag stays until the next Format, so setting the control back
		' to the shown value still counts as modified.
		If Not Evento Is Nothing Then Evento.AddEventHandler(Component, New EventHandler(Sub(s As Object, a As EventArgs) If Modificato(Legame) Then prvModificati(Legame) = True))
		Component.DataBindings.Add(Legame)
	End Function

	' The value each bound control was last given by the row, as text, and the controls changed
	' since (a value set by the code or typed, even when set back). Only those are written into the
	' row, as .NET pulls only modified bindings: a field the code set on the row is not overwritten by
	' a control left as it was, and an untouched field keeps its NULL. Mono writes every control it
	' validates: for the others the row's own value is written back.
	Private prvMostrati As New Hashtable
	Private prvModificati As New Hashtable

	''' <summary>
	''' Runs on each Format, when a row value goes to the control; e.Value is left as it is, so the
	''' display is not altered.
	''' </summary>
	Private Sub ValoreMostrato(ByVal sender As Object, ByVal e As ConvertEventArgs)
		prvMostrati(sender) = Testo(e.Value)
		prvModificati.Remove(sender)
	End Sub

	''' <summary>
	''' Runs on Parse; for an unchanged binding the control's value is replaced by the current row's
	''' field, so the write leaves the field as it was.
	''' </summary>
	Private Sub ValoreScritto(ByVal sender As Object, ByVal e As ConvertEventArgs)
		If Not Modificato(sender) Then e.Value = sender.BindingManagerBase.Current(sender.BindingMemberInfo.BindingField)
	End Sub

	''' <summary>
	''' Modified when flagged, never formatted, or when the property's text differs from the shown
	''' text: shown "" for a NULL field and control text "" is unchanged, while control text "5" is
	''' modified.
	''' </summary>
	Private Function Modificato(ByVal Legame As Binding) As Boolean
		Return prvModificati.Contains(Legame) OrElse Not prvMostrati.Contains(Legame) OrElse Testo(Legame.Control.GetType.GetProperty(Legame.PropertyName).GetValue(Legame.Control, Nothing)) <> prvMostrati(Legame)
	End Function

	''' <summary>
	''' Nothing and DBNull both become "", so an empty control matches a NULL field and is not taken
	''' as a change.
	''' </summary>
	Private Shared Function Testo(ByVal Valore As Object) As String
		If Valore Is Nothing OrElse IsDBNull(Valore) Then Return ""
		Return Valore.ToString
	End Function

	''' <summary>
	''' Master binding: the component gets the view as its DataSource and asks this manager about
	''' validation.
	''' </summary>
	Public Function BindToComponent(ByRef Component As IAppBindingManagerManageable)
		Component.DataSource = prvTableDataView
		AddHandler Component.RowValidating, AddressOf Me.RowValidating
		MasterComponent = Component
	End Function

	''' <summary>
	''' Detail binding: both tables join the DataSet if no table of that name is already there, then
	''' the named relation is added over MasterFields and ChildFields, creating constraints when
	''' ActivateConstraints is True.
	''' </summary>
	Public Function BindToComponent(ByRef Component As IAppBindingManagerManageable, ByVal IsChildDataSource As Boolean, ByVal ActivateConstraints As Boolean)
		If IsChildDataSource Then
			If Not prvDataSet.Tables.Contains(prvMasterAppDbTableObj.GetIntDataTable.TableName) Then
				prvDataSet.Tables.Add(prvMasterAppDbTableObj.GetIntDataTable)
			End If
			If Not prvDataSet.Tables.Contains(prvAppDbTableObj.GetIntDataTable.TableName) Then
				prvDataSet.Tables.Add(prvAppDbTableObj.GetIntDataTable)
			End If
			' DataRelationCollection.Add throws when the name is already used, so one relation
			' name can be bound once per DataSet.
			prvDataSet.Relations.Add(prvRelationName, prvMasterFields, prvChildFields, ActivateConstraints)
			Component.DetailDataSource(prvRelationName) = prvTableDataView
			' With Sort empty, the default sort orders the detail view by the table's primary key.
			prvTableDataView.ApplyDefaultSort = True
			' The master's row changes drive CheckDetailSync, which moves the detail view to the
			' matching row.
			AddHandler Component.RowChanged, AddressOf Me.CheckDetailSync
			AddHandler Component.RowValidating, AddressOf Me.RowValidating
			MasterComponent = Component
		Else
			BindToComponent(Component)
		End If
	End Function

	''' <summary>
	''' Same as the three-argument form with constraints turned on.
	''' </summary>
	Public Function BindToComponent(ByRef Component As IAppBindingManagerManageable, ByVal IsChildDataSource As Boolean)
		BindToComponent(Component, IsChildDataSource, True)
	End Function

	Public Property MasterFields() As String()
		Get
		End Get
		Set(ByVal Value As String())
			Dim i As Integer
			' Names are resolved to columns of the master table; a name not found leaves Nothing
			' in the array, which the relation then rejects.
			ReDim prvMasterFields(Value.GetUpperBound(0))
			For i = 0 To Value.GetUpperBound(0)
				prvMasterFields(i) = prvMasterAppDbTableObj.GetIntDataTable.Columns(Value(i))
			Next
		End Set
	End Property

	Public Property ChildFields() As String()
		Get
		End Get
		Set(ByVal Value As String())
			Dim i As Integer
			' Same as MasterFields but against this manager's own table.
			ReDim prvChildFields(Value.GetUpperBound(0))
			For i = 0 To Value.GetUpperBound(0)
				prvChildFields(i) = prvAppDbTableObj.GetIntDataTable.Columns(Value(i))
			Next
		End Set
	End Property

	''' <summary>
	''' The view's sort expression, for example "Name ASC, Id"; Find and FindRows search on these
	''' columns.
	''' </summary>
	Public Property SortFieldList() As String
		Get
			SortFieldList = prvTableDataView.Sort
		End Get
		Set(ByVal Value As String)
			prvTableDataView.Sort = Value
		End Set
	End Property

	Public Property ApplyDefaultSort() As Boolean
		Get
			ApplyDefaultSort = prvTableDataView.ApplyDefaultSort
		End Get
		Set(ByVal Value As Boolean)
			' An explicit sort takes priority over the default one, so the flag is only changed
			' while Sort is empty.
			If prvTableDataView.Sort = "" Then
				prvTableDataView.ApplyDefaultSort = Value
			End If
		End Set
	End Property

	''' <summary>
	''' Deletes the table's current row, then points the table at whatever row the binding manager
	''' now shows, or at Nothing when the list is empty.
	''' </summary>
	Public Function Delete()
		Dim e As System.EventArgs = New System.EventArgs
		prvAppDbTableObj.Delete()
		If prvBindingManager.Count > 0 Then
			prvAppDbTableObj.uncheckedMoveTo(CType(prvBindingManager.Current, DataRowView).Row)
		Else
			prvAppDbTableObj.uncheckedMoveTo(Nothing)
		End If
	End Function

	Public Function Undo()
		Dim e As System.EventArgs = New System.EventArgs

		' Pending edits in the bound row view are discarded first, so the table's undo is not
		' followed by the control values being written again.
		prvBindingManager.CancelCurrentEdit()
		prvAppDbTableObj.Undo()
		If prvBindingManager.Count > 0 Then
			prvAppDbTableObj.uncheckedMoveTo(CType(prvBindingManager.Current, DataRowView).Row)
		Else
			prvAppDbTableObj.uncheckedMoveTo(Nothing)
		End If
	End Function

	''' <summary>
	''' Order matters: controls are pushed into the row, the row is validated, the edit is ended and
	''' then the table is written; on a failed check only RowValidatingError is raised and nothing
	''' is written.
	''' </summary>
	Public Function Update()
		' Pushes values still held in controls into the row before it is checked and written.
		' Mono's EndCurrentEdit does not pull them from the controls first, as .NET's does.
		For Each Legame As Binding In prvBindingManager.Bindings
			If Modificato(Legame) Then Legame.WriteValue()
		Next
		If Not prvAppDbTableObj.Validating Then
			Dim e As New AppDbValidatingErrorEventArgs(prvAppDbTableObj)
			RaiseEvent RowValidatingError(e)
		Else
			Try
				prvBindingManager.EndCurrentEdit()
				prvAppDbTableObj.Update()
			Catch cex As System.Data.ConstraintException
				Throw New AppDbViolatedIndex(cex, prvAppDbTableObj.TableName)
			Catch nonall As System.Data.NoNullAllowedException
				Throw New AppDbNoNullAllowedException(nonall, prvAppDbTableObj.TableName)
			End Try
		End If
	End Function

	Public Function GetNewRow()
		Dim Err As Exception

		Try
			' AddNew appends a row view and moves the position to it, which runs SyncRow for the
			' row being left.
			prvBindingManager.AddNew()
		Catch Err
			MsgBox(Err)
		End Try
		prvAppDbTableObj.uncheckedMoveTo(CType(prvBindingManager.Current, DataRowView).Row)
		' Defaults are loaded into the new row after it becomes the table's current row, and
		' Refresh pushes them to the bound controls.
		If prvAppDbTableObj.LoadDefaultValue Then
			prvAppDbTableObj.LoadDefaultValueFromSchema()
			DirectCast(prvBindingManager, CurrencyManager).Refresh()
		End If
	End Function

	''' <summary>
	''' DataView.Find needs a sort on the key columns; it returns the row's index in the view, or -1
	''' when none matches, and that value is also given to Position.
	''' </summary>
	Public Function Find(ByVal KeyValues() As Object) As Integer
		Dim I As Integer
		I = prvTableDataView.Find(KeyValues)
		prvBindingManager.Position = I
		Find = I
	End Function

	''' <summary>
	''' Returns every row view whose sort columns match the keys, or an empty array.
	''' </summary>
	Public Function FindRows(ByVal KeyValues() As Object) As DataRowView()
		FindRows = prvTableDataView.FindRows(KeyValues)
	End Function

	''' <summary>
	''' Uses the row at the current position, so the list must not be empty and the relation must be
	''' in that row's DataSet.
	''' </summary>
	Public Function GetChildRows(ByVal RelationName As String) As DataRow()
		GetChildRows = CType(prvBindingManager.Current, DataRowView).Row.GetChildRows(RelationName)
	End Function

	Sub SuspendValidation()
		IsValidationActive = False
	End Sub

	Sub ResumeValidation()
		IsValidationActive = True
	End Sub

	''' <summary>
	''' PositionChanged handler: checks the row being left, then makes the newly shown row the
	''' table's current row.
	''' </summary>
	Private Sub SyncRow(ByVal sender As Object, ByVal e As EventArgs)

		prvValidationError = False

		' Validating is asked before uncheckedMoveTo, so it still sees the row being left;
		' moving first would check the newly selected row instead. A change that stays on the
		' table's current row leaves none (Mono's AddNew raises one more on the new row), and so
		' does one while the table has no current row yet (Mono raises one on an empty list).
		If IsValidationActive AndAlso Not prvAppDbTableObj.GetCurrentRow Is Nothing AndAlso Not (prvBindingManager.Position > -1 AndAlso CType(prvBindingManager.Current, DataRowView).Row Is prvAppDbTableObj.GetCurrentRow) AndAlso Not prvAppDbTableObj.Validating Then
			prvValidationError = True
			Dim Ex As New AppDbValidatingErrorEventArgs(prvAppDbTableObj)
			RaiseEvent RowValidatingError(Ex)
		End If

		' Position -1 means the view is empty; the table keeps its current row.
		If prvBindingManager.Position > -1 Then
			prvAppDbTableObj.uncheckedMoveTo(CType(prvBindingManager.Current, DataRowView).Row)
		End If
	End Sub

	''' <summary>
	''' Moves the detail view to the row the master component reports when the reported level is
	''' this relation; the row's key values are looked up in this view.
	''' </summary>
	Private Sub CheckDetailSync(ByVal sender As Object, ByRef CurrentRow As DataRow)
		If sender.levelname = prvRelationName AndAlso Not CurrentRow Is Nothing Then
			Dim I As Integer
			Dim CurrentRowPosition As Integer
			Dim NewRowPosition As Integer
			' One slot per key field, filled in key order, for example two values for a two-column
			' key.
			Dim keys(prvAppDbTableObj.KeyFieldsCount - 1) As Object
			For I = 0 To prvAppDbTableObj.KeyFieldsCount - 1
				keys(I) = CurrentRow(prvAppDbTableObj.KeyFields(I))
			Next I
			' Find needs a sort, so the key field list is used when none is set.
			If prvTableDataView.Sort = "" Then
				prvTableDataView.Sort = prvAppDbTableObj.KeyFieldsList
			End If
			CurrentRowPosition = prvBindingManager.Position
			NewRowPosition = Find(keys)
			' When Find leaves the position unchanged no PositionChanged fires, so SyncRow is run
			' directly to keep the table's row in step.
			If CurrentRowPosition = NewRowPosition Then
				SyncRow(sender, New EventArgs)
			End If
		End If

	End Sub

	''' <summary>
	''' Answers the component with the result of the last SyncRow check.
	''' </summary>
	Private Sub RowValidating(ByRef sender As Object, ByRef ValidatingError As Boolean)
		ValidatingError = prvValidationError
	End Sub

	Public Sub RemoveRowChangedHandler(ByRef Component As IAppBindingManagerManageable)
		RemoveHandler Component.RowChanged, AddressOf Me.CheckDetailSync
	End Sub

End Class

''' <summary>
''' Passed with RowValidatingError; both properties read from the table on each access, not from
''' values taken when the event was raised.
''' </summary>
Public Class AppDbValidatingErrorEventArgs
	Inherits System.EventArgs

	Private prvAppDbObj As AppDbTable

	Public Sub New(ByVal AppDbObj As AppDbTable)
		prvAppDbObj = AppDbObj
	End Sub
	Public ReadOnly Property TableName()
		Get
			TableName = prvAppDbObj.TableName
		End Get
	End Property
	Public ReadOnly Property ErrorCode()
		Get
			ErrorCode = prvAppDbObj.ErrorCode
		End Get
	End Property
End Class

Public Class AppDbLGTable
	Inherits AppDbTable

	Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)
		MyBase.New(DataAdapterConn, Name)
	End Sub

	''' <summary>
	''' Imports the source table's rows and writes them to the database at once.
	''' </summary>
	Public Sub AppendFrom(ByRef SourceTable As AppDbTable)
		MyBase.ImportFrom(SourceTable)
		MyBase.Update()
	End Sub
End Class

Partial Public Class AppDbDataParameterCollection
	Implements System.Data.IDataParameterCollection

	''' <summary>
	''' Parameters are kept in a one-based VB Collection and, when fthCommandObj is set, mirrored
	''' into that command's Parameters at the same zero-based position.
	''' </summary>
	Public Sub New()
		prvCollectionObj = New Collection
	End Sub

	Private Property ParameterItem(ByVal parameterName As String) As Object Implements IDataParameterCollection.Item
		Get
		End Get
		Set(ByVal Value As Object)
		End Set
	End Property

	''' <summary>
	''' The getter scans all parameters and returns the last one whose name matches, or Nothing when
	''' none does; the setter replaces by position and does nothing for an unknown name.
	''' </summary>
	Default Public Property Item(ByVal parameterName As String) As AppDbDataParameter
		Get
			Dim Param As AppDbDataParameter
			For Each Param In prvCollectionObj
				If Param.ParameterName = parameterName Then
					Item = Param
				End If
			Next
		End Get
		Set(ByVal Value As AppDbDataParameter)
			Dim I As Integer = IndexOf(parameterName)
			If I > -1 Then
				Item(I) = Value
			End If
		End Set
	End Property

	''' <summary>
	''' Zero-based index, shifted by one for the one-based Collection.
	''' </summary>
	Default Public Property Item(ByVal index As Integer) As AppDbDataParameter
		Get
			Item = CType(prvCollectionObj(index + 1), AppDbDataParameter)
		End Get
		Set(ByVal Value As AppDbDataParameter)
			prvCollectionObj.Remove(index + 1)
			prvCollectionObj.Add(Value, , , index)
			If Not fthCommandObj Is Nothing Then
				fthCommandObj.Parameters(index) = Value.getIntObj()
			End If
		End Set
	End Property

	''' <summary>
	''' Linear scan comparing ParameterName with the VB = operator.
	''' </summary>
	Public Function Contains(ByVal parameterName As String) As Boolean Implements IDataParameterCollection.Contains
		For Each Param As AppDbDataParameter In prvCollectionObj
			If Param.ParameterName = parameterName Then
				Return True
			End If
		Next
		Return False
	End Function

	''' <summary>
	''' Returns the zero-based position in enumeration order, or -1 when the name is absent.
	''' </summary>
	Public Function IndexOf(ByVal parameterName As String) As Integer Implements IDataParameterCollection.IndexOf
		Dim I As Integer = 0
		For Each Param As AppDbDataParameter In prvCollectionObj
			If Param.ParameterName = parameterName Then
				Return I
			End If
			I += 1
		Next
		Return -1
	End Function

	''' <summary>
	''' Only the first match is removed, from both the Collection and the command's list at the same
	''' position.
	''' </summary>
	Public Sub RemoveAt(ByVal parameterName As String) Implements IDataParameterCollection.RemoveAt
		Dim I As Integer = 0
		Dim Param As AppDbDataParameter
		For Each Param In prvCollectionObj
			If Param.ParameterName = parameterName Then
				prvCollectionObj.Remove(I + 1)
				If Not fthCommandObj Is Nothing Then
					fthCommandObj.Parameters.RemoveAt(I)
				End If
				Exit Sub
			End If
			I += 1
		Next
		I = -1
	End Sub

	Public Function Add(ByVal value As Object) As Integer Implements IList.Add
		prvCollectionObj.Add(value)
		If Not fthCommandObj Is Nothing Then
			fthCommandObj.Parameters.Add(CType(value, AppDbDataParameter).getIntObj())
		End If
	End Function

	Public Function Add(ByVal value As AppDbDataParameter) As Integer
		prvCollectionObj.Add(value)
		If Not fthCommandObj Is Nothing Then
			fthCommandObj.Parameters.Add(value.getIntObj())
		End If
	End Function

	Private Function ContainsValue(ByVal value As Object) As Boolean Implements IList.Contains
	End Function

	''' <summary>
	''' The loop bound is read once, so the first item is removed as many times as there were items.
	''' </summary>
	Public Sub Clear() Implements IList.Clear
		Dim I As Integer
		fthCommandObj.Parameters.Clear()
		For I = 1 To prvCollectionObj.Count
			prvCollectionObj.Remove(1)
		Next
	End Sub

	Private Function IndexOfValue(ByVal value As Object) As Integer Implements IList.IndexOf
	End Function

	Private ReadOnly Property IsFixedSize() As Boolean Implements IList.IsFixedSize
		Get
		End Get
	End Property

	Private ReadOnly Property IsReadOnly() As Boolean Implements IList.IsReadOnly
		Get
		End Get
	End Property

	Private Property ListItem(ByVal index As Integer) As Object Implements IList.Item
		Get
		End Get
		Set(ByVal Value As Object)
		End Set
	End Property

	Private Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) Implements ICollection.CopyTo
	End Sub

	''' <summary>
	''' Counts the Collection only, not the command's Parameters.
	''' </summary>
	Public ReadOnly Property Count() As Integer Implements ICollection.Count
		Get
			Count = prvCollectionObj.Count
		End Get
	End Property

	Private ReadOnly Property SyncRoot() As Object Implements ICollection.SyncRoot
		Get
		End Get
	End Property

	Private Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
	End Function

	Private Sub RemoveAtIndex(ByVal index As Integer) Implements IList.RemoveAt
	End Sub

	Private Sub RemoveValue(ByVal value As Object) Implements IList.Remove
	End Sub

	''' <summary>
	''' Before index+1 in the one-based Collection puts the value at zero-based index; the same
	''' index is used for the command's list.
	''' </summary>
	Public Sub Insert(ByVal index As Integer, ByVal value As Object) Implements IList.Insert
		prvCollectionObj.Add(value, , index + 1)
		If Not fthCommandObj Is Nothing Then
			fthCommandObj.Parameters.Insert(index, CType(value, AppDbDataParameter).getIntObj())
		End If
	End Sub
End Class
