Imports System.Reflection

''' <summary>
''' Drives the windows as a user does: the commands of the toolbars, values typed in the editors,
''' the answers to the message boxes and dialogs the code opens.
''' </summary>
Friend Module Finestre

    ''' <summary>
    ''' Clicks the button of the command toolbar (Inserisci, Modifica, Elimina or one the window
    ''' adds) or of the confirm toolbar (Conferma, Annulla) with that text.
    ''' </summary>
    Public Sub Clicca(ByVal Finestra As Form, ByVal Testo As String)
        For Each Nome As String In New String() {"CmdToolBar", "ConfToolBar"}
            Dim Barra As ToolBar = Campo(Finestra, Nome)
            For Each Bottone As ToolBarButton In Barra.Buttons
                If Bottone.Text = Testo Then
                    Dim Gestore As MethodInfo = Nothing
                    Dim Tipo As Type = Finestra.GetType
                    Do While Gestore Is Nothing AndAlso Tipo IsNot Nothing
                        Gestore = Tipo.GetMethod(Nome & "_ButtonClick", BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.DeclaredOnly)
                        Tipo = Tipo.BaseType
                    Loop
                    Gestore.Invoke(Finestra, New Object() {Barra, New ToolBarButtonClickEventArgs(Bottone)})
                    Application.DoEvents()
                    Return
                End If
            Next
        Next
        Throw New ArgumentException("Nessun bottone " & Testo)
    End Sub

    ''' <summary>
    ''' Lets the windows work (paint, timers) for a while.
    ''' </summary>
    Public Sub Attendi(ByVal Millisecondi As Integer)
        Dim Fine As Date = Now.AddMilliseconds(Millisecondi)
        Do While Now < Fine
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>
    ''' Runs a handler of the window as its event does (a button of an editor, an item of a menu).
    ''' </summary>
    Public Sub Invoca(ByVal Finestra As Form, ByVal Gestore As String, ByVal ParamArray Argomenti() As Object)
        Dim Tipo As Type = Finestra.GetType
        Do While Tipo IsNot Nothing
            Dim Metodo As MethodInfo = Tipo.GetMethod(Gestore, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.DeclaredOnly)
            If Metodo IsNot Nothing Then
                Metodo.Invoke(Finestra, Argomenti)
                Application.DoEvents()
                Return
            End If
            Tipo = Tipo.BaseType
        Loop
        Throw New ArgumentException("Nessun metodo " & Gestore)
    End Sub

    ''' <summary>
    ''' A field of the window or of one of its base classes, whatever its access.
    ''' </summary>
    Public Function Campo(ByVal Oggetto As Object, ByVal Nome As String) As Object
        Dim Tipo As Type = Oggetto.GetType
        Do While Tipo IsNot Nothing
            Dim Info As FieldInfo = Tipo.GetField(Nome, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.DeclaredOnly)
            If Info IsNot Nothing Then Return Info.GetValue(Oggetto)
            Dim Prop As PropertyInfo = Tipo.GetProperty(Nome, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.DeclaredOnly)
            If Prop IsNot Nothing Then Return Prop.GetValue(Oggetto, Nothing)
            Tipo = Tipo.BaseType
        Loop
        Throw New ArgumentException("Nessun campo " & Nome)
    End Function

    ''' <summary>
    ''' Enters a value in an editor: the editor gets the focus and is left when the next one is
    ''' entered or a command is clicked.
    ''' </summary>
    Public Sub Scrivi(ByVal Editor As DorleMex.XtraEditors.BaseEdit, ByVal Valore As Object)
        Editor.FindForm.ActiveControl = Editor
        Editor.EditValue = Valore
        ' Leaving the editor writes the value in the row.
        For Each Legame As Binding In Editor.DataBindings
            Legame.WriteValue()
        Next
    End Sub

    ''' <summary>
    ''' Enters a value in the editor of the window with that name.
    ''' </summary>
    Public Sub Scrivi(ByVal Finestra As Form, ByVal Editor As String, ByVal Valore As Object)
        Scrivi(CType(Campo(Finestra, Editor), DorleMex.XtraEditors.BaseEdit), Valore)
    End Sub

    ''' <summary>
    ''' Runs Azione on the next modal window whose type name contains Tipo (a message box, a
    ''' dialog) once it is shown.
    ''' </summary>
    Public Sub AlProssimo(ByVal Tipo As String, ByVal Azione As Action(Of Form))
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each f As Form In New ArrayList(Application.OpenForms)
                                   If f.Modal AndAlso f.Visible AndAlso f.GetType.Name.Contains(Tipo) Then
                                       t.Stop()
                                       Azione(f)
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
    End Sub

    ''' <summary>
    ''' Answers the next message box, as a user would, and keeps its text.
    ''' </summary>
    Public Sub Rispondi(ByVal Risposta As DialogResult, Optional ByVal Testi As List(Of String) = Nothing)
        AlProssimo("MessageBox", Sub(f As Form)
                                     If Testi IsNot Nothing Then Testi.Add(TestoDi(f))
                                     f.DialogResult = Risposta
                                 End Sub)
    End Sub

    ''' <summary>
    ''' The message boxes no test answered, closed after a few seconds so that a run never waits
    ''' for a user; each one's text is kept.
    ''' </summary>
    Public ReadOnly Inattesi As New List(Of String)
    Public ReadOnly Eccezioni As New List(Of Exception)
    Private Sorvegliante As Timer
    Private ReadOnly Visti As New Dictionary(Of Form, Integer)

    Public Sub Sorveglia()
        Eccezioni.Clear()
        AddHandler Application.ThreadException, AddressOf Eccezione
        Sorvegliante = New Timer With {.Interval = 1000}
        AddHandler Sorvegliante.Tick, Sub()
                                          For Each f As Form In New ArrayList(Application.OpenForms)
                                              If f.Modal AndAlso f.Visible AndAlso f.GetType.Name.Contains("MessageBox") Then
                                                  Visti(f) = If(Visti.ContainsKey(f), Visti(f), 0) + 1
                                                  If Visti(f) >= 4 Then
                                                      Inattesi.Add(TestoDi(f))
                                                      Visti.Remove(f)
                                                      f.DialogResult = DialogResult.OK
                                                  End If
                                              End If
                                          Next
                                      End Sub
        Sorvegliante.Start()
    End Sub

    Private Sub Eccezione(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
        Eccezioni.Add(e.Exception)
    End Sub

    Public Sub FineSorveglianza()
        RemoveHandler Application.ThreadException, AddressOf Eccezione
        Sorvegliante.Stop()
        Visti.Clear()
    End Sub

    ''' <summary>
    ''' Answers the next message boxes in turn with the answers given, keeping their texts.
    ''' </summary>
    Public Sub RispondiInOrdine(ByVal Testi As List(Of String), ByVal ParamArray Risposte() As DialogResult)
        Dim Prossima As Integer = 0
        Dim Gestite As New List(Of Form)
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each f As Form In New ArrayList(Application.OpenForms)
                                   If f.Modal AndAlso f.Visible AndAlso f.GetType.Name.Contains("MessageBox") AndAlso Not Gestite.Contains(f) Then
                                       Gestite.Add(f)
                                       Testi.Add(TestoDi(f))
                                       f.DialogResult = Risposte(Prossima)
                                       Prossima += 1
                                       If Prossima = Risposte.Length Then t.Stop()
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
    End Sub

    ''' <summary>
    ''' The text of the labels of a window, joined.
    ''' </summary>
    Public Function TestoDi(ByVal Finestra As Control) As String
        Dim Testo As String = ""
        ' A message box draws its text itself.
        Dim Campo As Reflection.FieldInfo = Finestra.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If Campo IsNot Nothing Then Return CStr(Campo.GetValue(Finestra))
        For Each c As Control In Finestra.Controls
            Testo &= c.Text & " " & TestoDi(c)
        Next
        Return Testo
    End Function

    ''' <summary>
    ''' The open MDI child of the main window of that type, the last one opened.
    ''' </summary>
    Public Function Figlia(Of T As Form)(ByVal Principale As Form) As T
        Return Principale.MdiChildren.OfType(Of T).LastOrDefault
    End Function

End Module
