''' <summary>
''' The print layouts of a structure (Layout di stampa) on the base archives alone, before any company exists.
''' </summary>
<Collection("Programma")>
Public Class LayoutTests
    Implements IDisposable

    Private ReadOnly Principale As New Principale

    Public Sub New(ByVal Prg As Programma)
        ' A session of its own, whose main window the screens open in (a session keeps the first
        ' main window it is given), in the program's folder; one structure with an account, no company.
        Dim Env As New AppEnv(EnvCodApp.APP_BILANCIO)
        Env.EnvConnGlobal.EnvConnOpen()
        Env.EnvLogin.UserName = "admin"
        Env.EnvLogin.Password = "admin"
        Env.EnvLogin.GetLogin(Env.EnvConnGlobal.Conn, Env.CodiceApplicazione)
        Env.ApplContainer = Principale
        Env.Path = Prg.Cartella
        Principale.AppEnv = Env
        Principale.Show()
        Application.DoEvents()
        Directory.CreateDirectory(Path.Combine(Prg.Cartella, "Strutture Base", "Strutture Nota"))
        Programma.Esegui(Programma.Catalogo, "DELETE FROM Aziende", "DELETE FROM StruttureTeste", "DELETE FROM StruttureRighe", "DELETE FROM StruttureRigheTrad", _
                 "INSERT INTO StruttureTeste (Codice, CodStruttura, DescStruttura, TipoCE, CodTradDef, TabellaGlobale, EntitaLocale, TipoStruttura) VALUES (1, 'BASE', 'Struttura base', 0, 1, 'T', 'T', 0)", _
                 "INSERT INTO StruttureRighe (Codice, Conto, Sottoconto, NaturaConto, TipoConto, Parametro, Escludi, Rettifiche, Somma, CodStile, Decimali, DecimaliSD, VediInConsolid) VALUES (1, '01', '000', 'C', 'A', 0, 'F', 'F', '+', 0, -1, -1, 'F')")
        Sorveglia()
    End Sub

    ''' <summary>
    ''' A new layout's text: Inserisci › Formula opens the formula window, whose CONTO takes the
    ''' structure's account 01 from Selezione conto and goes into the text.
    ''' </summary>
    <Fact>
    Public Sub FormulaDiUnLayoutSenzaSocieta()
        Principale.Comando(11)
        Clicca(Figlia(Of StruttureTeste)(Principale), "Layout di stampa")
        Dim l As AppBase.Nota = Figlia(Of AppBase.Nota)(Principale)
        Clicca(l, "Inserisci")
        Scrivi(l, "txtDescrizione", "Relazione")
        Clicca(l, "Conferma")
        Clicca(l, "Testo")
        Dim Editor As frmNota = Figlia(Of frmNota)(Principale)
        AlProssimo("FormulaSintassi", Sub(fs)
                                          Dim Funzioni As DevExpress.XtraGrid.Views.Grid.GridView = CType(Campo(fs, "ZoomGrid"), AppComponents.AppGrid).GridView2
                                          For i As Integer = 0 To Funzioni.RowCount - 1
                                              If Funzioni.GetDataRow(i)("Sintassi") = "CONTO(Conto)" Then Funzioni.FocusedRowHandle = i
                                          Next
                                          AlProssimo("SelezionaConto", Sub(c) Invoca(c, "ViewConti_DoubleClick", CType(c, SelezionaConto).ListGrid.GridView2, EventArgs.Empty))
                                          Invoca(fs, "RepositoryItemConto_ButtonPressed", Nothing, Nothing)
                                          CType(Campo(fs, "Button1"), Button).PerformClick()
                                          CType(Campo(fs, "Button3"), Button).PerformClick()
                                      End Sub)
        Dim Voce As Object = CType(Campo(Editor, "Formula"), DorleMex.XtraBars.BarItem).Links(0)
        Voce.GetType.GetMethod("OnLinkClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Voce, Nothing)
        Assert.Equal("< Formula : CONTO('01') >", Editor.rtPad.Text.Trim)
        Assert.Empty(Eccezioni)
        Rispondi(DialogResult.No)
        Editor.Close()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Principale.MdiChildren
            f.Close()
        Next
        Principale.Close()
        FineSorveglianza()
    End Sub
End Class
