''' <summary>
''' The tables of a balance as GestioneRettificato's Tabelle command shows them: the list of the
''' balance's tables (TabelleTesta) and the editor of a table's cells (TabelleCelle).
''' </summary>
<Collection("Archivio")>
Public Class TabelleTests
    Private ReadOnly Arc As Archivio

    Public Sub New(ByVal Arc As Archivio)
        Me.Arc = Arc
    End Sub

    ''' <summary>
    ''' The head row of the balance, as GestioneRettificato hands it on.
    ''' </summary>
    Friend Shared Function Bilancio(ByVal Env As AppEnv) As DataRow
        Dim Teste As New AppDBBaseClass.BilanciTeste(Env.EnvConnLocal.Conn, "BilanciTeste")
        Teste.WhereString = "Codice = 1"
        Teste.GetTable()
        Return Teste.GetCurrentRow
    End Function

    ''' <summary>
    ''' The tables window of the balance 1 as OpenFormTabelleBil opens it.
    ''' </summary>
    Friend Shared Function ElencoTabelle(ByVal Env As AppEnv) As AppBase.TabelleTesta
        Dim Elenco As New AppBase.TabelleTesta
        Elenco.ElencoTipoBilRif.Add(New ValueDescriptionItem(CShort(1), "Bilancio"))
        Elenco.ElencoTipoBilRif.Add(New ValueDescriptionItem(CShort(2), "Bilancio Rettificato"))
        Elenco.AppEnv = Env
        Elenco.CodiceEntitaColl = 1
        Elenco.TipoTabelle = AppDBBaseClass.TabelleTeste.TipoTabella.BILANCIO
        Elenco.InfoEntitaColl = Bilancio(Env)
        Elenco.Show()
        Application.DoEvents()
        Return Elenco
    End Function

    ''' <summary>
    ''' A table added in the list gets the next table code, belongs to the balance and takes the
    ''' balance's language; Celle opens its cells.
    ''' </summary>
    <Fact>
    Public Sub NuovaTabella_ElencoECelle()
        Using Risposte As New Schermo
            Dim Env As AppEnv = Archivio.Accedi()
            Dim Elenco As AppBase.TabelleTesta = ElencoTabelle(Env)
            Try
                Dim Prossimo As Integer = CInt(Archivio.Valore(Archivio.Catalogo, "SELECT Valore FROM Contatori WHERE ID = 11")) + 1
                Schermo.Premi(Elenco, "CmdToolBar", 0)
                Schermo.Testo(Elenco, "txtCodInterno") = "CRED"
                Schermo.Testo(Elenco, "txtDescrizione") = "Crediti"
                Schermo.Testo(Elenco, "txtNumRighe") = "3"
                Schermo.Testo(Elenco, "txtNumColonne") = "2"
                Schermo.Premi(Elenco, "ConfToolBar", 0)
                Assert.Empty(Risposte.Messaggi)
                Assert.Equal("Crediti", Archivio.Valore(Archivio.Azienda, "SELECT Descrizione FROM TabelleTesta WHERE Codice = " & Prossimo & " AND CodEntitaColl = 1 AND Tipo = 2"))
                Assert.Equal(1, CInt(Archivio.Valore(Archivio.Azienda, "SELECT TraduzioneDefault FROM TabelleTesta WHERE Codice = " & Prossimo)))

                Schermo.Premi(Elenco, "CmdToolBar", "Celle")
                Dim Celle As Form = Application.OpenForms("TabelleCelle")
                Assert.NotNull(Celle)
                Assert.Equal("CRED - Crediti", Celle.Text)
                Celle.Close()
            Finally
                Elenco.Close()
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' The tables of the balance's structure (kind STRUTTURA_BILANCIO on the global database) are
    ''' generated into the balance as GestioneRettificato's Tabelle does (ObjCopy.CopiaTab), with
    ''' their cells and formulas, and the tables window lists them and calculates them.
    ''' </summary>
    <Fact>
    Public Sub TabelleGenerateDallaStruttura()
        Archivio.Esegui(Archivio.Catalogo, "DELETE FROM TabelleTesta WHERE Codice = 7001", "DELETE FROM TabelleCelle WHERE Codice = 7001", _
            "DELETE FROM TabelleCelleContTesto WHERE Codice = 7001", "DELETE FROM TabelleCelleForm WHERE Codice = 7001", "DELETE FROM TabelleCelleContNum WHERE Codice = 7001", _
            "INSERT INTO TabelleTesta (Codice, CodInterno, CodEntitaColl, Descrizione, Tipo, Natura, NumRighe, NumColonne, RiduzioneCifre, TraduzioneDefault, TipoBilRif) VALUES (7001, 'STR1', 5, 'Crediti da struttura', -2, 1, 1, 2, 0, 1, 1)", _
            "INSERT INTO TabelleCelle (Codice, PosRiga, PosCol, TipoContenuto, NumeroDecimali, AppCambioRidDec, Bordo) VALUES (7001, 1, 1, 1, -1, 'T', 0), (7001, 1, 2, 3, -1, 'T', 0)", _
            "INSERT INTO TabelleCelleContTesto (Codice, PosRiga, PosCol, CodTraduzione, Contenuto) VALUES (7001, 1, 1, 1, 'Crediti')", _
            "INSERT INTO TabelleCelleContNum (Codice, PosRiga, PosCol, Valore1, Valore2) VALUES (7001, 1, 2, 0, 0)", _
            "INSERT INTO TabelleCelleForm (Codice, PosRiga, PosCol, TipoFormula, Formula) VALUES (7001, 1, 2, 1, 'CONTO(''100'')')")
        Archivio.Esegui(Archivio.Azienda, "DELETE FROM TabelleTesta WHERE CodInterno = 'STR1'")
        Using Risposte As New Schermo
            Dim Env As AppEnv = Archivio.Accedi()
            AppObject.ObjCopy.CopiaTab(Env, Env.EnvConnGlobal.Conn, 1, 5, AppDBBaseClass.TabelleTeste.TipoTabella.BILANCIO, AppDBBaseClass.TabelleTeste.TipoTabella.STRUTTURA_BILANCIO, AppDBBaseClass.TabelleTeste.NaturaTabella.STANDARD)
            Dim Codice As Integer = CInt(Archivio.Valore(Archivio.Azienda, "SELECT Codice FROM TabelleTesta WHERE CodInterno = 'STR1' AND CodEntitaColl = 1 AND Tipo = 2"))
            Dim Elenco As AppBase.TabelleTesta = Nothing
            Dim Celle As AppBase.TabelleCelle = CelleTests.ApriCelle(Env, Codice, Elenco)
            Try
                Assert.Equal("STR1 - Crediti da struttura", Celle.Text)
                Assert.Equal("Crediti", CelleTests.Mostrato(Celle, 1, 1))
                Assert.Equal("1,000", CelleTests.Mostrato(Celle, 1, 2))
                Assert.Empty(Risposte.Messaggi)
            Finally
                Celle.Close()
                Elenco.Close()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The cells of an old table carried into a new one by their labels: a numeric cell takes the
    ''' values of the old cell with the same label, wherever it stands.
    ''' </summary>
    <Fact>
    Public Sub CelleDellaVecchiaTabellaPerEtichetta()
        Archivio.Esegui(Archivio.Azienda, "DELETE FROM TabelleCelle WHERE Codice IN (7101, 7102)", "DELETE FROM TabelleCelleContNum WHERE Codice IN (7101, 7102)", "DELETE FROM TabelleCelleEtichette WHERE Codice IN (7101, 7102)", _
            "INSERT INTO TabelleCelle (Codice, PosRiga, PosCol, TipoContenuto, NumeroDecimali, AppCambioRidDec, Bordo) VALUES (7101, 1, 1, 3, -1, 'T', 0), (7102, 2, 1, 3, -1, 'T', 0)", _
            "INSERT INTO TabelleCelleContNum (Codice, PosRiga, PosCol, Valore1, Valore2) VALUES (7101, 1, 1, 10, 20), (7102, 2, 1, 0, 0)", _
            "INSERT INTO TabelleCelleEtichette (Codice, PosRiga, PosCol, Etichetta) VALUES (7101, 1, 1, 'Crediti'), (7102, 2, 1, 'Crediti')")
        Using Risposte As New Schermo
            Dim Env As AppEnv = Archivio.Accedi()
            Call New AppBase.DETabelleTesta(Env, "TabelleTesta").AggiornaCelleTabellaByEtichette(7101, 7102)
        End Using
        Assert.Equal({"2 1 10.00 20.00"}, Archivio.Righe(Archivio.Azienda, "SELECT PosRiga, PosCol, CAST(Valore1 AS DECIMAL(19,2)), CAST(Valore2 AS DECIMAL(19,2)) FROM TabelleCelleContNum WHERE Codice = 7102"))
    End Sub
End Class
