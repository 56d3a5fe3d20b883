Imports StruttureTeste = AppBase.StruttureTeste
Imports StruttureRighe = AppBase.StruttureRighe

<Collection("Programma")>
Public Class StruttureTests
    Inherits Prova

    Public Sub New(ByVal Prg As Programma)
        MyBase.New(Prg)
        ' One structure with a line, its translation and its formula.
        Programma.Esegui(Programma.Catalogo, "DELETE FROM StruttureTeste", "DELETE FROM StruttureRighe", "DELETE FROM StruttureRigheTrad", "DELETE FROM StruttureRigheForm", _
                 "UPDATE Contatori SET Valore = 40 WHERE ID = 2", _
                 "INSERT INTO StruttureTeste (Codice, CodStruttura, DescStruttura, TipoCE, CodTradDef, TabellaGlobale, EntitaLocale, TipoStruttura) VALUES (1, 'BASE', 'Struttura base', 0, 1, 'T', 'T', 0)", _
                 "INSERT INTO StruttureRighe (Codice, Conto, Sottoconto, NaturaConto, TipoConto, Parametro, Escludi, Rettifiche, Somma, CodStile, Decimali, DecimaliSD, VediInConsolid) VALUES (1, '01', '000', 'C', 'A', 0, 'F', 'F', '+', 0, -1, -1, 'F')", _
                 "INSERT INTO StruttureRigheTrad (Codice, Conto, SottoConto, CodTraduzione, Descrizione) VALUES (1, '01', '000', 1, 'Crediti')", _
                 "INSERT INTO StruttureRigheForm (Codice, Conto, SottoConto, Tipo, Formula) VALUES (1, '01', '000', 1, '[02]')")
    End Sub

    ''' <summary>
    ''' The window of the menu's Strutture_Bilancio (AppMain.F11).
    ''' </summary>
    Private Function ApriStrutture() As StruttureTeste
        Principale.Comando(11)
        Return Figlia(Of StruttureTeste)(Principale)
    End Function

    ''' <summary>
    ''' The lines of a structure (the first one, BASE, unless told), opened from its row with Righe.
    ''' </summary>
    Private Function ApriRighe(Optional ByVal Riga As Integer = 0) As StruttureRighe
        Dim f As StruttureTeste = ApriStrutture()
        f.ListGrid.GridView2.FocusedRowHandle = Riga
        Application.DoEvents()
        Clicca(f, "Righe")
        Return Figlia(Of StruttureRighe)(Principale)
    End Function

    ''' <summary>
    ''' A new structure takes its code from the Strutture counter and is saved with its
    ''' description and default translation; a change of it is saved; a structure deleted takes its
    ''' lines, their translations and formulas along.
    ''' </summary>
    <Fact>
    Public Sub StrutturaCreataModificataEliminata()
        Dim f As StruttureTeste = ApriStrutture()
        Try
            Clicca(f, "Inserisci")
            Scrivi(f, "CodStruttura", "CEE")
            Scrivi(f, "DescStruttura", "Bilancio CEE")
            Scrivi(f, "CodTradDef", 1)
            Clicca(f, "Conferma")
            Assert.Equal({"1 BASE Struttura base 1 0 T", "41 CEE Bilancio CEE 1 0 T"}, Programma.Righe(Programma.Catalogo, "SELECT Codice, CodStruttura, DescStruttura, CodTradDef, TipoStruttura, EntitaLocale FROM StruttureTeste ORDER BY Codice"))

            Clicca(f, "Modifica")
            Scrivi(f, "DescStruttura", "Bilancio CEE abbreviato")
            Clicca(f, "Conferma")
            Assert.Equal({"Bilancio CEE abbreviato"}, Programma.Righe(Programma.Catalogo, "SELECT DescStruttura FROM StruttureTeste WHERE Codice = 41"))

            f.ListGrid.GridView2.FocusedRowHandle = 0
            Application.DoEvents()
            Rispondi(DialogResult.Yes)
            Clicca(f, "Elimina")
            Assert.Equal({"41"}, Programma.Righe(Programma.Catalogo, "SELECT Codice FROM StruttureTeste"))
            Assert.Equal({"0 0 0"}, Programma.Righe(Programma.Catalogo, "SELECT (SELECT COUNT(*) FROM StruttureRighe), (SELECT COUNT(*) FROM StruttureRigheTrad), (SELECT COUNT(*) FROM StruttureRigheForm)"))
            Assert.Empty(Inattesi)
        Finally
            f.Close()
        End Try
    End Sub


    ''' <summary>
    ''' The lines of a structure, opened from its row with Righe: a new account is saved with its
    ''' description in the structure's translation and its formula; a sub-account of it is added
    ''' under it; deleting the account takes the sub-account along.
    ''' </summary>
    <Fact>
    Public Sub RigheContiESottoconti()
        Dim f As StruttureTeste = ApriStrutture()
        Dim r As StruttureRighe = Nothing
        Try
            f.ListGrid.GridView2.FocusedRowHandle = 0
            Application.DoEvents()
            Clicca(f, "Righe")
            r = Figlia(Of StruttureRighe)(Principale)
            Assert.Equal("Struttura BASE - Struttura base", r.Text)
            Assert.Empty(Eccezioni)

            ' An account: Inserisci on an account row asks whether a sub-account is meant.
            Rispondi(DialogResult.No)
            Clicca(r, "Inserisci")
            Scrivi(r, "Conto", "02")
            Scrivi(r, "Descrizione", "Disponibilità liquide")
            Scrivi(r, "TipoConto", "A")
            Scrivi(r, "Formula", "[01]")
            Clicca(r, "Conferma")
            Assert.Equal({"1 02 000 A C +"}, Programma.Righe(Programma.Catalogo, "SELECT Codice, Conto, Sottoconto, TipoConto, NaturaConto, Somma FROM StruttureRighe WHERE Conto = '02'"))
            Assert.Equal({"1 02 000 1 Disponibilità liquide"}, Programma.Righe(Programma.Catalogo, "SELECT Codice, Conto, SottoConto, CodTraduzione, Descrizione FROM StruttureRigheTrad WHERE Conto = '02'"))
            Assert.Equal({"1 02 000 1 [01]"}, Programma.Righe(Programma.Catalogo, "SELECT Codice, Conto, SottoConto, Tipo, Formula FROM StruttureRigheForm WHERE Conto = '02'"))

            ' A sub-account of it.
            r.ListGrid.GridView2.FocusedRowHandle = 1
            Application.DoEvents()
            Rispondi(DialogResult.Yes)
            Clicca(r, "Inserisci")
            Scrivi(r, "SSottoConto", "001")
            Scrivi(r, "SDescrizione", "Cassa")
            Scrivi(r, "STipoConto", "A")
            Clicca(r, "Conferma")
            Assert.Equal({"1 02 001 A", "1 02 001 Cassa"}, _
                         Programma.Righe(Programma.Catalogo, "SELECT Codice, Conto, Sottoconto, TipoConto FROM StruttureRighe WHERE Sottoconto = '001' " & _
                                   "UNION ALL SELECT Codice, Conto, SottoConto, Descrizione FROM StruttureRigheTrad WHERE SottoConto = '001'"))

            ' The account deleted with its sub-account.
            ClicRiga(r, r.ListGrid.GridView2, 1)
            Rispondi(DialogResult.Yes)
            Clicca(r, "Elimina")
            Assert.Equal({"01 000"}, Programma.Righe(Programma.Catalogo, "SELECT Conto, Sottoconto FROM StruttureRighe"))
            Assert.Equal({"1 1"}, Programma.Righe(Programma.Catalogo, "SELECT (SELECT COUNT(*) FROM StruttureRigheTrad), (SELECT COUNT(*) FROM StruttureRigheForm)"))
            Assert.Empty(Inattesi)
            Assert.Empty(Eccezioni)
        Finally
            If r IsNot Nothing Then r.Close()
            f.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Annulla of a new sub-account leaves the editors on the sub-account focused in the list, and
    ''' a Modifica after it changes that one, not the last sub-account of the structure; so does a
    ''' Modifica after a new sub-account, inserted from a sub-account or from its account row.
    ''' </summary>
    <Fact>
    Public Sub SottocontoAnnullatoPoiModificato()
        Programma.Esegui(Programma.Catalogo, _
                 "INSERT INTO StruttureRighe (Codice, Conto, Sottoconto, NaturaConto, TipoConto, Parametro, Escludi, Rettifiche, Somma, CodStile, Decimali, DecimaliSD, VediInConsolid) VALUES (1, '01', '001', 'C', 'A', 0, 'F', 'F', '+', 0, -1, -1, 'F'), (1, '05', '000', 'C', 'P', 0, 'F', 'F', '+', 0, -1, -1, 'F'), (1, '05', '001', 'C', 'P', 0, 'F', 'F', '+', 0, -1, -1, 'F')", _
                 "INSERT INTO StruttureRigheTrad (Codice, Conto, SottoConto, CodTraduzione, Descrizione) VALUES (1, '01', '001', 1, 'Clienti'), (1, '05', '000', 1, 'Banche'), (1, '05', '001', 1, 'Banca uno')")
        Dim r As StruttureRighe = ApriRighe()
        Try
            r.ListGrid.GridView2.FocusedRowHandle = 0
            r.ListGrid.GridView2.SetMasterRowExpanded(0, True)
            Application.DoEvents()
            ClicRiga(r, r.ListGrid.ChildView, 0)
            Clicca(r, "Inserisci")
            Scrivi(r, "SSottoConto", "002")
            Scrivi(r, "SDescrizione", "Da annullare")
            Clicca(r, "Annulla")
            Assert.Equal("001 Clienti", CType(Campo(r, "SSottoConto"), Control).Text & " " & CType(Campo(r, "SDescrizione"), Control).Text)

            Clicca(r, "Modifica")
            Scrivi(r, "SDescrizione", "Clienti Italia")
            Clicca(r, "Conferma")
            Assert.Equal({"01 001 Clienti Italia", "05 001 Banca uno"}, Programma.Righe(Programma.Catalogo, "SELECT Conto, SottoConto, Descrizione FROM StruttureRigheTrad WHERE SottoConto = '001' ORDER BY Conto"))

            ' A new sub-account confirmed: the next Modifica changes the row the list shows focused.
            Assert.Equal("002 002", NuovoSottocontoPoiModificato(r, "002", "Clienti esteri"))

            ' The same from the collapsed account row, answering Yes: the list shows the new
            ' sub-account focused under it.
            r.ListGrid.GridView2.SetMasterRowExpanded(0, False)
            ClicRiga(r, r.ListGrid.GridView2, 0)
            Rispondi(DialogResult.Yes)
            Assert.Equal("003 003", NuovoSottocontoPoiModificato(r, "003", "Clienti altri"))
            Assert.Equal({"01 001 Clienti Italia", "01 002 Clienti esteri MOD", "01 003 Clienti altri MOD", "05 001 Banca uno"}, Programma.Righe(Programma.Catalogo, "SELECT Conto, SottoConto, Descrizione FROM StruttureRigheTrad WHERE SottoConto > '000' ORDER BY Conto, SottoConto"))

            ' A sub-account of the expanded account 01 clicked while account 05 (of another Tipo
            ' conto) is focused: it stands under 01, and its Modifica is saved.
            ClicRiga(r, r.ListGrid.GridView2, 1)
            ClicRiga(r, r.ListGrid.ChildView, 1)
            Clicca(r, "Modifica")
            Scrivi(r, "SDescrizione", "Clienti esteri")
            Clicca(r, "Conferma")
            Assert.Equal("01 002", r.ListGrid.GridView2.GetRowCellValue(r.ListGrid.GridView2.FocusedRowHandle, "Conto") & " " & r.ListGrid.ChildView.GetRowCellValue(r.ListGrid.ChildView.FocusedRowHandle, "SottoConto"))
            Assert.Equal({"01 002 Clienti esteri"}, Programma.Righe(Programma.Catalogo, "SELECT Conto, SottoConto, Descrizione FROM StruttureRigheTrad WHERE SottoConto = '002'"))
            Assert.Empty(Inattesi)
            Assert.Empty(Eccezioni)
        Finally
            r.Close()
        End Try
    End Sub

    ''' <summary>
    ''' A click on a row of a view of the list: the row is focused and the view takes the keyboard.
    ''' </summary>
    Private Sub ClicRiga(ByVal r As StruttureRighe, ByVal Vista As DevExpress.XtraGrid.Views.Grid.GridView, ByVal Riga As Integer)
        Vista.FocusedRowHandle = Riga
        r.ActiveControl = Campo(Campo(Vista, "host"), "grid")
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Inserisci and Conferma of a sub-account, then Modifica appending " MOD" to the description
    ''' the editors show, and Conferma: gives the sub-account the list focused after the first
    ''' Conferma and the one the editors showed.
    ''' </summary>
    Private Function NuovoSottocontoPoiModificato(ByVal r As StruttureRighe, ByVal Sottoconto As String, ByVal Descrizione As String) As String
        Clicca(r, "Inserisci")
        Scrivi(r, "SSottoConto", Sottoconto)
        Scrivi(r, "SDescrizione", Descrizione)
        Clicca(r, "Conferma")
        Dim Mostrato As String = r.ListGrid.FocusedView.GetRowCellValue(r.ListGrid.FocusedView.FocusedRowHandle, "SottoConto") & " " & CType(Campo(r, "SSottoConto"), Control).Text
        Clicca(r, "Modifica")
        Scrivi(r, "SDescrizione", CType(Campo(r, "SDescrizione"), Control).Text & " MOD")
        Clicca(r, "Conferma")
        Return Mostrato
    End Function

    ''' <summary>
    ''' With "Usa i valori del conto corrente" unticked a new sub-account and a new account start
    ''' empty, and what is typed is saved.
    ''' </summary>
    <Fact>
    Public Sub NuoviSenzaValoriDelContoCorrente()
        Dim r As StruttureRighe = ApriRighe()
        Try
            CType(Campo(r, "UsaPredef"), MenuItem).PerformClick()
            Rispondi(DialogResult.Yes)
            Clicca(r, "Inserisci")
            Assert.False(CType(Campo(r, "SDescrizione"), DorleMex.XtraEditors.ButtonEdit).Properties.Buttons(1).Enabled)
            Scrivi(r, "SSottoConto", "001")
            Scrivi(r, "SDescrizione", "Clienti")
            Clicca(r, "Conferma")
            Rispondi(DialogResult.No)
            Clicca(r, "Inserisci")
            Assert.Equal("", CType(Campo(r, "Conto"), Control).Text)
            Scrivi(r, "Conto", "02")
            Scrivi(r, "Descrizione", "Cassa")
            Clicca(r, "Conferma")
            Assert.Equal({"01 001 Clienti", "02 000 Cassa"}, Programma.Righe(Programma.Catalogo, "SELECT Conto, SottoConto, Descrizione FROM StruttureRigheTrad WHERE Conto > '01' OR SottoConto > '000' ORDER BY Conto"))
            Assert.Empty(Eccezioni)
        Finally
            r.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The first button of an account's description opens its translations: one in English is
    ''' saved beside the description in the structure's own language.
    ''' </summary>
    <Fact>
    Public Sub TraduzioneDiUnConto()
        Dim r As StruttureRighe = ApriRighe()
        Clicca(r, "Modifica")
        Invoca(r, "Descrizione_ButtonClick", r, New DorleMex.XtraEditors.Controls.ButtonClickEventArgs(0, 0, 0))
        Dim t As AppBase.StruttureRigheTrad = Campo(r, "righeTrad")
        Assert.Equal("Definizione traduzioni", t.Text)
        Clicca(t, "Inserisci")
        Scrivi(t, "CodTraduzione", 2)
        Scrivi(t, "Descrizione", "Receivables")
        Clicca(t, "Conferma")
        Assert.Equal({"1 Crediti", "2 Receivables"}, Programma.Righe(Programma.Catalogo, "SELECT CodTraduzione, Descrizione FROM StruttureRigheTrad WHERE Codice = 1 AND Conto = '01' ORDER BY CodTraduzione"))
        t.Close()
        Clicca(r, "Annulla")
        Assert.Empty(Inattesi)
        Assert.Empty(Eccezioni)
    End Sub

    ''' <summary>
    ''' The lines read with all their translations: a description changed in English stays an
    ''' English translation, beside the structure's own.
    ''' </summary>
    <Fact>
    Public Sub DescrizioneDiUnaTraduzioneCambiata()
        Programma.Esegui(Programma.Catalogo, "INSERT INTO StruttureRigheTrad (Codice, Conto, SottoConto, CodTraduzione, Descrizione) VALUES (1, '01', '000', 2, 'Receivables')")
        Dim t As New DEStruttureRighe(Prg.Env.EnvConnGlobal.Conn, "Conti")
        t.GetTable()
        t.GetDefaultView.Table.Select("CodTraduzione = 2")(0)("Descrizione") = "Trade receivables"
        t.Update()
        Assert.Equal({"1 Crediti", "2 Trade receivables"}, Programma.Righe(Programma.Catalogo, "SELECT CodTraduzione, Descrizione FROM StruttureRigheTrad ORDER BY CodTraduzione"))
    End Sub

    ''' <summary>
    ''' A line with no description in the structure's language is given one, then changed again
    ''' before the lines are read anew: the second change is saved too.
    ''' </summary>
    <Fact>
    Public Sub DescrizioneNuovaCambiataDueVolte()
        Programma.Esegui(Programma.Catalogo, "DELETE FROM StruttureRigheTrad")
        Dim t As New DEStruttureRighe(Prg.Env.EnvConnGlobal.Conn, "Conti", 1)
        t.GetTable()
        For Each Testo As String In {"Crediti", "Crediti verso clienti"}
            t.GetDefaultView.Table.Rows(0)("Descrizione") = Testo
            t.Update()
        Next
        Assert.Equal({"1 Crediti verso clienti"}, Programma.Righe(Programma.Catalogo, "SELECT CodTraduzione, Descrizione FROM StruttureRigheTrad"))
    End Sub

    ''' <summary>
    ''' DESelezionaConto's short constructors list the accounts of a structure whatever their type.
    ''' </summary>
    <Fact>
    Public Sub ContiDellaStrutturaSenzaFiltroDiTipo()
        Dim c As New DESelezionaConto(Prg.Env.EnvConnGlobal.Conn, "Conti", True, 1, 1, DESelezionaConto.TipoConto.Conto)
        c.GetTable()
        Assert.Equal(1, c.RecordCount)
    End Sub

    ''' <summary>
    ''' The squaring parameter of an account is chosen among those of its category and saved;
    ''' Stampe, Parametri delle voci di conto prints the lines of the structure that carry one, and
    ''' Formule delle voci di conto their formulas.
    ''' </summary>
    <Fact>
    Public Sub ParametroDiQuadraturaEStampa()
        Programma.Esegui(Programma.Catalogo, "DELETE FROM ParametriVociConto", _
                 "INSERT INTO ParametriVociConto (Tipo, CodiceDb, Descrizione, Categoria, UsaInConto, UsaInSottoconto) VALUES (2, 10, 'Stato patrimoniale', NULL, NULL, NULL)", _
                 "INSERT INTO ParametriVociConto (Tipo, CodiceDb, Descrizione, Categoria, UsaInConto, UsaInSottoconto) VALUES (1, 101, 'Totale crediti', 10, 'T', 'T')")
        Dim r As StruttureRighe = ApriRighe()
        Clicca(r, "Modifica")
        Scrivi(r, "Categoria", 10)
        Invoca(r, "Categoria_CloseUp", r, Nothing)
        Scrivi(r, "Quadratura", 101)
        Clicca(r, "Conferma")
        Assert.Equal({"101 10"}, Programma.Righe(Programma.Catalogo, "SELECT SR.Parametro, PVC.Categoria FROM StruttureRighe SR INNER JOIN ParametriVociConto PVC ON PVC.Tipo = 1 AND PVC.CodiceDb = SR.Parametro WHERE SR.Conto = '01'"))

        Dim Viewer As AppBase.frmReportView = Nothing
        Rispondi(DialogResult.OK)
        AlProssimo("frmReportView", Sub(v As Form)
                                        Viewer = v
                                        v.DialogResult = DialogResult.OK
                                    End Sub)
        Invoca(r, "MenuItem2_Click", r, EventArgs.Empty)
        Assert.Equal("rptParametriVociConto.rpt", Viewer.rptName)
        Using Mostra As New AppBase.frmReportView
            Mostra.rptPath = AppDomain.CurrentDomain.BaseDirectory & "\Report"
            Mostra.rptName = Viewer.rptName
            Mostra.rptTable = Viewer.rptTable
            Mostra.rptParameters = Viewer.rptParameters
            Mostra.Show()
            Dim Stampa As String = CType(Campo(Campo(Mostra, "CrystalReportViewer1"), "pageView"), TextBox).Text
            Assert.Contains("PARAMETRI DELLE VOCI DI CONTO - Struttura BASE - Struttura base", Stampa)
            Assert.Contains("Conto / sottoconto  : 01 / 000  Crediti", Stampa)
            Assert.Contains("Parametro           : 101  Totale crediti   Categoria: 10", Stampa)
        End Using

        ' Formule delle voci di conto.
        Rispondi(DialogResult.OK)
        AlProssimo("frmReportView", Sub(v As Form)
                                        Viewer = v
                                        v.DialogResult = DialogResult.OK
                                    End Sub)
        Invoca(r, "MenuItem5_Click", r, EventArgs.Empty)
        Assert.Equal("rptFormuleVociConto.rpt", Viewer.rptName)
        Using Mostra As New AppBase.frmReportView
            Mostra.rptPath = AppDomain.CurrentDomain.BaseDirectory & "\Report"
            Mostra.rptName = Viewer.rptName
            Mostra.rptTable = Viewer.rptTable
            Mostra.rptParameters = Viewer.rptParameters
            Mostra.Show()
            Dim Stampa As String = CType(Campo(Campo(Mostra, "CrystalReportViewer1"), "pageView"), TextBox).Text
            Assert.Contains("FORMULE DELLE VOCI DI CONTO - Struttura BASE - Struttura base", Stampa)
            Assert.Contains("Formula (tipo 1) : [02]", Stampa)
        End Using
        Assert.Empty(Eccezioni)
    End Sub

    ''' <summary>
    ''' Copia parametri: the squaring parameters of the structure picked in the list replace those
    ''' of this structure, line by line; the lines it lacks are counted as not copied.
    ''' </summary>
    <Fact>
    Public Sub ParametriCopiatiDaUnAltraStruttura()
        Programma.Esegui(Programma.Catalogo, "DELETE FROM ParametriVociConto", _
                 "INSERT INTO ParametriVociConto (Tipo, CodiceDb, Descrizione, Categoria, UsaInConto, UsaInSottoconto) VALUES (2, 10, 'Stato patrimoniale', NULL, NULL, NULL)", _
                 "INSERT INTO ParametriVociConto (Tipo, CodiceDb, Descrizione, Categoria, UsaInConto, UsaInSottoconto) VALUES (1, 101, 'Totale crediti', 10, 'T', 'T')", _
                 "INSERT INTO ParametriVociConto (Tipo, CodiceDb, Descrizione, Categoria, UsaInConto, UsaInSottoconto) VALUES (1, 102, 'Totale debiti', 10, 'T', 'T')", _
                 "UPDATE StruttureRighe SET Parametro = 101 WHERE Codice = 1", _
                 "INSERT INTO StruttureRighe (Codice, Conto, Sottoconto, NaturaConto, TipoConto, Parametro, Escludi, Rettifiche, Somma, CodStile, Decimali, DecimaliSD, VediInConsolid) VALUES (1, '05', '000', 'C', 'P', 102, 'F', 'F', '+', 0, -1, -1, 'F')", _
                 "INSERT INTO StruttureRigheTrad (Codice, Conto, SottoConto, CodTraduzione, Descrizione) VALUES (1, '05', '000', 1, 'Debiti')", _
                 "INSERT INTO StruttureTeste (Codice, CodStruttura, DescStruttura, TipoCE, CodTradDef, TabellaGlobale, EntitaLocale, TipoStruttura) VALUES (2, 'COPIA', 'Struttura copia', 0, 1, 'T', 'T', 0)", _
                 "INSERT INTO StruttureRighe (Codice, Conto, Sottoconto, NaturaConto, TipoConto, Parametro, Escludi, Rettifiche, Somma, CodStile, Decimali, DecimaliSD, VediInConsolid) VALUES (2, '01', '000', 'C', 'A', 102, 'F', 'F', '+', 0, -1, -1, 'F')", _
                 "INSERT INTO StruttureRigheTrad (Codice, Conto, SottoConto, CodTraduzione, Descrizione) VALUES (2, '01', '000', 1, 'Crediti')")
        Dim r As StruttureRighe = ApriRighe(1)
        Assert.Equal("Struttura COPIA - Struttura copia", r.Text)
        Dim Scelta As String = ""
        AlProssimo("SelezionaStruttureXBRL", Sub(d As Form)
                                                 Dim Lista As AppComponents.AppGrid = Campo(d, "ZoomGrid")
                                                 Lista.GridView2.FocusedRowHandle = 0
                                                 Scelta = Lista.GridView2.GetDataRow(0)("CodStruttura")
                                                 d.DialogResult = DialogResult.OK
                                             End Sub)
        Dim Testi As New List(Of String)
        RispondiInOrdine(Testi, DialogResult.Yes, DialogResult.OK)
        Invoca(r, "MICopiaParametri_Click", r, EventArgs.Empty)
        Assert.Equal("BASE", Scelta)
        Assert.Equal({"I parametri esistenti verranno cancellati." & vbLf & "Copiare i parametri di bilancio?", "Parametri copiati 1 di 2."}, Testi.ToArray)
        Assert.Equal({"2 01 101"}, Programma.Righe(Programma.Catalogo, "SELECT Codice, Conto, Parametro FROM StruttureRighe WHERE Codice = 2"))
        Assert.Empty(Eccezioni)
    End Sub

    ''' <summary>
    ''' Layout opens the print layouts of the structure for the account's type; the one picked
    ''' opens its columns for the account, and a column entered there is saved with its content,
    ''' period, currency, style, alignment and borders.
    ''' </summary>
    <Fact>
    Public Sub ColonneDiUnLayoutPerUnConto()
        Programma.Esegui(Programma.Catalogo, "DELETE FROM StampaTemplateTeste", "DELETE FROM StampaTemplateColonne", _
                 "INSERT INTO StampaTemplateTeste (Codice, CodInterno, CodStruttura, Descrizione, TipoConto) VALUES (7, 'L1', 1, 'Layout stato patrimoniale', 'A,P')", _
                 "INSERT INTO StampaTemplateTeste (Codice, CodInterno, CodStruttura, Descrizione, TipoConto) VALUES (8, 'L2', 1, 'Layout conto economico', 'C,R')")
        Dim r As StruttureRighe = ApriRighe()
        Clicca(r, "Layout")
        Dim Zoom As AppWindows.ZoomForm = Figlia(Of AppWindows.ZoomForm)(Principale)
        Assert.Equal(1, Zoom.ZoomGrid.GridView2.RowCount)
        Zoom.ZoomGrid.GridView2.FocusedRowHandle = 0
        Invoca(Zoom, "SelectFocusedRow")
        Dim c As AppBase.TemplateColonne = Figlia(Of AppBase.TemplateColonne)(Principale)
        Assert.Equal(" Layout: L1 - Layout stato patrimoniale", c.FormStatusBar.Panels(0).Text)
        Assert.Equal("01 000 - Crediti", CType(Campo(c, "LSDescConto"), Label).Text)

        Clicca(c, "Inserisci")
        Scrivi(c, "Posizione", 1)
        Scrivi(c, "TipoContenuto", CInt(TemplateTipoContenuto.Importo))
        Scrivi(c, "Periodo", "B")
        Scrivi(c, "Divisa", 2)
        Scrivi(c, "Stile", -1)
        Scrivi(c, "Allineamento", 2S)
        Scrivi(c, "BordoLatoUp", "T")
        Invoca(c, "BordoLatoUp_Validated", c, EventArgs.Empty)
        Scrivi(c, "BordoLatoDx", "F")
        Invoca(c, "BordoLatoDx_Validated", c, EventArgs.Empty)
        Clicca(c, "Conferma")
        Assert.Equal({"7 01 000 1 1 F 1 2 B -1 2 36865"}, Programma.Righe(Programma.Catalogo, "SELECT Codice, Conto, Sottoconto, Posizione, TipoContenuto, NoContenuto, TipoBilancio, Divisa, Periodo, Stile, Allineamento, Bordo FROM StampaTemplateColonne"))
        Assert.Empty(Inattesi)
        Assert.Empty(Eccezioni)
    End Sub

    ''' <summary>
    ''' The lines of an XBRL structure come from its taxonomy: Inserisci is refused.
    ''' </summary>
    <Fact>
    Public Sub StrutturaXBRLSenzaNuoveRighe()
        Programma.Esegui(Programma.Catalogo, "UPDATE StruttureTeste SET TipoStruttura = 1 WHERE Codice = 1")
        Dim r As StruttureRighe = ApriRighe()
        Dim Testi As New List(Of String)
        RispondiInOrdine(Testi, DialogResult.OK)
        Clicca(r, "Inserisci")
        Attendi(300)
        Assert.Equal({"Nelle strutture XBRL non è possibile inserire conti o sottoconti."}, Testi.ToArray)
        Assert.Equal({"1"}, Programma.Righe(Programma.Catalogo, "SELECT COUNT(*) FROM StruttureRighe"))
        Assert.Empty(Eccezioni)
    End Sub

    ''' <summary>
    ''' A squaring parameter already held by another line cannot be chosen, and a sub-account
    ''' cannot have a type other than its account's.
    ''' </summary>
    <Fact>
    Public Sub ParametroGiaUsatoETipoContoDiverso()
        Programma.Esegui(Programma.Catalogo, "DELETE FROM ParametriVociConto", _
                 "INSERT INTO ParametriVociConto (Tipo, CodiceDb, Descrizione, Categoria, UsaInConto, UsaInSottoconto) VALUES (2, 10, 'Stato patrimoniale', NULL, NULL, NULL)", _
                 "INSERT INTO ParametriVociConto (Tipo, CodiceDb, Descrizione, Categoria, UsaInConto, UsaInSottoconto) VALUES (1, 101, 'Totale crediti', 10, 'T', 'T')", _
                 "INSERT INTO StruttureRighe (Codice, Conto, Sottoconto, NaturaConto, TipoConto, Parametro, Escludi, Rettifiche, Somma, CodStile, Decimali, DecimaliSD, VediInConsolid) VALUES (1, '05', '000', 'C', 'A', 101, 'F', 'F', '+', 0, -1, -1, 'F')")
        Dim r As StruttureRighe = ApriRighe()
        Dim Testi As New List(Of String)
        Clicca(r, "Modifica")
        Scrivi(r, "Categoria", 10)
        Invoca(r, "Categoria_CloseUp", r, Nothing)
        Scrivi(r, "Quadratura", 101)
        Dim Chiusura As New System.ComponentModel.CancelEventArgs
        RispondiInOrdine(Testi, DialogResult.OK)
        Invoca(r, "Quadratura_QueryCloseUp", r, Chiusura)
        Attendi(300)
        Assert.True(Chiusura.Cancel)
        Assert.Equal({"Il parametro di quadratura Totale crediti è già assegnato a 05."}, Testi.ToArray)
        Clicca(r, "Annulla")

        Testi.Clear()
        r.ListGrid.GridView2.FocusedRowHandle = 0
        Application.DoEvents()
        RispondiInOrdine(Testi, DialogResult.Yes, DialogResult.OK)
        Clicca(r, "Inserisci")
        Scrivi(r, "SSottoConto", "001")
        Scrivi(r, "SDescrizione", "Crediti verso clienti")
        Scrivi(r, "STipoConto", "P")
        Clicca(r, "Conferma")
        Attendi(300)
        Assert.Equal({"Inserire un sottoconto del conto selezionato?", "Attenzione, tipo conto diverso da quello del conto."}, Testi.ToArray)
        Assert.Equal({"0"}, Programma.Righe(Programma.Catalogo, "SELECT COUNT(*) FROM StruttureRighe WHERE Sottoconto = '001'"))
        Clicca(r, "Annulla")
        Assert.Empty(Eccezioni)
    End Sub

    ''' <summary>
    ''' A squaring parameter held by a sub-account cannot be chosen for another sub-account of the
    ''' same account; a sub-account keeps its own.
    ''' </summary>
    <Fact>
    Public Sub ParametroGiaUsatoDaUnAltroSottoconto()
        Programma.Esegui(Programma.Catalogo, "DELETE FROM ParametriVociConto", _
                 "INSERT INTO ParametriVociConto (Tipo, CodiceDb, Descrizione, Categoria, UsaInConto, UsaInSottoconto) VALUES (2, 10, 'Stato patrimoniale', NULL, NULL, NULL)", _
                 "INSERT INTO ParametriVociConto (Tipo, CodiceDb, Descrizione, Categoria, UsaInConto, UsaInSottoconto) VALUES (1, 101, 'Totale crediti', 10, 'T', 'T')", _
                 "INSERT INTO StruttureRighe (Codice, Conto, Sottoconto, NaturaConto, TipoConto, Parametro, Escludi, Rettifiche, Somma, CodStile, Decimali, DecimaliSD, VediInConsolid) VALUES (1, '01', '001', 'C', 'A', 101, 'F', 'F', '+', 0, -1, -1, 'F'), (1, '01', '002', 'C', 'A', 0, 'F', 'F', '+', 0, -1, -1, 'F')")
        Dim r As StruttureRighe = ApriRighe()
        Dim Testi As New List(Of String)
        r.ListGrid.GridView2.SetMasterRowExpanded(0, True)
        For Each Riga As Integer In {1, 0}
            ClicRiga(r, r.ListGrid.ChildView, Riga)
            Clicca(r, "Modifica")
            Scrivi(r, "SCategoria", 10)
            Invoca(r, "SCategoria_CloseUp", r, Nothing)
            Scrivi(r, "SQuadratura", 101)
            Dim Chiusura As New System.ComponentModel.CancelEventArgs
            If Riga = 1 Then RispondiInOrdine(Testi, DialogResult.OK)
            Invoca(r, "SQuadratura_QueryCloseUp", r, Chiusura)
            Attendi(300)
            Assert.Equal(Riga = 1, Chiusura.Cancel)
            Clicca(r, "Annulla")
        Next
        Assert.Equal({"Il parametro di quadratura Totale crediti è già assegnato a 01 001."}, Testi.ToArray)
        r.Close()
        Assert.Empty(Eccezioni)
    End Sub

    ''' <summary>
    ''' A user of the Users group sees on the Strutture screen only the structure given to him in
    ''' Utenti › Strutture; the administrator sees every structure.
    ''' </summary>
    <Fact>
    Public Sub UnUtenteVedeSoloLeSueStrutture()
        Programma.Esegui(Programma.Catalogo, "DELETE FROM Utenti_ACL WHERE UserId = 9", "DELETE FROM Utenti WHERE UserID = 9", "DELETE FROM UtentiStrutture", _
                 "INSERT INTO StruttureTeste (Codice, CodStruttura, DescStruttura, TipoCE, CodTradDef, TabellaGlobale, EntitaLocale, TipoStruttura) VALUES (2, 'CEE', 'Bilancio CEE', 0, 1, 'T', 'T', 0)", _
                 "INSERT INTO Utenti (UserID, UserName, Password, EntitaLocale) VALUES (9, 'verdi', 'verdi', 'T')", _
                 "INSERT INTO Utenti_ACL (CodApp, UserId, GruppoID, Area) VALUES (27, 9, 1, 'F')", _
                 "INSERT INTO UtentiStrutture (UserID, StrutturaID) VALUES (9, 2)")
        Dim f As StruttureTeste = ApriStrutture()
        Assert.Equal(2, f.ListGrid.GridView2.RowCount)
        f.Close()

        Dim Utente As New AppEnv(EnvCodApp.APP_BILANCIO)
        Utente.EnvConnGlobal.EnvConnOpen()
        Utente.EnvLogin.UserName = "verdi"
        Utente.EnvLogin.Password = "verdi"
        Utente.EnvLogin.GetLogin(Utente.EnvConnGlobal.Conn, Utente.CodiceApplicazione)
        Principale.AppEnv = Utente
        f = ApriStrutture()
        Assert.Equal(1, f.ListGrid.GridView2.RowCount)
        Assert.Equal("CEE", f.ListGrid.GridView2.GetDataRow(0)("CodStruttura"))
        f.Close()
        Assert.Empty(Eccezioni)
    End Sub

    ''' <summary>
    ''' Two structures exported to XML and imported where each one's code is the other's: each
    ''' replaces the structure of its name with its own lines.
    ''' </summary>
    <Fact>
    Public Sub StruttureImportateConCodiciScambiati()
        Programma.Esegui(Programma.Catalogo, _
                 "INSERT INTO StruttureTeste (Codice, CodStruttura, DescStruttura, TipoCE, CodTradDef, TabellaGlobale, EntitaLocale, TipoStruttura) VALUES (2, 'CEE', 'Bilancio CEE', 0, 1, 'T', 'T', 0)", _
                 "INSERT INTO StruttureRighe (Codice, Conto, Sottoconto, NaturaConto, TipoConto, Parametro, Escludi, Rettifiche, Somma, CodStile, Decimali, DecimaliSD, VediInConsolid) VALUES (2, '02', '000', 'C', 'A', 0, 'F', 'F', '+', 0, -1, -1, 'F')")
        Dim NomeFile As String = Path.Combine(Prg.Cartella, "Strutture.xml")
        Call New ImpExpStrutture(Prg.Env).EsportaXML(NomeFile)
        Programma.Esegui(Programma.Catalogo, "UPDATE StruttureTeste SET Codice = 3 WHERE Codice = 1", "UPDATE StruttureTeste SET Codice = 1 WHERE Codice = 2", "UPDATE StruttureTeste SET Codice = 2 WHERE Codice = 3")

        Call New ImpExpStrutture(Prg.Env).ImportaXML(NomeFile)
        Assert.Equal({"1 CEE 02", "2 BASE 01"}, Programma.Righe(Programma.Catalogo, "SELECT t.Codice, t.CodStruttura, r.Conto FROM StruttureTeste t INNER JOIN StruttureRighe r ON r.Codice = t.Codice ORDER BY t.Codice"))
    End Sub

End Class
