''' <summary>
''' The program as the tests start it: the Connessione settings of Bilancio.NET pointing at the SQL
''' Server stand-in, the global database made by the program's own script (the sections that
''' "Creazione Archivi Base" runs) and a session logged in as the script's administrator. The settings found before are put back at the end.
''' </summary>
Public Class Programma
    Inherits ProgrammaInProva

    Public Const Catalogo As String = "StruttureTests"
    Public ReadOnly Env As AppEnv

    Public Sub New()
        MyBase.New(Path.Combine(Path.GetTempPath, "AppBase.Strutture.Tests"), Catalogo, "Connessione", "Settings")
        ' The main window reads its icon from the program's folder.
        File.Copy(Path.Combine(Origine, "Logo.ico"), Path.Combine(Cartella, "Logo.ico"), True)
        Crea(New String() {"Drop DB Azienda", "Crea DB Azienda", "Crea Tabelle", "Record Rettifiche", "Crea Tabelle Archivi Base", "Record Archivi Base"}, Catalogo)

        Env = New AppEnv(EnvCodApp.APP_BILANCIO)
        Env.EnvConnGlobal.EnvConnOpen()
        Env.EnvLogin.UserName = "admin"
        Env.EnvLogin.Password = "admin"
        Env.EnvLogin.GetLogin(Env.EnvConnGlobal.Conn, Env.CodiceApplicazione)
    End Sub
End Class

<CollectionDefinition("Programma")>
Public Class ProgrammaCollection
    Implements ICollectionFixture(Of Programma)
End Class

''' <summary>
''' A test of the screens: the main window whose menu commands open them, made on the thread of
''' the test (the windows of a thread live on its message loop), and the guard on the message boxes.
''' </summary>
Public MustInherit Class Prova
    Implements IDisposable

    Protected ReadOnly Prg As Programma
    Protected ReadOnly Principale As Principale

    Protected Sub New(ByVal Prg As Programma)
        Me.Prg = Prg
        Inattesi.Clear()
        Principale = New Principale
        Prg.Env.ApplContainer = Principale
        Principale.AppEnv = Prg.Env
        Principale.Show()
        Application.DoEvents()
        Sorveglia()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Principale.MdiChildren
            f.Close()
        Next
        Principale.Close()
        FineSorveglianza()
    End Sub
End Class
