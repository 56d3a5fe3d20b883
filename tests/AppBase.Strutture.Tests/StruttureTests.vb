Imports StruttureTeste = AppBase.StruttureTeste
Imports StruttureRighe = AppBase.StruttureRighe

<Collection("Programma")>
Public Class StruttureTests
    Inherits Prova

    Public Sub New(ByVal Prg As Programma)
        MyBase.New(Prg)
        ' One structure with a line, its translation and its formula.
        Prg.Dati("DELETE FROM StruttureTeste", "DELETE FROM StruttureRighe", "DELETE FROM StruttureRigheTrad", "DELETE FROM StruttureRigheForm", _
                 "UPDATE Contatori SET Valore = 40 WHERE ID = 2", _
                 "INSERT INTO StruttureTeste (Codice, CodStruttura, DescStruttura, TipoCE, CodTradDef, TabellaGlobale, EntitaLocale, TipoStruttura) VALUES (1, 'BASE', 'Struttura base', 0, 1, 'T', 'T', 0)", _
                 "INSERT INTO StruttureRighe (Codice, Conto, Sottoconto, NaturaConto, TipoConto, Parametro, Escludi, Rettifiche, Somma, CodStile, Decimali, DecimaliSD, VediInConsolid) VALUES (1, '01', '000', 'C', 'A', 0, 'F', 'F', '+', 0, -1, -1, 'F')", _
                 "INSERT INTO StruttureRigheTrad (Codice, Conto, SottoConto, CodTraduzione, Descrizione) VALUES (1, '01', '000', 1, 'Crediti')", _
                 "INSERT INTO StruttureRigheForm (Codice, Conto, SottoConto, Tipo, Formula) VALUES (1, '01', '000', 1, '[02]')")
    End Sub

    ''' <summary>
    ''' The window as the menu's Strutture_Bilancio (AppMain.F11) opens it.
    ''' </summary>
    Private Function ApriStrutture() As StruttureTeste
        Dim f As New StruttureTeste()
        f.MdiParent = Principale
        f.AppEnv = Prg.Env
        f.Show()
        Application.DoEvents()
        Return f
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
            Assert.Equal({"1 BASE Struttura base 1 0 T", "41 CEE Bilancio CEE 1 0 T"}, Prg.Righe("SELECT Codice, CodStruttura, DescStruttura, CodTradDef, TipoStruttura, EntitaLocale FROM StruttureTeste ORDER BY Codice"))

            Clicca(f, "Modifica")
            Scrivi(f, "DescStruttura", "Bilancio CEE abbreviato")
            Clicca(f, "Conferma")
            Assert.Equal({"Bilancio CEE abbreviato"}, Prg.Righe("SELECT DescStruttura FROM StruttureTeste WHERE Codice = 41"))

            f.ListGrid.GridView2.FocusedRowHandle = 0
            Application.DoEvents()
            Rispondi(DialogResult.Yes)
            Clicca(f, "Elimina")
            Assert.Equal({"41"}, Prg.Righe("SELECT Codice FROM StruttureTeste"))
            Assert.Equal({"0 0 0"}, Prg.Righe("SELECT (SELECT COUNT(*) FROM StruttureRighe), (SELECT COUNT(*) FROM StruttureRigheTrad), (SELECT COUNT(*) FROM StruttureRigheForm)"))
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
            Assert.Equal({"1 02 000 A C +"}, Prg.Righe("SELECT Codice, Conto, Sottoconto, TipoConto, NaturaConto, Somma FROM StruttureRighe WHERE Conto = '02'"))
            Assert.Equal({"1 02 000 1 Disponibilità liquide"}, Prg.Righe("SELECT Codice, Conto, SottoConto, CodTraduzione, Descrizione FROM StruttureRigheTrad WHERE Conto = '02'"))
            Assert.Equal({"1 02 000 1 [01]"}, Prg.Righe("SELECT Codice, Conto, SottoConto, Tipo, Formula FROM StruttureRigheForm WHERE Conto = '02'"))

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
                         Prg.Righe("SELECT Codice, Conto, Sottoconto, TipoConto FROM StruttureRighe WHERE Sottoconto = '001' " & _
                                   "UNION ALL SELECT Codice, Conto, SottoConto, Descrizione FROM StruttureRigheTrad WHERE SottoConto = '001'"))

            ' The account deleted with its sub-account.
            r.ListGrid.GridView2.FocusedRowHandle = 1
            Application.DoEvents()
            Rispondi(DialogResult.Yes)
            Clicca(r, "Elimina")
            Assert.Equal({"01 000"}, Prg.Righe("SELECT Conto, Sottoconto FROM StruttureRighe"))
            Assert.Equal({"1 1"}, Prg.Righe("SELECT (SELECT COUNT(*) FROM StruttureRigheTrad), (SELECT COUNT(*) FROM StruttureRigheForm)"))
            Assert.Empty(Inattesi)
            Assert.Empty(Eccezioni)
        Finally
            If r IsNot Nothing Then r.Close()
            f.Close()
        End Try
    End Sub

End Class
