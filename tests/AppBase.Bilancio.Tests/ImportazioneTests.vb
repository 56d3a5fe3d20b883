''' <summary>
''' Importazione Dati, as the main window opens it (F17): one file with the balance data of many
''' companies, each under its external code.
''' </summary>
<Collection("Archivio")>
Public Class ImportazioneTests
    Private ReadOnly Arc As Archivio
    Private ReadOnly Env As AppEnv

    Public Sub New(ByVal Arc As Archivio)
        Me.Arc = Arc
        Arc.Svuota()
        Env = Arc.NuovoAppEnv()
    End Sub

    ''' <summary>
    ''' The data of a company go, as a new data set, to its default balance of the working period
    ''' with the structure and type of the company's import parameters; a company with no such
    ''' balance is listed as skipped.
    ''' </summary>
    <Fact>
    Public Sub DatiDiPiuSocietaNeiLoroBilanci()
        Arc.Bilancio(Archivio.Azienda, 100, "Bilancio 2025", "T")
        Dim NomeFile As String = Path.Combine(Arc.Cartella, "Gruppo.csv")
        File.WriteAllLines(NomeFile, {"EXT901;C01;Clienti Italia;1.500,50", "EXT901;F01;Fornitori;-900", "EXT902;C01;Clienti;10"})
        Dim Messaggi As New Risposte()
        Using f As New ImportazioneDati
            f.AppEnv = Env
            f.Show()
            Application.DoEvents()
            Scrivi(Campo(f, "LookUpTracciato"), Archivio.TracciatoGruppo)
            CType(Campo(f, "ButtonEditFile"), DorleMex.XtraEditors.ButtonEdit).Text = NomeFile
            CType(Campo(f, "btnImporta"), Button).PerformClick()

            Dim Esito As DataTable = CType(CType(Campo(f, "AppGrid1"), AppComponents.AppGrid).DataSource, DataTable)
            Dim Definizione As Object = Arc.Valore(Archivio.Db(Archivio.Azienda), "SELECT DatiBilancioID FROM BilanciDatiBilancio WHERE BilancioID=100")
            Assert.Equal({"EXT901 Bilancio 2025 " & Definizione.ToString & " 2 righe importate", _
                          "EXT902   Nessun bilancio predefinito del periodo con la struttura e il tipo dei parametri di importazione"}, _
                         (From r As DataRow In Esito.Rows Select r("Societa") & " " & r("Bilancio").ToString & " " & r("Dati").ToString & " " & r("Esito")).ToArray)
            Assert.Equal("Gruppo B 902 Gruppo.csv 1", Arc.Righe(Archivio.Db(Archivio.Azienda), "SELECT Descrizione, Tipo, CodTracciato, NomeFile, Periodo FROM DefinizioneDatiExt WHERE Codice=" & Definizione.ToString))
            Assert.Equal("C01 Clienti Italia 1500.50000|F01 Fornitori -900.00000", Arc.Righe(Archivio.Db(Archivio.Azienda), "SELECT CodConto, Descrizione, Importo FROM DatiBilancio WHERE CodDefinizione=" & Definizione.ToString & " ORDER BY CodConto"))
            Assert.Equal(0, CInt(Arc.Valore(Archivio.Db(Archivio.AltraAzienda), "SELECT COUNT(*) FROM DatiBilancio")))
        End Using
        Messaggi.Stop()
        Assert.Equal({"Importazione completata: 2 società trovate nel file."}, Messaggi.Testi.ToArray)
    End Sub
End Class
