''' <summary>
''' Answers the next message box the code shows, as a user would.
''' </summary>
Friend Module Dialogs
    Public Sub AnswerNextMessageBox(ByVal Answer As DialogResult)
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each f As Form In New ArrayList(Application.OpenForms)
                                   If f.Modal AndAlso f.GetType.Name.Contains("MessageBox") Then
                                       t.Stop()
                                       f.DialogResult = Answer
                                   End If
                               Next
                           End Sub
        t.Start()
    End Sub

    ''' <summary>
    ''' Clicks a button of a window once the window is shown and waits for the user.
    ''' </summary>
    Public Sub ClickWhenShown(ByVal Button As Button)
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               If Button.FindForm.Visible Then
                                   t.Stop()
                                   Button.PerformClick()
                               End If
                           End Sub
        t.Start()
    End Sub

    ''' <summary>
    ''' Enters a value in an editor as a user does: the editor gets the focus and is left when the
    ''' next one is entered or a command is clicked.
    ''' </summary>
    Public Sub Type(ByVal Editor As DorleMex.XtraEditors.BaseEdit, ByVal Value As Object)
        Editor.FindForm.ActiveControl = Editor
        Editor.EditValue = Value
    End Sub

    ''' <summary>
    ''' Gives the keyboard focus to a view of the grid, as a click on one of its rows does: the
    ''' main view is the first grid control inside the grid, a detail view the next.
    ''' </summary>
    Public Sub FocusView(ByVal Grid As AppComponents.AppGrid, ByVal Level As Integer)
        Grid.FindForm.ActiveControl = ViewControl(Grid, Level)
    End Sub

    ''' <summary>
    ''' Double-clicks a view of the grid.
    ''' </summary>
    Public Sub DoubleClick(ByVal Grid As AppComponents.AppGrid, ByVal Level As Integer)
        GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(ViewControl(Grid, Level), {EventArgs.Empty})
    End Sub

    Private Function ViewControl(ByVal Grid As AppComponents.AppGrid, ByVal Level As Integer) As Control
        Dim Views As New List(Of Control)
        Dim Find As Action(Of Control) = Sub(c As Control)
                                             If TypeOf c Is DataGridView Then Views.Add(c)
                                             For Each child As Control In c.Controls
                                                 Find(child)
                                             Next
                                         End Sub
        Find(Grid)
        Return Views(Level)
    End Function
End Module
