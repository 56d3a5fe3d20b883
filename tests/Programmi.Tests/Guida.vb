Imports System.Reflection

''' <summary>
''' What the user does in a program that Avvio started: the steps of the scenario, each taken when
''' the window it waits for shows, in turn; the message boxes the program shows are answered (OK /
''' Yes) as they come and their texts kept. Runs in the program's domain, on its thread. A failing
''' step is written to the error output and ends the process.
''' </summary>
Public Class Guida

    Private Class Passo
        Public Finestra As String
        Public Azione As Action(Of Form)
    End Class

    Private Shared ReadOnly Passi As New List(Of Passo)
    Public Shared ReadOnly Messaggi As New List(Of String)
    Private Shared WithEvents Orologio As Timer
    Private Shared Occupata As Boolean

    ''' <summary>
    ''' Once the window named Finestra (or of that class or a class derived from it) shows (and the steps before have been taken), Azione is done on it.
    ''' </summary>
    Public Shared Sub Quando(ByVal Finestra As String, ByVal Azione As Action(Of Form))
        Passi.Add(New Passo With {.Finestra = Finestra, .Azione = Azione})
        If Orologio Is Nothing Then
            Orologio = New Timer
            Orologio.Interval = 100
            Orologio.Start()
        End If
    End Sub

    Private Shared Sub Orologio_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Orologio.Tick
        For Each Finestra As Form In Aperte()
            If Finestra.GetType.Name = "MessageBoxForm" AndAlso Finestra.Visible Then
                Messaggi.Add(CStr(Finestra.GetType.GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Finestra)))
                Dim Pulsanti() As Button = Finestra.GetType.GetField("buttons", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Finestra)
                Pulsanti(0).PerformClick()
                Return
            End If
        Next
        If Occupata OrElse Passi.Count = 0 Then Return
        For Each Finestra As Form In Aperte()
            If Finestra.Visible AndAlso Chiamata(Finestra, Passi(0).Finestra) Then
                Dim Azione As Action(Of Form) = Passi(0).Azione
                Dim Scelta As Form = Finestra
                Passi.RemoveAt(0)
                Occupata = True
                ' Taken after this tick, so that the timer goes on answering the message boxes
                ' the step brings up.
                Finestra.BeginInvoke(New MethodInvoker(Sub() Esegui(Azione, Scelta)))
                Return
            End If
        Next
    End Sub

    Private Shared Sub Esegui(ByVal Azione As Action(Of Form), ByVal Finestra As Form)
        Try
            Azione(Finestra)
            If Passi.Count = 0 Then AppDomain.CurrentDomain.SetData("Esito", "OK")
        Catch ex As Exception
            Console.Error.WriteLine(ex.ToString)
            Environment.Exit(1)
        Finally
            Occupata = False
        End Try
    End Sub

    ''' <summary>
    ''' Whether the window has that name, or its class or one of its bases.
    ''' </summary>
    Private Shared Function Chiamata(ByVal Finestra As Form, ByVal Nome As String) As Boolean
        If Finestra.Name = Nome Then Return True
        Dim Tipo As Type = Finestra.GetType
        While Tipo IsNot Nothing
            If Tipo.Name = Nome Then Return True
            Tipo = Tipo.BaseType
        End While
        Return False
    End Function

    Private Shared Function Aperte() As Form()
        Dim Elenco As New List(Of Form)
        For Each Finestra As Form In Application.OpenForms
            Elenco.Add(Finestra)
        Next
        Return Elenco.ToArray
    End Function

    ''' <summary>
    ''' The program's session: the AppEnv of its StartUp module.
    ''' </summary>
    Public Shared Function Sessione() As AppEnv
        Dim Programma As Assembly = Assembly.GetEntryAssembly
        Return Programma.GetType(Programma.EntryPoint.DeclaringType.FullName).GetField("AppEnv").GetValue(Nothing)
    End Function

    Public Shared Function Controllo(ByVal Finestra As Control, ByVal Nome As String) As Control
        Return Finestra.Controls.Find(Nome, True)(0)
    End Function

    ''' <summary>
    ''' Types the user's name and password in a login window and confirms.
    ''' </summary>
    Public Shared Sub Accedi(ByVal Accesso As Form, ByVal Utente As String, ByVal Password As String)
        Controllo(Accesso, "TextEdit1").Text = Utente
        Controllo(Accesso, "TextEdit2").Text = Password
        Accesso.AcceptButton.PerformClick()
    End Sub

    ''' <summary>
    ''' In the login window of that name admin logs in, behind the licence check (the licence's
    ''' answer set after it: one database).
    ''' </summary>
    Public Shared Sub AccediComeAdmin(ByVal Accesso As String)
        Quando(Accesso, Sub(Finestra)
                            Sessione.NumeroDBGestiti = 1
                            Accedi(Finestra, "admin", "admin")
                        End Sub)
    End Sub

    ''' <summary>
    ''' A new statement on the window of that menu item (Rendiconto Fondo, Bilancio Società), made
    ''' the default one so that no message asks for one, and confirmed; the window is returned.
    ''' </summary>
    Public Shared Function NuovoPredefinito(ByVal Principale As Form, ByVal Voce As DorleMex.XtraBars.BarItem) As Object
        Scegli(Voce)
        Dim Gestione As Object = Principale.ActiveMdiChild
        Premi(Gestione, "btnNuovo")
        Gestione.ActiveControl = Gestione.chkPredefinito
        Gestione.chkPredefinito.EditValue = "T"
        Premi(Gestione, "Conferma")
        Return Gestione
    End Function

    ''' <summary>
    ''' The captions of the main window's menu bar.
    ''' </summary>
    Public Shared Function Menu(ByVal Principale As Object) As String
        Dim Voci As New List(Of String)
        For Each Collegamento As DorleMex.XtraBars.BarItemLink In Principale.BarManager1.Bars(0).ItemLinks
            Voci.Add(Collegamento.Caption)
        Next
        Return Join(Voci.ToArray, ",")
    End Function

    ''' <summary>
    ''' Clicks the menu item of that name as a click on it does (nothing when it is off), and lets
    ''' the window it opens show.
    ''' </summary>
    Public Shared Sub Scegli(ByVal Voce As DorleMex.XtraBars.BarItem)
        Dim Collegamento As DorleMex.XtraBars.BarItemLink = Voce.Links(0)
        GetType(DorleMex.XtraBars.BarItemLink).GetMethod("OnLinkClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Collegamento, Nothing)
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Does Azione after this step, for a command whose window is modal: the steps that follow
    ''' are taken on that window.
    ''' </summary>
    Public Shared Sub Dopo(ByVal Finestra As Form, ByVal Azione As Action)
        Finestra.BeginInvoke(New MethodInvoker(Sub() Azione()))
    End Sub

    ''' <summary>
    ''' Presses a toolbar button of the window (a field of the window's class or its bases) as a
    ''' click on it does.
    ''' </summary>
    Public Shared Sub Premi(ByVal Finestra As Form, ByVal Bottone As String)
        Dim Tipo As Type = Finestra.GetType
        Dim Campo As FieldInfo = Nothing
        While Campo Is Nothing
            Campo = Tipo.GetField(Bottone, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
            If Campo Is Nothing Then Campo = Tipo.GetField("_" & Bottone, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
            Tipo = Tipo.BaseType
        End While
        Dim Pulsante As ToolBarButton = Campo.GetValue(Finestra)
        GetType(ToolBar).GetMethod("OnButtonClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Pulsante.Parent, New Object() {New ToolBarButtonClickEventArgs(Pulsante)})
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The names of the windows open inside the main window, in order.
    ''' </summary>
    Public Shared Function Figlie(ByVal Principale As Form) As String
        Dim Nomi As New List(Of String)
        For Each Finestra As Form In Principale.MdiChildren
            Nomi.Add(Finestra.Name)
        Next
        Nomi.Sort()
        Return Join(Nomi.ToArray, ",")
    End Function

End Class
