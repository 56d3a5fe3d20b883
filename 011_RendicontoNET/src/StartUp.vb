''' <summary>
''' Starts the application. It builds the shared AppEnv from AppCore settings, shows the login
''' dialog, and then shows the main window modally unless the login asked to close.
''' </summary>
Module StartUp

    ''' <summary>
    ''' This is module-level, so the login form and the main window receive the same environment
    ''' instance.
    ''' </summary>
    Public AppEnv As AppObject.AppEnv

    <STAThread()>
    Sub main()
        Dim m As AppMainRend
        Dim Login As LoginRend

        'leggo il numero della BD gestite (1 o 2)
        Try
            Dim AC As AppCore.AppCore
            AC = New AppCore.AppCore()
            AppEnv = New AppObject.AppEnv(AppObject.EnvCodApp.APP_RENDICONTO, Application.StartupPath)
            AppEnv.NumeroDBGestiti = AC.GetNumeroDBGestiti
            AppEnv.FonteDatiEsterna = CBool(AC.GetFonteDatiEsterna)
            AppEnv.GestioneXBRL = False
        Catch ex As Exception
            MsgBox(ex.ToString)
            ' If the AppEnv constructor threw, startup stops. If a later settings call failed,
            ' AppEnv already exists, so startup goes on with whatever values were set before the
            ' error.
            If AppEnv Is Nothing Then Exit Sub
        End Try

        Login = New LoginRend
        Login.AppEnv = AppEnv
        Login.ShowDialog()
        ' End stops the process immediately, and the main window is never created.
        If Login.AppClose Then
            End
        Else
            m = New AppMainRend
            ' The environment gets a reference to the main window as its container before the
            ' window is shown.
            AppEnv.ApplContainer = m
            m.AppEnv = AppEnv
            m.Text = My.Application.Info.Title & " - " & My.Application.Info.Description
            m.ShowDialog()
        End If
    End Sub

End Module
