Imports System.Reflection

''' <summary>
''' What a user does on the screens: clicks on the toolbar buttons and menu items, values typed
''' into the editors, answers to the message boxes and file dialogs the code shows.
''' </summary>
Friend Module Utente
    Private Const Tutti As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>
    ''' A field of the screen, whatever its access, looked up from its class up; a WithEvents field
    ''' is read through its property.
    ''' </summary>
    Public Function Campo(ByVal Oggetto As Object, ByVal Nome As String) As Object
        Dim Tipo As Type = Oggetto.GetType
        While Tipo IsNot Nothing
            Dim Info As FieldInfo = Tipo.GetField(Nome, Tutti Or BindingFlags.DeclaredOnly)
            If Info IsNot Nothing Then Return Info.GetValue(Oggetto)
            Dim Proprieta As PropertyInfo = Tipo.GetProperty(Nome, Tutti Or BindingFlags.DeclaredOnly)
            If Proprieta IsNot Nothing Then Return Proprieta.GetValue(Oggetto)
            Tipo = Tipo.BaseType
        End While
        Throw New ArgumentException(Nome)
    End Function

    ''' <summary>A click on a button of the command toolbar of a data-entry window.</summary>
    Public Sub Clicca(ByVal Finestra As AppWindows.SinglePageForm, ByVal Bottone As ToolBarButton)
        GetType(AppWindows.SinglePageForm).GetMethod("CmdToolBar_ButtonClick", Tutti).Invoke(Finestra, {Finestra, New ToolBarButtonClickEventArgs(Bottone)})
    End Sub

    Public Sub Clicca(ByVal Finestra As AppWindows.SinglePageForm, ByVal NomeBottone As String)
        Clicca(Finestra, CType(Campo(Finestra, NomeBottone), ToolBarButton))
    End Sub

    ''' <summary>A click on Conferma (or Annulla) of the confirm toolbar of a data-entry window.</summary>
    Public Sub Conferma(ByVal Finestra As AppWindows.SinglePageForm, Optional ByVal NomeBottone As String = "Conferma")
        GetType(AppWindows.SinglePageForm).GetMethod("ConfToolBar_ButtonClick", Tutti).Invoke(Finestra, {Finestra, New ToolBarButtonClickEventArgs(CType(Campo(Finestra, NomeBottone), ToolBarButton))})
    End Sub

    Public Sub Menu(ByVal Finestra As Object, ByVal NomeVoce As String)
        CType(Campo(Finestra, NomeVoce), MenuItem).PerformClick()
    End Sub

    ''' <summary>
    ''' Enters a value in an editor as a user does: the editor gets the focus and is left when the
    ''' next one is entered or a command is clicked.
    ''' </summary>
    Public Sub Scrivi(ByVal Editor As DorleMex.XtraEditors.BaseEdit, ByVal Valore As Object)
        Editor.FindForm.ActiveControl = Editor
        Editor.EditValue = Valore
    End Sub

    ''' <summary>
    ''' A key pressed on the keyboard: its message (WM_KEYDOWN for a key, WM_CHAR for a character)
    ''' is posted to the window that has the focus and handled as the program's message loop does.
    ''' </summary>
    Public Sub Tasto(ByVal Tasto As Keys)
        Posta(&H100, Tasto)
    End Sub

    Public Sub Tasto(ByVal Carattere As Char)
        Posta(&H102, AscW(Carattere))
    End Sub

    Private Sub Posta(ByVal Messaggio As Integer, ByVal Valore As Integer)
        Dim Statici As BindingFlags = BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic
        Dim XplatUI As Type = GetType(Control).Assembly.GetType("System.Windows.Forms.XplatUI")
        Dim Msg As Type = GetType(Control).Assembly.GetType("System.Windows.Forms.Msg")
        Dim Fuoco As IntPtr = XplatUI.GetMethod("GetFocus", Statici).Invoke(Nothing, Nothing)
        XplatUI.GetMethod("PostMessage", Statici, Nothing, {GetType(IntPtr), Msg, GetType(IntPtr), GetType(IntPtr)}, Nothing).Invoke(Nothing, {Fuoco, [Enum].ToObject(Msg, Messaggio), New IntPtr(Valore), IntPtr.Zero})
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Answers the message boxes the code shows from now on with the given answers, in order; the
    ''' texts shown are kept in Testi. Stop ends it.
    ''' </summary>
    Public Class Risposte
        Public ReadOnly Testi As New List(Of String)
        Private ReadOnly Elenco As New Queue(Of DialogResult)
        Private ReadOnly Orologio As New Timer With {.Interval = 50}
        ' Only the last test's answerer answers: one left running by a failed test would take the next one's boxes.
        Private Shared Corrente As Risposte

        Public Sub New(ByVal ParamArray Risposte() As DialogResult)
            If Corrente IsNot Nothing Then Corrente.Stop()
            Corrente = Me
            For Each Risposta As DialogResult In Risposte
                Elenco.Enqueue(Risposta)
            Next
            AddHandler Orologio.Tick, AddressOf Controlla
            Orologio.Start()
        End Sub

        Private Sub Controlla(ByVal sender As Object, ByVal e As EventArgs)
            For Each f As Form In New ArrayList(Application.OpenForms)
                If f.Modal AndAlso f.Visible AndAlso f.GetType.Name.Contains("MessageBox") Then
                    Testi.Add(TestoDi(f))
                    f.DialogResult = If(Elenco.Count > 0, Elenco.Dequeue(), DialogResult.OK)
                End If
            Next
        End Sub

        Private Shared Function TestoDi(ByVal f As Form) As String
            Dim Campo As FieldInfo = f.GetType.GetField("msgbox_text", Tutti)
            If Campo IsNot Nothing AndAlso Campo.GetValue(f) IsNot Nothing Then Return CStr(Campo.GetValue(f))
            Return f.Text
        End Function

        Public Sub [Stop]()
            Orologio.Stop()
        End Sub
    End Class

    ''' <summary>
    ''' Answers the next file dialog the code shows as a user does: chooses the file type (its
    ''' position in the filter, from 1), types the file name and clicks Open or Save.
    ''' </summary>
    Public Sub RispondiFile(ByVal NomeFile As String, Optional ByVal Filtro As Integer = 1)
        Dim Orologio As New Timer With {.Interval = 50}
        AddHandler Orologio.Tick, Sub()
                                      For Each f As Form In New ArrayList(Application.OpenForms)
                                          If f.Modal AndAlso f.Visible AndAlso f.GetType.Name = "DialogForm" Then
                                              Orologio.Stop()
                                              Dim Dialogo As Object = Campo(f, "owner")
                                              CType(Campo(Dialogo, "fileTypeComboBox"), ComboBox).SelectedIndex = Filtro - 1
                                              CType(Campo(Dialogo, "fileNameComboBox"), ComboBox).Text = NomeFile
                                              CType(Campo(Dialogo, "openSaveButton"), Button).PerformClick()
                                          End If
                                      Next
                                  End Sub
        Orologio.Start()
    End Sub

    ''' <summary>The open window of the given type, if any.</summary>
    Public Function Finestra(Of T As Form)() As T
        For Each f As Form In Application.OpenForms
            If TypeOf f Is T Then Return CType(f, T)
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' A choice in the balance picker (SelezionaBilancio): the balance row, as a double click on
    ''' it hands it to the window that opened the picker.
    ''' </summary>
    Public Sub Scegli(ByVal Selettore As SelezionaBilancio, ByVal Riga As DataRow)
        Dim Gestore As [Delegate] = CType(Campo(Selettore, "SelectedRowEvent"), [Delegate])
        Gestore.DynamicInvoke(Riga, Nothing)
    End Sub

    ''' <summary>A double click on a row of a zoom window: the row is handed to its opener and the zoom closes.</summary>
    Public Sub Scegli(ByVal Zoom As AppWindows.ZoomForm, ByVal Riga As Integer)
        Zoom.ZoomGrid.GridView2.FocusedRowHandle = Riga
        GetType(AppWindows.ZoomForm).GetMethod("SelectFocusedRow", Tutti).Invoke(Zoom, Nothing)
    End Sub

    ''' <summary>
    ''' Reads the next modal window of the given type once shown (the text of a report, the rows of
    ''' a preview...) through Leggi, then closes it with the given result.
    ''' </summary>
    Public Sub QuandoAperta(Of T As Form)(ByVal Leggi As Action(Of T), ByVal Risultato As DialogResult)
        Dim Orologio As New Timer With {.Interval = 50}
        AddHandler Orologio.Tick, Sub()
                                      For Each f As Form In New ArrayList(Application.OpenForms)
                                          If f.Visible AndAlso TypeOf f Is T Then
                                              Orologio.Stop()
                                              Leggi(CType(f, T))
                                              f.DialogResult = Risultato
                                              f.Close()
                                          End If
                                      Next
                                  End Sub
        Orologio.Start()
    End Sub
End Module
