Imports StruttureTeste = AppBase.StruttureTeste
Imports StruttureRighe = AppBase.StruttureRighe

''' <summary>
''' The columns of a print layout for a line of a structure.
''' </summary>
<Collection("Programma")>
Public Class ColonneTests
    Implements IDisposable

    Private ReadOnly Principale As New Principale

    Public Sub New(ByVal Prg As Programma)
        ' A session of its own, whose main window the screens open in (a session keeps the first
        ' main window it is given).
        Dim Env As New AppEnv(EnvCodApp.APP_BILANCIO)
        Env.EnvConnGlobal.EnvConnOpen()
        Env.EnvLogin.UserName = "admin"
        Env.EnvLogin.Password = "admin"
        Env.EnvLogin.GetLogin(Env.EnvConnGlobal.Conn, Env.CodiceApplicazione)
        Env.ApplContainer = Principale
        Principale.AppEnv = Env
        Principale.Show()
        Application.DoEvents()
        ' One structure with a line, and its layout with a column in position 1 for that line.
        Programma.Esegui(Programma.Catalogo, "DELETE FROM StruttureTeste", "DELETE FROM StruttureRighe", "DELETE FROM StruttureRigheTrad", "DELETE FROM StampaTemplateTeste", "DELETE FROM StampaTemplateColonne", _
                 "INSERT INTO StruttureTeste (Codice, CodStruttura, DescStruttura, TipoCE, CodTradDef, TabellaGlobale, EntitaLocale, TipoStruttura) VALUES (1, 'BASE', 'Struttura base', 0, 1, 'T', 'T', 0)", _
                 "INSERT INTO StruttureRighe (Codice, Conto, Sottoconto, NaturaConto, TipoConto, Parametro, Escludi, Rettifiche, Somma, CodStile, Decimali, DecimaliSD, VediInConsolid) VALUES (1, '01', '000', 'C', 'A', 0, 'F', 'F', '+', 0, -1, -1, 'F')", _
                 "INSERT INTO StruttureRigheTrad (Codice, Conto, SottoConto, CodTraduzione, Descrizione) VALUES (1, '01', '000', 1, 'Crediti')", _
                 "INSERT INTO StampaTemplateTeste (Codice, CodInterno, CodStruttura, Descrizione, TipoConto) VALUES (7, 'L1', 1, 'Layout stato patrimoniale', 'A,P')", _
                 "INSERT INTO StampaTemplateColonne (Codice, Conto, Sottoconto, Posizione, TipoContenuto, NoContenuto, TipoBilancio, Divisa, Periodo, Bordo) VALUES (7, '01', '000', 1, 1, 'F', 1, 1, 'A', 0)")
    End Sub

    ''' <summary>
    ''' A second column in a position already taken is refused with its message, and nothing is
    ''' saved.
    ''' </summary>
    <Fact>
    Public Sub PosizioneGiaUsataRifiutata()
        Principale.Comando(11)
        Dim s As StruttureTeste = Figlia(Of StruttureTeste)(Principale)
        s.ListGrid.GridView2.FocusedRowHandle = 0
        Application.DoEvents()
        Clicca(s, "Righe")
        Clicca(Figlia(Of StruttureRighe)(Principale), "Layout")
        Dim Zoom As AppWindows.ZoomForm = Figlia(Of AppWindows.ZoomForm)(Principale)
        Zoom.ZoomGrid.GridView2.FocusedRowHandle = 0
        Invoca(Zoom, "SelectFocusedRow")
        Dim c As AppBase.TemplateColonne = Figlia(Of AppBase.TemplateColonne)(Principale)

        Dim Testi As New List(Of String)
        Rispondi(DialogResult.OK, Testi)
        Clicca(c, "Inserisci")
        Scrivi(c, "Posizione", 1)
        Scrivi(c, "TipoContenuto", CInt(TemplateTipoContenuto.Descrizione))
        Clicca(c, "Conferma")
        Attendi(300)

        Assert.Equal({"Esiste già una colonna in questa posizione."}, Testi.ToArray)
        Assert.Equal({"1 1"}, Programma.Righe(Programma.Catalogo, "SELECT Posizione, TipoContenuto FROM StampaTemplateColonne"))
        Clicca(c, "Annulla")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Principale.MdiChildren
            f.Close()
        Next
        Principale.Close()
    End Sub
End Class
