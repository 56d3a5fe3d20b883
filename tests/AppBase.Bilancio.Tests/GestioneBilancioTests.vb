''' <summary>
''' The Bilancio Società screen opened as the main window's menu opens it (F23), on the company
''' database of the stand-in.
''' </summary>
<Collection("Archivio")>
Public Class GestioneBilancioTests
    Private ReadOnly Arc As Archivio
    Private ReadOnly Env As AppEnv

    Public Sub New(ByVal Arc As Archivio)
        Me.Arc = Arc
        Arc.Dati(Archivio.Db(Archivio.Azienda), "DELETE FROM BilanciTeste", "DELETE FROM BilanciRighe", "DELETE FROM BilanciTraduzioni", "DELETE FROM Trascodifica", _
                 "DELETE FROM DefinizioneDatiExt", "DELETE FROM BilanciDatiBilancio", "DELETE FROM DatiBilancio")
        Env = Arc.NuovoAppEnv()
    End Sub

    Private Function ApriBilancioSocieta() As GestioneBilancioForm
        Dim f As New GestioneBilancioForm(Env.EnvLanguage)
        f.MdiParent = Env.ApplContainer
        f.AppEnv = Env
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>
    ''' Nuovo fills the header from the company's default balance parameters; Conferma saves it
    ''' under the next balance code, as the default of its structure and type, with the rows of
    ''' its structure.
    ''' </summary>
    <Fact>
    Public Sub NuovoBilancioConLeRigheDellaStruttura()
        Dim Messaggi As New Risposte()
        Using f As GestioneBilancioForm = ApriBilancioSocieta()
            Clicca(f, "btnNuovo")
            Assert.Empty(Messaggi.Testi)
            Assert.Equal("Bilancio d'esercizio", CType(Campo(f, "ButtonEditDesc"), DorleMex.XtraEditors.ButtonEdit).EditValue)
            Scrivi(Campo(f, "ButtonEditDesc"), "Bilancio 2025")
            Scrivi(Campo(f, "chkPredefinito"), "T")
            Conferma(f)

            Dim Codice As Object = Arc.Valore(Archivio.Db(Archivio.Azienda), "SELECT Codice FROM BilanciTeste")
            Assert.Equal("Bilancio 2025 1 1 EUR T 0 1", Arc.Righe(Archivio.Db(Archivio.Azienda), "SELECT DescBilancio, CodStruttura, Periodo, CodPrimaDivisa, Predefinito, Origine, CodTradDef FROM BilanciTeste"))
            Assert.Equal(6, CInt(Arc.Valore(Archivio.Db(Archivio.Azienda), "SELECT COUNT(*) FROM BilanciRighe WHERE BilancioID=" & Codice)))
            Assert.Equal("10 001 Crediti verso clienti", Arc.Righe(Archivio.Db(Archivio.Azienda), "SELECT Conto, SottoConto, Descrizione FROM BilanciTraduzioni WHERE Conto='10' AND SottoConto='001'"))
        End Using
    End Sub

End Class
