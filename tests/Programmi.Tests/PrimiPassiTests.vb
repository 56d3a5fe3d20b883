Imports System.IO.Compression

''' <summary>
''' Bilancio.NET from its own build folder, with the folders and templates the build puts there:
''' the backup of the archives, and a company made by a user of the Power_Users group (behind the
''' licence check) whose note Generazione Documenti writes into the company's Word template.
''' </summary>
<Collection("Programma")>
Public Class PrimiPassiTests

    Public Sub New(ByVal Prg As Programma)
    End Sub

    ''' <summary>
    ''' File › Backup Database of every company writes into Documenti\Backup a zip holding the global
    ''' database, the fund 971's and the program's folders with their Word templates.
    ''' </summary>
    <Fact>
    Public Sub Bilancio_BackupDegliArchiviEDelleCartelle()
        ' The folders a new company gets (Aziende), here for the fund 971 made by the fixture.
        Directory.CreateDirectory(Programma.Percorso("Bilancio", "Documenti/971"))
        Directory.CreateDirectory(Programma.Percorso("Bilancio", "Strutture Base/Nota/971"))
        Programma.Esegui("Bilancio", "NotaUE.NET.exe", GetType(PrimiPassiTests), "Backup")

        Dim Zip As String = Directory.GetFiles(Programma.Percorso("Bilancio", "Documenti/Backup"), "Backup_*.zip").Single
        Using Archivio As ZipArchive = ZipFile.OpenRead(Zip)
            Dim Voci As List(Of String) = Archivio.Entries.Select(Function(v) v.FullName).ToList
            Assert.Contains(Voci, Function(v) v.StartsWith("Database/" & Programma.Catalogo & "_"))
            Assert.Contains(Voci, Function(v) v.StartsWith("Database/" & Programma.Fondo & "_"))
            Assert.Contains("Strutture Base/Strutture Nota/Nota.Dotx", Voci)
            Assert.Contains("Strutture Base/Strutture Layout/Layout.Dotx", Voci)
        End Using
    End Sub

    Public Shared Sub Backup()
        Programma.Impostazioni("Merger.NET")
        Guida.Quando("LoginNota", Sub(Accesso) Guida.Accedi(Accesso, "admin", "admin"))
        Guida.Quando("AppMainNota", Sub(Principale As Object)
                                        ' Configurazione › Cartelle › Backup: the folder where the server writes the dumps.
                                        Guida.Sessione.PathBck = Environment.CurrentDirectory
                                        Guida.Scegli(Principale.AppMenu.GetBarItem("BackUp_Database"))
                                        Dim Backup As Form = Principale.ActiveMdiChild
                                        DirectCast(Guida.Controllo(Backup, "Button3"), Button).PerformClick()
                                        DirectCast(Guida.Controllo(Backup, "Avanti"), Button).PerformClick()
                                        Assert.StartsWith("Fine generazione backup.", Guida.Messaggi.Single)
                                        Principale.Close()
                                    End Sub)
    End Sub

    ''' <summary>
    ''' A user of the Power_Users group makes the company 973 in Anagrafica Società: its database and its
    ''' Documenti folder with the Word templates. Generazione Documenti then writes the note of the
    ''' company's default balance into the template.
    ''' </summary>
    <Fact>
    Public Sub Bilancio_NuovaSocietaENotaNelModelloWord()
        Programma.Dati("", "DROP DATABASE IF EXISTS [Merger973]")
        Programma.Dati(Programma.Catalogo, "UPDATE Contatori SET Valore = 972 WHERE ID = 4",
                       "INSERT INTO Utenti (UserID, UserName, Password, EntitaLocale) VALUES (8, 'bianchi', 'bianchi', 'T')",
                       "INSERT INTO Utenti_ACL (CodApp, UserId, GruppoID, Area) VALUES (27, 8, 2, 'F')",
                       "INSERT INTO UtentiConfigurazioni (CodApp, UserID, HoldingID, AziendaID, PeriodoA, MeseA, EsercizioA, PeriodoB, MeseB, EsercizioB, PeriodoC, MeseC, EsercizioC, PeriodoD, PeriodoE) VALUES (27, 8, -1, -1, 501, 12, 2023, -1, -1, -1, -1, -1, -1, -1, -1)")
        Try
            Programma.Esegui("Bilancio", "NotaUE.NET.exe", GetType(PrimiPassiTests), "NuovaSocieta")
        Finally
            Programma.Dati(Programma.Catalogo, "DELETE FROM Aziende WHERE Codice = 973", "DELETE FROM Utenti WHERE UserID = 8",
                           "DELETE FROM Utenti_ACL WHERE UserId = 8", "DELETE FROM UtentiConfigurazioni WHERE UserID = 8")
            Programma.Dati("", "DROP DATABASE IF EXISTS [Merger973]")
        End Try

        Dim Documento As String = Programma.Percorso("Bilancio", "Documenti/973/2023 12/Nota integrativa (1).Docx")
        Using Archivio As ZipArchive = ZipFile.OpenRead(Documento)
            Using Lettore As New StreamReader(Archivio.GetEntry("word/document.xml").Open)
                Assert.Contains("La societa opera nel commercio.", Lettore.ReadToEnd)
            End Using
        End Using
    End Sub

    Public Shared Sub NuovaSocieta()
        Programma.Impostazioni("Merger.NET")
        Guida.Quando("LoginNota", Sub(Accesso)
                                     Guida.Sessione.NumeroDBGestiti = 2
                                     Guida.Accedi(Accesso, "bianchi", "bianchi")
                                 End Sub)
        Guida.Quando("AppMainNota", Sub(Principale As Object)
                                        Guida.Scegli(Principale.AppMenu.GetBarItem("Anagrafica"))
                                        Dim Anagrafica As Form = Principale.ActiveMdiChild
                                        Guida.Premi(Anagrafica, "Inserisci")
                                        Assert.Equal("973", Guida.Controllo(Anagrafica, "txtCodAzienda").Text)
                                        Guida.Controllo(Anagrafica, "txtRagioneSociale").Focus()
                                        Guida.Controllo(Anagrafica, "txtRagioneSociale").Text = "Gamma S.p.A."
                                        Guida.Premi(Anagrafica, "Conferma")
                                        Assert.Empty(Guida.Messaggi)
                                        Assert.True(File.Exists("Documenti/973/Nota.Dotx"))
                                        Assert.True(File.Exists("Documenti/973/Layout.Dotx"))
                                        Anagrafica.Close()

                                        ' The company's default balance of 12/2023 and its note.
                                        Programma.Dati(Programma.Catalogo, "UPDATE Aziende SET StrutturaID = 1, Tipo = 1 WHERE Codice = 973")
                                        Programma.Dati("Merger973", "INSERT INTO BilanciTeste (Codice, DescBilancio, CodStruttura, CodTradDef, Tipo, Periodo, Ambito, PerConsolidare, CodPrimaDivisa, CodSecondaDivisa, Origine, Predefinito) VALUES (1, 'Bilancio 2023', 1, 1, 1, 501, 0, 'F', 'EUR', 'EUR', 0, 'T')",
                                                       "INSERT INTO Nota (Codice, Descrizione, CodEntitaColl, NomeFile, Tipo, TipoBilRif, DivisaTabRif) VALUES (1, 'Nota integrativa', 1, '\Strutture Base\Nota\973\BN1.rtf', 1, 1, 1)")
                                        File.WriteAllText("Strutture Base/Nota/973/BN1.rtf", "{\rtf1\ansi La societa opera nel commercio.\par}")
                                        Guida.Scegli(Principale.AppMenu.GetBarItem("Generazione_Documenti"))
                                        Dim Documenti As Form = Principale.ActiveMdiChild
                                        DirectCast(Guida.Controllo(Documenti, "Avanti"), Button).PerformClick()
                                        Assert.Equal("Fine generazione documenti.", Guida.Messaggi.Single)
                                        Principale.Close()
                                    End Sub)
    End Sub

End Class
