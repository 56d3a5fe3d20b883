''' <summary>
''' The attribute definitions kept the way the screens of 001 keep a 003 table: the list beside a
''' data panel with one editor per column.
''' </summary>
Friend Class AttributiForm
    Inherits SinglePageForm

    ''' <summary>
    ''' Created in the constructor over the "Attributi" table of the given connection, and made the
    ''' form's DataSource on Load.
    ''' </summary>
    Public ReadOnly Attributi As AppDBBaseClass.Attributi
    ''' <summary>
    ''' Each editor is bound on Load, through EditValue, to the column with its own name.
    ''' </summary>
    Public ReadOnly Codice As New DorleMex.XtraEditors.TextEdit
    Public ReadOnly CodInterno As New DorleMex.XtraEditors.TextEdit
    Public ReadOnly Descrizione As New DorleMex.XtraEditors.TextEdit
    Public ReadOnly Tipo As New DorleMex.XtraEditors.TextEdit

    ''' <summary>
    ''' What the handler of BeforeUpdate answers.
    ''' </summary>
    Public CancelUpdate As Boolean
    ''' <summary>
    ''' The after-save, after-delete and error events in the order they fire, so tests can compare
    ''' the whole list; BeforeUpdate is not recorded.
    ''' </summary>
    Public Events As New List(Of String)

    Public Sub New(ByVal Conn As AppDbConnection)
        Attributi = New AppDBBaseClass.Attributi(Conn, "Attributi")
        ' The editors are stacked 28 pixels apart from y=8: Codice at 8, CodInterno at 36,
        ' Descrizione at 64, Tipo at 92.
        Dim y As Integer = 8
        For Each Editor As Control In New Control() {Codice, CodInterno, Descrizione, Tipo}
            Editor.Location = New Point(8, y)
            y += 28
            DataEntryPanel.Controls.Add(Editor)
        Next
    End Sub

    Private Sub AttributiForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' The data source is set before the bindings that name its columns.
        DataSource = Attributi
        BindComponent(Codice, "EditValue", "Codice")
        BindComponent(CodInterno, "EditValue", "CodInterno")
        BindComponent(Descrizione, "EditValue", "Descrizione")
        BindComponent(Tipo, "EditValue", "Tipo")
    End Sub

    Private Sub AttributiForm_BeforeUpdate(ByRef Cancel As Boolean) Handles Me.BeforeUpdate
        ' Cancel is ByRef, so the value set here reaches the code that raised the event; True
        ' stops the save.
        Cancel = CancelUpdate
    End Sub

    Private Sub AttributiForm_AfterUpdate() Handles Me.AfterUpdate
        Events.Add("AfterUpdate")
    End Sub

    Private Sub AttributiForm_AfterDelete(ByVal Cancel As Boolean) Handles Me.AfterDelete
        ' Cancel is joined as text, giving entries such as "AfterDelete False".
        Events.Add("AfterDelete " & Cancel)
    End Sub

    Private Sub AttributiForm_RowValidatingError(ByVal e As AppDbValidatingErrorEventArgs) Handles Me.RowValidatingError
        ' The error code follows the event name, e.g. "RowValidatingError 1" for the check that
        ' refuses an empty description.
        Events.Add("RowValidatingError " & e.ErrorCode)
    End Sub

    Private Sub AttributiForm_RowIndexViolatedError() Handles Me.RowIndexViolatedError
        Events.Add("RowIndexViolatedError")
    End Sub

    ''' <summary>
    ''' Lets a test run a toolbar command by setting the data-entry status directly; Status reads
    ''' the resulting status back.
    ''' </summary>
    Public Sub Command(ByVal Status As SinglePageForm.Operation)
        SetDataEntryStatus(Status)
    End Sub

    Public ReadOnly Property Status() As SinglePageForm.Operation
        Get
            Return DataEntryStatus
        End Get
    End Property
End Class
