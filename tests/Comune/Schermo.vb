''' <summary>
''' What a user does on a window: the program's members that a window keeps to itself are reached
''' by name, a toolbar button is pressed as a click on it raises ButtonClick, and a modal window
''' is handled by a timer once it is shown.
''' </summary>
Friend Module Schermo
    Private Const Tutti As Reflection.BindingFlags = Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance

    ''' <summary>A field or property of the object, public or not, declared by its class or a base.</summary>
    Public Function Membro(ByVal Oggetto As Object, ByVal Nome As String) As Object
        Dim T As Type = Oggetto.GetType
        Do While T IsNot Nothing
            Dim P As Reflection.PropertyInfo = T.GetProperty(Nome, Tutti Or Reflection.BindingFlags.DeclaredOnly)
            If P IsNot Nothing AndAlso P.GetIndexParameters.Length = 0 Then Return P.GetValue(Oggetto, Nothing)
            Dim F As Reflection.FieldInfo = T.GetField(Nome, Tutti Or Reflection.BindingFlags.DeclaredOnly)
            If F IsNot Nothing Then Return F.GetValue(Oggetto)
            T = T.BaseType
        Loop
        Throw New MissingMemberException(Oggetto.GetType.Name, Nome)
    End Function

    ''' <summary>Presses a button of a toolbar of the window.</summary>
    Public Sub Premi(ByVal Finestra As Form, ByVal Barra As String, ByVal Pulsante As ToolBarButton)
        Dim Tb As ToolBar = Membro(Finestra, Barra)
        GetType(ToolBar).GetMethod("OnButtonClick", Tutti).Invoke(Tb, {New ToolBarButtonClickEventArgs(Pulsante)})
        Attendi()
    End Sub

    ''' <summary>Clicks a menu item.</summary>
    Public Sub Clicca(ByVal Voce As MenuItem)
        Voce.PerformClick()
        Attendi()
    End Sub

    ''' <summary>Lets the window handle what is pending.</summary>
    Public Sub Attendi()
        For i As Integer = 1 To 5
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Next
    End Sub

    ''' <summary>
    ''' Once a window of type T is shown, runs Azione on it (on the user's behalf) and closes it
    ''' unless Azione has closed it.
    ''' </summary>
    Public Sub QuandoAperta(Of T As Form)(ByVal Azione As Action(Of T))
        Dim Timer As New Timer With {.Interval = 50}
        AddHandler Timer.Tick, Sub()
                                   For Each F As Form In New ArrayList(Application.OpenForms)
                                       If TypeOf F Is T AndAlso F.Visible Then
                                           Timer.Stop()
                                           Attendi()
                                           Azione(CType(F, T))
                                           If Not F.IsDisposed AndAlso F.Visible Then F.Close()
                                           Exit For
                                       End If
                                   Next
                               End Sub
        Timer.Start()
    End Sub

    ''' <summary>Answers the next message box the code shows and keeps its text.</summary>
    Public Function RispondiAlMessaggio(ByVal Risposta As DialogResult) As Text.StringBuilder
        Dim Testo As New Text.StringBuilder
        Dim Timer As New Timer With {.Interval = 50}
        AddHandler Timer.Tick, Sub()
                                   For Each F As Form In New ArrayList(Application.OpenForms)
                                       If F.Modal AndAlso F.GetType.Name.Contains("MessageBox") Then
                                           Timer.Stop()
                                           ' The text is drawn, not held by a control: it is the form's own string field.
                                           For Each Campo As Reflection.FieldInfo In F.GetType.GetFields(Tutti)
                                               If Campo.FieldType Is GetType(String) Then Testo.Append(Campo.GetValue(F)).Append(" ")
                                           Next
                                           F.DialogResult = Risposta
                                       End If
                                   Next
                               End Sub
        Timer.Start()
        Return Testo
    End Function

    ''' <summary>Answers the next message boxes the code shows, one answer each in turn, and keeps their texts.</summary>
    Public Function RispondiAiMessaggi(ByVal ParamArray Risposte() As DialogResult) As List(Of String)
        Dim Testi As New List(Of String)
        Dim Timer As New Timer With {.Interval = 50}
        Dim Ultima As Form = Nothing
        AddHandler Timer.Tick, Sub()
                                   For Each F As Form In New ArrayList(Application.OpenForms)
                                       If F.Modal AndAlso F.GetType.Name.Contains("MessageBox") AndAlso F IsNot Ultima Then
                                           Ultima = F
                                           Dim Testo As New Text.StringBuilder
                                           For Each Campo As Reflection.FieldInfo In F.GetType.GetFields(Tutti)
                                               If Campo.FieldType Is GetType(String) Then Testo.Append(Campo.GetValue(F)).Append(" ")
                                           Next
                                           Testi.Add(Testo.ToString)
                                           F.DialogResult = Risposte(Testi.Count - 1)
                                           If Testi.Count = Risposte.Length Then Timer.Stop()
                                       End If
                                   Next
                               End Sub
        Timer.Start()
        Return Testi
    End Function

    ''' <summary>Presses the first button of a button editor, as a click on it does.</summary>
    Public Sub PremiPulsante(ByVal Editor As DorleMex.XtraEditors.ButtonEdit)
        GetType(DorleMex.XtraEditors.ButtonEdit).GetMethod("RaiseButtonClick", Tutti).Invoke(Editor, New Object() {0, 0, 0})
        Attendi()
    End Sub

    ''' <summary>
    ''' In a master-detail grid, opens the detail of the row whose Campo is Valore in view Vista and
    ''' returns the detail view it shows.
    ''' </summary>
    Public Function Espandi(ByVal Vista As DevExpress.XtraGrid.Views.Grid.GridView, ByVal Campo As String, ByVal Valore As Object) As DevExpress.XtraGrid.Views.Grid.GridView
        For i As Integer = 0 To Vista.RowCount - 1
            If Vista.GetDataRow(i)(Campo).Equals(Valore) Then
                Vista.SetMasterRowExpanded(i, True)
                Attendi()
                Return Membro(Vista, "expandedDetail")
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>Focuses the row whose Campo is Valore and double-clicks it.</summary>
    Public Sub DoppioClicRiga(ByVal Vista As DevExpress.XtraGrid.Views.Grid.GridView, ByVal Campo As String, ByVal Valore As Object)
        For i As Integer = 0 To Vista.RowCount - 1
            If Vista.GetDataRow(i)(Campo).Equals(Valore) Then Vista.FocusedRowHandle = i
        Next
        GetType(DevExpress.XtraGrid.Views.Grid.GridView).GetMethod("RaiseDoubleClick", Tutti).Invoke(Vista, Nothing)
        Attendi()
    End Sub

    ''' <summary>The MDI main window the program's screens open in.</summary>
    Public Function FinestraPrincipale() As Form
        Dim Main As New Form With {.IsMdiContainer = True, .Width = 1100, .Height = 760}
        Main.Show()
        Return Main
    End Function

    ''' <summary>Double-clicks a view of the grid: 0 the main view, 1 the detail view shown.</summary>
    Public Sub DoppioClic(ByVal Griglia As AppComponents.AppGrid, ByVal Livello As Integer)
        GetType(Control).GetMethod("OnDoubleClick", Tutti).Invoke(Vista(Griglia, Livello), {EventArgs.Empty})
        Attendi()
    End Sub

    ''' <summary>Gives the keyboard focus to a view of the grid, as a click on one of its rows does.</summary>
    Public Sub Focus(ByVal Griglia As AppComponents.AppGrid, ByVal Livello As Integer)
        Griglia.FindForm.ActiveControl = Vista(Griglia, Livello)
        Attendi()
    End Sub

    Public Function Vista(ByVal Griglia As AppComponents.AppGrid, ByVal Livello As Integer) As Control
        Dim Viste As New List(Of Control)
        Dim Trova As Action(Of Control) = Sub(c As Control)
                                              If TypeOf c Is DataGridView Then Viste.Add(c)
                                              For Each Figlio As Control In c.Controls
                                                  Trova(Figlio)
                                              Next
                                          End Sub
        Trova(Griglia)
        Return Viste(Livello)
    End Function

    ''' <summary>
    ''' Enters a value in an editor as a user does: the editor gets the focus and is left when the
    ''' next one is entered or a command is pressed.
    ''' </summary>
    Public Sub Scrivi(ByVal Editor As DorleMex.XtraEditors.BaseEdit, ByVal Valore As Object)
        Editor.FindForm.ActiveControl = Editor
        Editor.EditValue = Valore
        Attendi()
    End Sub
    ''' <summary>
    ''' Once a file dialog is shown, picks the file type Tipo (1 the first of its filter, 0 leaves
    ''' it) and saves or opens the file Percorso, as a user writes its name and presses the button.
    ''' </summary>
    Public Sub QuandoFileDialog(ByVal Percorso As String, Optional ByVal Tipo As Integer = 0)
        Dim Timer As New Timer With {.Interval = 50}
        AddHandler Timer.Tick, Sub()
                                   For Each F As Form In New ArrayList(Application.OpenForms)
                                       If F.GetType.Name = "DialogForm" AndAlso F.Visible Then
                                           Timer.Stop()
                                           Attendi()
                                           Dim Caselle As New List(Of ComboBox)
                                           Dim Pulsanti As New List(Of Button)
                                           For Each c As Control In F.Controls
                                               If c.GetType Is GetType(ComboBox) Then Caselle.Add(c)
                                               If TypeOf c Is Button Then Pulsanti.Add(c)
                                           Next
                                           If Tipo > 0 Then Caselle(0).SelectedIndex = Tipo - 1
                                           Caselle(1).Text = Percorso
                                           Pulsanti(1).PerformClick()
                                           Exit For
                                       End If
                                   Next
                               End Sub
        Timer.Start()
    End Sub

    ''' <summary>Clicks a cell of a view of the grid: a check cell is ticked or cleared by the click.</summary>
    Public Sub ClicCella(ByVal Griglia As AppComponents.AppGrid, ByVal Livello As Integer, ByVal Riga As Integer, ByVal Campo As String)
        Dim Dgv As DataGridView = Vista(Griglia, Livello)
        GetType(DataGridView).GetMethod("OnCellClick", Tutti).Invoke(Dgv, {New DataGridViewCellEventArgs(Dgv.Columns(Campo).Index, Riga)})
        Attendi()
    End Sub
End Module
