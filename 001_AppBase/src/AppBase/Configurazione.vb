' Shows and edits the connection parameters and application settings held by the shared AppEnv
' object, which must be assigned before the form loads. Load copies the global connection's
' five-row parameter table into the combo and text boxes. It enables the settings controls
' (language, rounding, paths) only when that connection is open and the database is installed.
' Button3 tries a throwaway connection built from the edited values. Button1 saves either the
' changed connection parameters or, when those are unchanged, the application settings, and then
' closes.
Imports System.ComponentModel

Imports AppObject
Imports AppDb
Imports AppDBBaseClass

Imports DorleMex.XtraBars


Imports System.Reflection

Imports System.Globalization
Imports System.Resources
Imports System.Threading


Namespace AppBase
Public Class Configurazione
    Public AppEnv As AppEnv

    'Elementi di barra
    Public PeriodoA, PeriodoB, PeriodoC As BarEditItem
    Public MeseA, MeseB, MeseC As BarEditItem

    Private ConnTest As AppDbConnection
    ''' <summary>
    ''' Scratch parameter table of five rows by two columns (name, value), filled only for the test
    ''' connection in Button3_Click.
    ''' </summary>
    Private ConnParametr(4, 1) As String
    ''' <summary>
    ''' Path read from the AppConfigurazione table at load; CheckEdit3_ValueChanged puts it back
    ''' into TextEdit5 when the box is unchecked.
    ''' </summary>
    Private prvPath As String = ""

    Private prvAppConfig As AppDBBaseClass.Configurazione

    Private ResourceMgr As ResourceManager

    ''' <summary>
    ''' The UI culture is set before InitializeComponent, so later ResourceMgr lookups use it. A
    ''' name the runtime does not know throws, shows the message and keeps the current culture.
    ''' </summary>
    Public Sub New(ByRef Language As String)

        ' The ResourceManager for the object.
        ResourceMgr = New ResourceManager( _
            "AppBase._Configurazione", _
            Assembly.GetExecutingAssembly())

        ' If language is null use default language
        If Not (Language Is Nothing) Then
            Try
                Thread.CurrentThread. _
                    CurrentUICulture = New CultureInfo(Language)
            Catch
                MessageBox.Show("The language you have selected is not avaiable!" + vbCrLf + _
                                "The application will use the default language", _
                                "Application message", _
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End If

        InitializeComponent()

    End Sub

    Private Sub Configurazione_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The provider is stored 1-based and the combo is 0-based, so a stored "2" selects index
        ' 1.
        ComboBox2.SelectedIndex = AppEnv.EnvConnGlobal.EnvConnParameter(0, 1) - 1
        TextEdit1.Text = AppEnv.EnvConnGlobal.EnvConnParameter(1, 1)
        TextEdit2.Text = AppEnv.EnvConnGlobal.EnvConnParameter(2, 1)
        TextEdit3.Text = AppEnv.EnvConnGlobal.EnvConnParameter(3, 1)
        TextEdit4.Text = AppEnv.EnvConnGlobal.EnvConnParameter(4, 1)

        CheckEdit1.Properties.Caption = ResourceMgr.GetObject("CheckEdit1_caption")
        CheckEdit2.Properties.Caption = ResourceMgr.GetObject("CheckEdit2_caption")
        CheckEdit3.Properties.Caption = ResourceMgr.GetObject("CheckEdit3_caption")

        ' Only the settings controls are disabled, so the connection fields stay editable to
        ' repair a connection that failed. With Or, both conditions are always evaluated.
        If AppEnv.EnvConnGlobal.EnvConnState <> CInt(ConnectionState.Open) Or AppEnv.EnvConnGlobal.EnvDBState = AppObject.AppEnv.DBState.NonInstallato Then
            GroupBox1.Enabled = False
            CheckEdit1.Enabled = False
            CheckEdit2.Enabled = False
            TextEdit5.Enabled = False
            TextEdit6.Enabled = False
            CheckEdit3.Enabled = False
        Else
            ' Any language code other than "EN" falls back to the Italian entry at index 0.
            Select Case AppEnv.EnvLanguage
                Case "IT"
                    ComboBox1.SelectedIndex = 0
                Case "EN"
                    ComboBox1.SelectedIndex = 1
                Case Else
                    ComboBox1.SelectedIndex = 0
            End Select

            prvAppConfig = New AppDBBaseClass.Configurazione(AppEnv.EnvConnGlobal.Conn, "AppConfigurazione", AppEnv.CodiceApplicazione)

            prvAppConfig.GetTable()
            If Not (prvAppConfig.NoMoreRows) Then
                ' Concatenating with "" gives prvPath a String value from the field.
                prvPath = prvAppConfig("Path") & ""
            End If

            TextEdit5.Text = AppEnv.Path
            CheckEdit3.CheckState = IIf(AppEnv.IsLocalPath, CheckState.Checked, CheckState.Unchecked)

            ' Maggiore05 checks CheckEdit1 and every other criterion checks CheckEdit2; Button1
            ' reads back only CheckEdit1.
            If AppEnv.EnvCriterioArrotondamento = CriterioArrotondamento.Maggiore05 Then
                CheckEdit1.CheckState = CheckState.Checked
            Else
                CheckEdit2.CheckState = CheckState.Checked

            End If

            TextEdit6.Text = AppEnv.PathBck
            TextEdit7.Text = Application.StartupPath

        End If

    End Sub

    ''' <summary>
    ''' Reports success only; a failed open shows nothing here. The test connection is disposed
    ''' after the check.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        LoadParametersCnn(ConnParametr)
        ConnTest = New AppDbConnection
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        AppEnv.EnvConnGlobal.EnvConnOpen(ConnTest, ConnParametr)
        System.Windows.Forms.Cursor.Current = Cursors.Default
        If ConnTest.State = ConnectionState.Open Then
            MsgBox(ResourceMgr.GetObject("InfoMsg1"), , "Configurazione")
        End If
        ConnTest.Dispose()

    End Sub

    ''' <summary>
    ''' Arrays are reference types, so ByVal still lets this fill the caller's array; Button1_Click
    ''' relies on it to overwrite EnvConnParameter.
    ''' </summary>
    Private Sub LoadParametersCnn(ByVal Parameter(,) As String)
        Parameter(0, 0) = "Provider"
        Parameter(0, 1) = ComboBox2.SelectedIndex + 1
        Parameter(1, 0) = "Data Source"
        Parameter(1, 1) = TextEdit1.Text
        Parameter(2, 0) = "User ID"
        Parameter(2, 1) = TextEdit2.Text
        Parameter(3, 0) = "Password"
        Parameter(3, 1) = TextEdit3.Text
        Parameter(4, 0) = "Initial Catalog"
        Parameter(4, 1) = TextEdit4.Text
    End Sub

    Private Function CheckParametersCnn(ByVal Parameter(,) As String) As Boolean
        Dim Cond As Boolean
        ' The provider value is compared with an Integer through VB's implicit conversion; And
        ' evaluates all five comparisons, and the result is True only if every one matches.
        Cond = Parameter(0, 1) = (ComboBox2.SelectedIndex + 1)
        Cond = Cond And (Parameter(1, 1) = TextEdit1.Text)
        Cond = Cond And (Parameter(2, 1) = TextEdit2.Text)
        Cond = Cond And (Parameter(3, 1) = TextEdit3.Text)
        Cond = Cond And (Parameter(4, 1) = TextEdit4.Text)
        Return Cond
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' When any connection field differs, only the connection parameters are saved and the
        ' settings edited in this session are dropped; otherwise the settings are saved only while
        ' the connection is usable. The form closes in every case.
        If CheckParametersCnn(AppEnv.EnvConnGlobal.EnvConnParameter) = False Then
            LoadParametersCnn(AppEnv.EnvConnGlobal.EnvConnParameter)
            AppEnv.EnvConnGlobal.SetParametersCnn()

            MsgBox(ResourceMgr.GetObject("InfoMsg2"), MsgBoxStyle.Information, "Configurazione")

        Else

            If AppEnv.EnvConnGlobal.EnvConnState = CInt(ConnectionState.Open) And AppEnv.EnvConnGlobal.EnvDBState <> AppObject.AppEnv.DBState.NonInstallato Then

                Select Case ComboBox1.SelectedIndex
                    Case 0
                        AppEnv.EnvLanguage = "IT"
                    Case 1
                        AppEnv.EnvLanguage = "EN"
                    Case Else
                        AppEnv.EnvLanguage = "IT"
                End Select

                If CheckEdit1.CheckState = CheckState.Checked Then
                    AppEnv.EnvCriterioArrotondamento = CriterioArrotondamento.Maggiore05
                Else
                    AppEnv.EnvCriterioArrotondamento = CriterioArrotondamento.MaggioreUguale05
                End If

                ' CBool maps Unchecked (0) to False and both Checked and Indeterminate to True.
                AppEnv.IsLocalPath = CBool(CheckEdit3.CheckState)
                AppEnv.Path = TextEdit5.Text

                AppEnv.PathBck = TextEdit6.Text

                AppEnv.SetAppConfig()
            End If

        End If

        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes without saving anything.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        Me.Close()

    End Sub

    Private Sub TextEdit5_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TextEdit5.Validating


        ' An empty path is accepted; a non-empty path to a missing directory brings a message and
        ' restores the previous value.
        If Not System.IO.Directory.Exists(sender.Text) And sender.Text <> "" Then
            MsgBox(ResourceMgr.GetObject("ErrorMsg1"), MsgBoxStyle.Information, "Configurazione")
            TextEdit5.Text = TextEdit5.OldEditValue
        End If

    End Sub


    Private Sub CheckEdit3_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckEdit3.ValueChanged

        If sender.CheckState = CheckState.Checked Then
            ' Checked takes the path from the per-user VB settings store, under the application's
            ' name, section "Utente", key "Path"; unchecked restores the path read from the
            ' configuration table.
            TextEdit5.Text = GetSetting(AppObject.AppEnv.GetAppName(AppEnv.CodiceApplicazione), "Utente", "Path", "")
        Else
            TextEdit5.Text = prvPath
        End If

    End Sub

End Class
End Namespace
