''' <summary>
''' The tables of an aggregated balance summed from the tables of the companies' balances with the
''' same internal code (AggregatoreTabelle, set up as the aggregation of a balance is: the
''' aggregated balance's head row and its aggregation rules).
''' </summary>
<Collection("Archivio")>
Public Class AggregazioneTests
    Private ReadOnly Arc As Archivio

    Public Sub New(ByVal Arc As Archivio)
        Me.Arc = Arc
    End Sub

    ''' <summary>
    ''' A table AGG (2 rows, 2 columns) of the balance Bilancio on the database Db, of the kind
    ''' Tipo and nature Natura, with the amounts of its cells (row, column, content type, Valore1,
    ''' Valore2).
    ''' </summary>
    Private Shared Sub TabellaAgg(ByVal Db As String, ByVal Codice As Integer, ByVal Bilancio As Integer, ByVal Tipo As Integer, ByVal Natura As Integer, ByVal NumRighe As Integer, ByVal ParamArray Celle()() As Object)
        Dim C As String = Codice.ToString
        Archivio.Esegui(Db, "DELETE FROM TabelleTesta WHERE Codice = " & C, "DELETE FROM TabelleCelle WHERE Codice = " & C, "DELETE FROM TabelleCelleContNum WHERE Codice = " & C, _
            "INSERT INTO TabelleTesta (Codice, CodInterno, CodEntitaColl, Descrizione, Tipo, Natura, NumRighe, NumColonne, RiduzioneCifre, TraduzioneDefault, TipoBilRif) VALUES (" & C & ", 'AGG', " & Bilancio & ", 'Aggregata', " & Tipo & ", " & Natura & ", " & NumRighe & ", 2, 0, 1, 1)")
        For Each Cella() As Object In Celle
            Archivio.Esegui(Db, "INSERT INTO TabelleCelle (Codice, PosRiga, PosCol, TipoContenuto, NumeroDecimali, AppCambioRidDec, Bordo) VALUES (" & C & ", " & Cella(0) & ", " & Cella(1) & ", " & Cella(2) & ", -1, 'T', 0)", _
                "INSERT INTO TabelleCelleContNum (Codice, PosRiga, PosCol, Valore1, Valore2) VALUES (" & C & ", " & Cella(0) & ", " & Cella(1) & ", " & Cella(3) & ", " & Cella(4) & ")")
        Next
    End Sub

    Private Shared Function Aggregatore(ByVal Env As AppEnv, ByVal RiduzioneCifre As Integer) As AppBase.AggregatoreTabelle
        Dim Teste As New AppDBBaseClass.BilanciTeste(Env.EnvConnLocal.Conn, "BilanciTeste")
        Teste.WhereString = "Codice = 2"
        Teste.GetTable()
        Dim Regole As New AppDBBaseClass.RegoleAggregazione(Env.EnvConnLocal.Conn, "RegoleAggregazione")
        Regole.WhereString = "BilancioID=? AND CodBilancio>0"
        Regole.Param(0) = 2
        Regole.GetTable()
        Dim Aggr As New AppBase.AggregatoreTabelle(Env)
        Aggr.BilancioAggregato = Teste.GetCurrentRow
        Aggr.RegoleAggregazione = Regole.GetDataTable.Select()
        Aggr.RiduzioneCifreImporti = RiduzioneCifre
        Return Aggr
    End Function

    Private Shared Function Valore(ByVal Riga As Integer, ByVal Colonna As Integer, ByVal Campo As String) As Decimal
        Return CDec(Archivio.Valore(Archivio.Azienda, "SELECT " & Campo & " FROM TabelleCelleContNum WHERE Codice = 920 AND PosRiga = " & Riga & " AND PosCol = " & Colonna))
    End Function

    ''' <summary>
    ''' The aggregated balance 2 of the company 961 sums its own balance 1 (factor 1) and the
    ''' balance 1 of the company 962 (factor 0.5): an amount cell adds the second-currency values
    ''' times the factor, reduced by the digits asked; a number cell adds both values as they are; a
    ''' cell of another content type in a company is left out and reported.
    ''' </summary>
    <Fact>
    Public Sub AggregaTabelle_SommaPerRegoleEFattori()
        Archivio.Esegui(Archivio.Azienda, "DELETE FROM BilanciTeste WHERE Codice = 2", "DELETE FROM RegoleAggregazione WHERE BilancioID = 2", _
            "INSERT INTO BilanciTeste (Codice, DescBilancio, CodStruttura, CodTradDef, Tipo, Periodo, Predefinito, Origine, Ambito, PerConsolidare) VALUES (2, 'Aggregato 2023', 5, 1, 1, 601, 'F', 1, 0, 'F')", _
            "INSERT INTO RegoleAggregazione (BilancioID, CodAzienda, CodBilancio, Fattore) VALUES (2, 961, 1, 1), (2, 962, 1, 0.5)")
        TabellaAgg(Archivio.Azienda, 920, 2, 4, 4, 2, New Object() {1, 1, 3, 99, 99}, New Object() {1, 2, 2, 99, 99}, New Object() {2, 1, 3, 0, 0})
        TabellaAgg(Archivio.Azienda, 921, 1, 2, 1, 2, New Object() {1, 1, 3, 100, 200}, New Object() {1, 2, 2, 10, 20}, New Object() {2, 1, 3, 1, 1000})
        TabellaAgg(Archivio.SecondaAzienda, 921, 1, 2, 1, 2, New Object() {1, 1, 3, 300, 400}, New Object() {1, 2, 2, 30, 40}, New Object() {2, 1, 2, 5, 5000})
        Using Risposte As New Schermo
            Dim Anomalie As AppBase.CelleAnomaleCollection = Aggregatore(Archivio.Accedi(), 3).AggregaTabelle()
            Assert.Equal(200D * 0.001D + 400D * 0.5D * 0.001D, Valore(1, 1, "Valore1"))
            Assert.Equal(0D, Valore(1, 1, "Valore2"))
            Assert.Equal(40D, Valore(1, 2, "Valore1"))
            Assert.Equal(60D, Valore(1, 2, "Valore2"))
            Assert.Equal(1D, Valore(2, 1, "Valore1"))
            Dim Anomalia As AppBase.CelleAnomale = Anomalie(0)
            Assert.Equal(962, Anomalia.CodSocieta)
            Assert.Equal(2, CInt(Anomalia.Cella("PosRiga")))
            Assert.Contains("Errore di tipo in tabella:AGG cella Riga:2,Colonna:1", Risposte.Messaggi.Single)
        End Using
    End Sub

    ''' <summary>
    ''' A company table whose head differs from the aggregated one (here in the number of rows) is
    ''' recorded as incompatible and left out of the sum; without that company's rule a new check
    ''' passes.
    ''' </summary>
    <Fact>
    Public Sub AggregaTabelle_TabellaIncompatibileEsclusa()
        Archivio.Esegui(Archivio.Azienda, "DELETE FROM BilanciTeste WHERE Codice = 2", "DELETE FROM RegoleAggregazione WHERE BilancioID = 2", _
            "INSERT INTO BilanciTeste (Codice, DescBilancio, CodStruttura, CodTradDef, Tipo, Periodo, Predefinito, Origine, Ambito, PerConsolidare) VALUES (2, 'Aggregato 2023', 5, 1, 1, 601, 'F', 1, 0, 'F')", _
            "INSERT INTO RegoleAggregazione (BilancioID, CodAzienda, CodBilancio, Fattore) VALUES (2, 961, 1, 1), (2, 962, 1, 1)")
        TabellaAgg(Archivio.Azienda, 920, 2, 4, 4, 2, New Object() {1, 1, 3, 99, 99})
        TabellaAgg(Archivio.Azienda, 921, 1, 2, 1, 2, New Object() {1, 1, 3, 100, 100})
        TabellaAgg(Archivio.SecondaAzienda, 921, 1, 2, 1, 3, New Object() {1, 1, 3, 300, 300})
        Using Risposte As New Schermo
            Dim Aggr As AppBase.AggregatoreTabelle = Aggregatore(Archivio.Accedi(), 0)
            Aggr.AggregaTabelle()
            Assert.Equal(1, Aggr.Incompatibilita.Count)
            Assert.Equal(100D, Valore(1, 1, "Valore1"))
            Assert.Empty(Risposte.Messaggi)
            Aggr.RegoleAggregazione = Aggr.RegoleAggregazione.Where(Function(r) r("CodAzienda") = 961).ToArray()
            Assert.True(Aggr.VerificaStrutturaTabelle())
        End Using
    End Sub
End Class
