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

    ''' <summary>
    ''' A field of the form that the designer or the code keeps (a grid view, a table object).
    ''' </summary>
    Public Shared Function Campo(ByVal Finestra As Object, ByVal Nome As String) As Object
        Dim Tipo As Type = Finestra.GetType
        Do Until Tipo Is Nothing
            ' A WithEvents field is kept under the name with a leading underscore.
            For Each Nome1 As String In New String() {Nome, "_" & Nome}
                Dim Info As FieldInfo = Tipo.GetField(Nome1, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.DeclaredOnly)
                If Info IsNot Nothing Then Return Info.GetValue(Finestra)
            Next
            Tipo = Tipo.BaseType
        Loop
        Throw New ArgumentException(Nome)
    End Function

    Public Shared Property Testo(ByVal Finestra As Control, ByVal Nome As String) As String
        Get
            Return Controllo(Finestra, Nome).Text
        End Get
        Set(ByVal Value As String)
            Dim Editor As Control = Controllo(Finestra, Nome)
            Editor.Focus()
            Editor.Text = Value
            Lascia(Editor)
        End Set
    End Property

    ''' <summary>
    ''' Chooses a value in the named editor (a lookup list), as picking it does.
    ''' </summary>
    Public Shared Sub Scegli(ByVal Finestra As Control, ByVal Nome As String, ByVal Valore As Object)
        Dim Editor As Object = Controllo(Finestra, Nome)
        Editor.Focus()
        Editor.EditValue = Valore
        Lascia(Editor)
    End Sub

    ''' <summary>
    ''' Leaves the editor, which validates it and hands its value on to the record.
    ''' </summary>
    Public Shared Sub Lascia(ByVal Editor As Control)
        If TypeOf Editor Is DorleMex.XtraEditors.BaseEdit Then DirectCast(Editor, DorleMex.XtraEditors.BaseEdit).DoValidate()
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

    ''' <summary>
    ''' Presses the button of the toolbar with the given text.
    ''' </summary>
    Public Shared Sub Premi(ByVal Finestra As Control, ByVal Barra As String, ByVal Pulsante As String)
        Dim Strumenti As ToolBar = Controllo(Finestra, Barra)
        For i As Integer = 0 To Strumenti.Buttons.Count - 1
            If Strumenti.Buttons(i).Text = Pulsante Then
                Premi(Finestra, Barra, i)
                Return
            End If
        Next
        Throw New ArgumentException(Pulsante)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Orologio.Stop()
        Orologio.Dispose()
    End Sub
End Class
