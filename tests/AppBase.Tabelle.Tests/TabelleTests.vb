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
End Class
