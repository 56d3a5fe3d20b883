''' <summary>
''' What a user does on the screens: clicks toolbar buttons and bar items, enters values, answers
''' the message boxes and dialogs the code shows.
''' </summary>
Friend Module Utente

    ''' <summary>
    ''' Clicks the button with the caption Testo on one of the form's toolbars (those of a data-entry
    ''' window: Inserisci, Modifica, Elimina and the added ones; Conferma, Annulla).
    ''' </summary>
    Public Sub Clicca(ByVal Finestra As Form, ByVal Testo As String)
        For Each Barra As ToolBar In Controlli(Of ToolBar)(Finestra)
            For Each Pulsante As ToolBarButton In Barra.Buttons
                If Pulsante.Text = Testo Then
                    GetType(ToolBar).GetMethod("OnButtonClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Barra, {New ToolBarButtonClickEventArgs(Pulsante)})
                    Return
                End If
            Next
        Next
        Throw New ArgumentException("Nessun pulsante " & Testo)
    End Sub

    ''' <summary>
    ''' Clicks the first link of a bar item, as a click on it in a menu or a bar does.
    ''' </summary>
    Public Sub Clicca(ByVal Voce As DorleMex.XtraBars.BarItem)
        Dim Link As Object = Voce.Links(0)
        Link.GetType.GetMethod("OnLinkClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Link, Nothing)
    End Sub

    ''' <summary>
    ''' Enters a value in an editor: the editor gets the focus and is left when the next command runs.
    ''' </summary>
    Public Sub Scrivi(ByVal Editor As DorleMex.XtraEditors.BaseEdit, ByVal Valore As Object)
        Editor.FindForm.ActiveControl = Editor
        Editor.EditValue = Valore
    End Sub

    ''' <summary>
    ''' Runs Azione on the next modal window once it shows: a dialog whose type name holds NomeTipo
    ''' (a message box's holds "MessageBox") or whose title begins with it (an input box).
    ''' </summary>
    Public Sub AllaProssima(ByVal NomeTipo As String, ByVal Azione As Action(Of Form), Optional ByVal Escludi As Form = Nothing)
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each f As Form In New ArrayList(Application.OpenForms)
                                   If f IsNot Escludi AndAlso f.Visible AndAlso f.Modal AndAlso (f.GetType.Name.Contains(NomeTipo) OrElse f.Text.StartsWith(NomeTipo)) Then
                                       t.Stop()
                                       Azione(f)
                                       Return
                                   End If
                               Next
                           End Sub
        t.Start()
    End Sub

    ''' <summary>
    ''' Writes the file name Percorso in the next file dialog (Mono's) and presses its Salva or Apri button.
    ''' </summary>
    Public Sub ScegliFile(ByVal Percorso As String)
        AllaProssima("DialogForm", Sub(f)
                                       f.Controls.OfType(Of ComboBox)().Where(Function(c) c.GetType Is GetType(ComboBox))(1).Text = Percorso
                                       f.Controls.OfType(Of Button)()(1).PerformClick()
                                   End Sub)
    End Sub

    ''' <summary>
    ''' The text a message box shows (Mono's message box paints it, in its field msgbox_text).
    ''' </summary>
    Public Function TestoMessaggio(ByVal Messaggio As Form) As String
        Dim Campo As Reflection.FieldInfo = Messaggio.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If Campo Is Nothing Then Return ""
        Return CStr(Campo.GetValue(Messaggio))
    End Function

    ''' <summary>
    ''' Answers the next message boxes the code shows, one answer each, in turn.
    ''' </summary>
    Public Sub Rispondi(ByVal ParamArray Risposte() As DialogResult)
        Rispondi(Nothing, Risposte)
    End Sub

    Private Sub Rispondi(ByVal Precedente As Form, ByVal Risposte() As DialogResult)
        If Risposte.Length = 0 Then Return
        AllaProssima("MessageBox", Sub(f)
                                       Dim Altre(Risposte.Length - 2) As DialogResult
                                       Array.Copy(Risposte, 1, Altre, 0, Altre.Length)
                                       f.DialogResult = Risposte(0)
                                       Rispondi(f, Altre)
                                   End Sub, Precedente)
    End Sub

    ''' <summary>
    ''' The control named Nome on the window.
    ''' </summary>
    Public Function Campo(Of T As Control)(ByVal Finestra As Control, ByVal Nome As String) As T
        Return Controlli(Of T)(Finestra).Find(Function(c) c.Name = Nome)
    End Function

    Public Function Controlli(Of T As Control)(ByVal Radice As Control) As List(Of T)
        Dim Trovati As New List(Of T)
        For Each c As Control In Radice.Controls
            If TypeOf c Is T Then Trovati.Add(CType(c, T))
            Trovati.AddRange(Controlli(Of T)(c))
        Next
        Return Trovati
    End Function

    ''' <summary>
    ''' The item or control a window keeps under the name Nome (its designer field).
    ''' </summary>
    Public Function Voce(Of T)(ByVal Finestra As Object, ByVal Nome As String) As T
        Dim Tipo As Type = Finestra.GetType
        While Tipo IsNot Nothing
            Dim Proprieta As Reflection.PropertyInfo = Tipo.GetProperty(Nome, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.DeclaredOnly)
            If Proprieta IsNot Nothing Then Return CType(Proprieta.GetValue(Finestra), T)
            Dim Campo As Reflection.FieldInfo = Tipo.GetField(Nome, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.DeclaredOnly)
            If Campo IsNot Nothing Then Return CType(Campo.GetValue(Finestra), T)
            Tipo = Tipo.BaseType
        End While
        Throw New ArgumentException("Nessuna voce " & Nome)
    End Function

    ''' <summary>
    ''' Double-clicks the focused row of a view of the grid (the main view, or the detail view of that
    ''' level), as a user picks a line of a list.
    ''' </summary>
    Public Sub DoppioClic(ByVal Griglia As AppComponents.AppGrid, Optional ByVal Livello As Integer = 0)
        Dim Vista As DataGridView = Controlli(Of DataGridView)(Griglia)(Livello)
        GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Vista, {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Gives the windows time to handle their messages.
    ''' </summary>
    Public Sub Attendi()
        For i As Integer = 1 To 5
            Application.DoEvents()
        Next
    End Sub
End Module
