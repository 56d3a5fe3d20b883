Imports System.Reflection

''' <summary>
''' What a user does on the screens: typing into a control found by name, pressing a toolbar
''' button, answering the message boxes the program shows (their texts are kept).
''' </summary>
Public Class Schermo
    Implements IDisposable

    Public ReadOnly Messaggi As New List(Of String)
    Private WithEvents Orologio As New Timer

    ''' <summary>
    ''' From now on every message box is answered as soon as it shows (OK / Yes).
    ''' </summary>
    Public Sub New()
        Orologio.Interval = 50
        Orologio.Start()
    End Sub

    Private Sub Orologio_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Orologio.Tick
        For Each Finestra As Form In Application.OpenForms
            If Finestra.GetType.Name = "MessageBoxForm" AndAlso Finestra.Visible Then
                Messaggi.Add(CStr(Finestra.GetType.GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Finestra)))
                Dim Pulsanti() As Button = Finestra.GetType.GetField("buttons", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Finestra)
                Pulsanti(0).PerformClick()
                Exit For
            End If
        Next
    End Sub

    Public Shared Function Controllo(ByVal Finestra As Control, ByVal Nome As String) As Control
        Return Finestra.Controls.Find(Nome, True)(0)
    End Function

    Public Shared Property Testo(ByVal Finestra As Control, ByVal Nome As String) As String
        Get
            Return Controllo(Finestra, Nome).Text
        End Get
        Set(ByVal Value As String)
            Dim Editor As Control = Controllo(Finestra, Nome)
            Editor.Focus()
            Editor.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' Chooses a value in the named editor (a lookup list, a date), as picking it does.
    ''' </summary>
    Public Shared Sub Scegli(ByVal Finestra As Control, ByVal Nome As String, ByVal Valore As Object)
        Dim Editor As Object = Controllo(Finestra, Nome)
        Editor.Focus()
        Editor.EditValue = Valore
    End Sub

    ''' <summary>
    ''' Leaves the editor of a bar item after choosing a value, which validates it.
    ''' </summary>
    Public Shared Sub Convalida(ByVal Voce As DorleMex.XtraBars.BarEditItem)
        Dim Proprieta As Object = Voce.Edit.Properties
        Proprieta.GetType.GetMethod("RaiseValidating", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Proprieta, New Object() {Voce, New System.ComponentModel.CancelEventArgs})
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Presses the button of the named toolbar as a click on it does.
    ''' </summary>
    Public Shared Sub Premi(ByVal Finestra As Control, ByVal Barra As String, ByVal Pulsante As Integer)
        Dim Strumenti As ToolBar = Controllo(Finestra, Barra)
        Dim Metodo As MethodInfo = GetType(ToolBar).GetMethod("OnButtonClick", BindingFlags.Instance Or BindingFlags.NonPublic)
        Metodo.Invoke(Strumenti, New Object() {New ToolBarButtonClickEventArgs(Strumenti.Buttons(Pulsante))})
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Orologio.Stop()
        Orologio.Dispose()
    End Sub
End Class
