''' <summary>
''' Builds the shared application environment from AppCore settings and stored configuration, then
''' shows one of two modal login dialogs depending on whether a logo image sits beside the
''' executable, and finally runs the main form modally with the same environment.
''' </summary>
Module StartUp

Public AppEnv As AppObject.AppEnv


    <STAThread()>
    Public Sub main()

        Try
            Dim MyApp As AppCore.AppCore
            MyApp = New AppCore.AppCore
            AppEnv = New AppObject.AppEnv(AppObject.EnvCodApp.APP_BILANCIO, Application.StartupPath)
            With AppEnv
                .NumeroDBGestiti = MyApp.GetNumeroDBGestiti
                .FonteDatiEsterna = CBool(MyApp.GetFonteDatiEsterna)
                .VersioneChkDB = My.Settings.VersioneDB
            End With

        Catch ex As Exception
            MsgBox(ex.ToString)
            ' Startup continues only if AppEnv was already created before the exception, keeping
            ' whatever fields were set up to the failure.
            If AppEnv Is Nothing Then Exit Sub
        End Try

        If IO.File.Exists(My.Application.Info.DirectoryPath.ToString & "\Logo_Small.png") Then
            Dim LoginAppFormNeutro As LoginNotaNeutro
            LoginAppFormNeutro = New LoginNotaNeutro
            LoginAppFormNeutro.AppEnv = AppEnv
            LoginAppFormNeutro.ShowDialog()
            ' End terminates the whole process at once when the login dialog reports that the user
            ' chose to close.
            If LoginAppFormNeutro.AppClose Then End
        Else
            Dim LoginAppForm As LoginNota
            LoginAppForm = New LoginNota
            LoginAppForm.AppEnv = AppEnv
            LoginAppForm.ShowDialog()
            If LoginAppForm.AppClose Then End
        End If

        Dim AppMainform As AppMainNota
        AppMainform = New AppMainNota
        AppEnv.ApplContainer = AppMainform
        AppMainform.AppEnv = AppEnv
        AppMainform.Text = My.Application.Info.Title & " - " & My.Application.Info.Description
        AppMainform.ShowDialog()

    End Sub


End Module
