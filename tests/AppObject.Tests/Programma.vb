''' <summary>
''' The program as the tests start it: its folder as the current directory, the Connessione settings of Bilancio.NET pointing at
''' the SQL Server stand-in, and the global database and a company database Merger404 made by the
''' program's own script. The settings found before are put back at the end.
''' </summary>
Public Class Programma
    Inherits ProgrammaInProva

    Public Const Catalogo As String = "AppObjectTests"
    Public Const Azienda As String = "Merger404"

    Public Sub New()
        MyBase.New(Path.Combine(Path.GetTempPath, "AppObject.Tests"), Catalogo, "Connessione", "Settings")
        Crea(New String() {"Drop DB Azienda", "Crea DB Azienda", "Crea Tabelle"}, Catalogo, Azienda)
        Crea(New String() {"Record Rettifiche", "Crea Tabelle Archivi Base", "Record Archivi Base"}, Catalogo)
    End Sub

    ''' <summary>
    ''' A session as the program opens it: AppEnv for Bilancio.NET with its global connection open.
    ''' </summary>
    Public Function NuovoAppEnv() As AppEnv
        Dim Env As New AppEnv(EnvCodApp.APP_BILANCIO)
        Env.EnvConnGlobal.EnvConnOpen()
        Return Env
    End Function
End Class

<CollectionDefinition("Programma")>
Public Class ProgrammaCollection
    Implements ICollectionFixture(Of Programma)
End Class
