' Aggregates the account rows of several source balances, each kept in its own per-company Merger
' database, into the rows of one aggregated balance, and can also merge their intercompany
' entries. Callers set the parameter properties first; any change drops Stato back, so
' VerificaParametriBilanci compares each source balance header with the aggregated one before
' AggregaEVerifica scales and sums amounts into the matching Conto/Sottoconto rows and saves them.
' Open connections and balance headers are cached in ConnDBLoc and TesteBil across calls. Before
' intercompany rows are merged, nested aggregated balances are walked recursively to learn which
' companies lie inside the consolidation area.
Imports AppBase.VisteDB
Imports AppDBBaseClass

Namespace AppBase
Public Class AggregatoreBilanci

    ''' <summary>
    ''' Company whose database holds the aggregated balance rows and the target Intercompany table:
    ''' the current company uses the local connection, and any other opens its Merger database. The
    ''' value -1 means unset and makes AggregaEVerifica throw.
    ''' </summary>
    Public Property CodAzienda() As Integer
        Get
            Return Me.prvCodAzienda
        End Get
        Set(ByVal Value As Integer)
            ' Only a real change resets Stato, so assigning the same value again keeps an earlier
            ' verification valid.
            If Value <> Me.prvCodAzienda Then
                Me.prvCodAzienda = Value
                Me.Stato = StatiAggregatore.ParametriDaVerificare
            End If
        End Set
    End Property
    Private prvCodAzienda As Integer = -1

    ''' <summary>
    ''' Header row of the target balance: its Codice selects the rows to fill, and its CodStruttura
    ''' and currency fields are compared with each source header. Unlike the integer setters, every
    ''' assignment resets Stato, even for the same row.
    ''' </summary>
    Public Property BilancioAggregato() As DataRow
        Get
            Return prvBilancioAggregato
        End Get
        Set(ByVal Value As DataRow)
            prvBilancioAggregato = Value
            Me.Stato = StatiAggregatore.ParametriDaVerificare
        End Set
    End Property
    Private prvBilancioAggregato As DataRow

    Public Property UsaStrutturaComeModello() As Boolean
        Get
            Return prvUsaStrutturaComeModello
        End Get
        Set(ByVal Value As Boolean)
            If Value <> prvUsaStrutturaComeModello Then
                prvUsaStrutturaComeModello = Value
                Me.Stato = StatiAggregatore.ParametriDaVerificare
            End If
        End Set
    End Property
    Private prvUsaStrutturaComeModello As Boolean = False

    Public Property CodAziendaModello() As Integer
        Get
            Return prvCodAziendaModello
        End Get
        Set(ByVal Value As Integer)
            If Value <> Me.prvCodAziendaModello Then
                prvCodAziendaModello = Value
                Me.Stato = StatiAggregatore.ParametriDaVerificare
            End If
        End Set
    End Property
    Private prvCodAziendaModello As Integer = -1

    Public Property BilancioIDModello() As Integer
        Get
            Return prvBilancioIDModello
        End Get
        Set(ByVal Value As Integer)
            If Value <> Me.prvBilancioIDModello Then
                prvBilancioIDModello = Value
                Me.Stato = StatiAggregatore.ParametriDaVerificare
            End If
        End Set
    End Property
    Private prvBilancioIDModello As Integer = -1

    ''' <summary>
    ''' Power of ten removed from every copied amount, which is multiplied by 10^-n; with 3, an
    ''' amount of 1,234,000 becomes 1,234. The default 0 leaves amounts unchanged, and a negative
    ''' value scales them up.
    ''' </summary>
    Public Property RiduzioneCifreImporti() As Integer
        Get
            Return prvRiduzioneCifreImporti
        End Get
        Set(ByVal Value As Integer)
            If Value <> Me.prvRiduzioneCifreImporti Then
                prvRiduzioneCifreImporti = Value
                Me.Stato = StatiAggregatore.ParametriDaVerificare
            End If
        End Set
    End Property
    Private prvRiduzioneCifreImporti As Integer = 0

    ''' <summary>
    ''' Rows read by field name: CodAzienda and CodBilancio name a source balance, Fattore weights
    ''' its amounts, and BilancioID is written into the copied intercompany rows. Every assignment
    ''' resets Stato.
    ''' </summary>
    Public Property RegoleAggregazione() As DataRow()
        Get
            Return prvRegoleAggregazione
        End Get
        Set(ByVal Value As DataRow())
            prvRegoleAggregazione = Value
            Me.Stato = StatiAggregatore.ParametriDaVerificare
        End Set
    End Property
    Private prvRegoleAggregazione() As DataRow

    ''' <summary>
    ''' Filled by VerificaParametriBilanci with one entry per structure or field mismatch; each call
    ''' empties it first, including calls that take the already-verified shortcut.
    ''' </summary>
    Public ReadOnly Property Incompatibilita() As InfoIncompatibilitaCollection
        Get
            Return prvIncompatibilita
        End Get
    End Property
    Private prvIncompatibilita As New InfoIncompatibilitaCollection

    ''' <summary>
    ''' Kept as Object and read through CBool. The setter leaves Stato untouched because the flag
    ''' plays no part in the parameter check; AggregaEVerifica reads it both to prepare the
    ''' intercompany table and to save it.
    ''' </summary>
    Public Property AggregaPosteIntercompany() As Boolean
        Get
            Return CBool(prvAggregaPosteIntercompany)
        End Get
        Set(ByVal Value As Boolean)
            prvAggregaPosteIntercompany = Value
        End Set
    End Property
    Private prvAggregaPosteIntercompany As Object = False

    '*******************************************************
    'Variabili Private
    '*******************************************************

    Private prvElencoAziendeInArea As New ArrayList
    ''' <summary>
    ''' Target intercompany table, created on the connection of the first call that needs it and
    ''' only cleared afterwards, so later runs keep writing through that same connection.
    ''' </summary>
    Private prvIntercompany As AppDBBaseClass.Intercompany
    Private prvAppEnv As AppObject.AppEnv
    Private prvCodAppl As Integer
    ''' <summary>
    ''' Starts at ParametriDaVerificare (0). It becomes CompatibilitaVerificata only when a check
    ''' finds no incompatibility, and the parameter setters reset it.
    ''' </summary>
    Private Stato As StatiAggregatore
    ''' <summary>
    ''' The columns and destinations that Stato was verified for, joined as in
    ''' VerificaParametriBilanci.
    ''' </summary>
    Private ColonneVerificate As String
    ''' <summary>
    ''' Cache of open source connections keyed by Integer company code, filled by
    ''' VerificaParametriBilanci and TrovaAziendeConsolidate and never cleared, so a source
    ''' company's database is opened once and then reused.
    ''' </summary>
    Private ConnDBLoc As New Hashtable
    ''' <summary>
    ''' Source balance header rows keyed by company and balance code joined with an underscore, e.g.
    ''' "7_12". Each verification empties it, and the verification itself or TrovaAziendeConsolidate
    ''' refills it.
    ''' </summary>
    Private TesteBil As New Hashtable

    ''' <summary>
    ''' Keeps the application code, which is needed to open EnvConn connections, and the environment
    ''' used to detect the current company and its local connection.
    ''' </summary>
    Public Sub New(ByRef CurrAppEnv As AppObject.AppEnv)

        Me.prvCodAppl = CurrAppEnv.CodiceApplicazione
        Me.prvAppEnv = CurrAppEnv

    End Sub

    ''' <summary>
    ''' Only two states exist; VerificaParametriBilanci treats any value above ParametriDaVerificare
    ''' as verified.
    ''' </summary>
    Private Enum StatiAggregatore
        ParametriDaVerificare = 0
        CompatibilitaVerificata = 1
    End Enum

    '*******************************************************
    'Funzioni Pubbliche
    '*******************************************************

    Public Function VerificaParametriBilanci() As Boolean

        ' Checks both columns, each sent to its own destination, so its Colonne key is built from
        ' True, True, Prima and Seconda.
        Return VerificaParametriBilanci(True, True, BilanciTeste.ColonneBilancio.Prima, BilanciTeste.ColonneBilancio.Seconda)

    End Function

    Public Function VerificaParametriBilanci(ByVal AggregaPrimaColonna As Boolean, ByVal AggregaSecondaColonna As Boolean, ByVal DestPrimaColonna As BilanciTeste.ColonneBilancio, ByVal DestSecondaColonna As BilanciTeste.ColonneBilancio) As Boolean
        ' Eight slots: 0-3 hold the first column's currency, rounding and decimal fields, and 4-7
        ' hold the second's. A slot left "" is skipped in the comparison, so a column that is not
        ' aggregated is never checked. CamposDest pairs slot j with the target field it is
        ' compared to. A destination other than Prima maps the source fields onto the S2 fields.
        Dim P() As String = {"", "", "", "", "", "", "", ""}
        Dim S1() As String = {"CodPrimaDivisa", "ArrotondaPD", "DecimaliContoPD", "DecimaliSottocontoPD"}
        Dim S2() As String = {"CodSecondaDivisa", "ArrotondaSD", "DecimaliContoSD", "DecimaliSottocontoSD"}
        Dim CamposDest(7) As String
        ' Key of the verified setup: the two flags and the numeric values of the two destinations,
        ' joined by underscores, so a later call that differs in any of the four runs the full
        ' check again.
        Dim Colonne As String = AggregaPrimaColonna & "_" & AggregaSecondaColonna & "_" & DestPrimaColonna & "_" & DestSecondaColonna

        Dim TBD_BilOrig As BilanciTeste

        Me.prvIncompatibilita.Clear()
        Me.TesteBil.Clear()

        ' Incompatibilita and TesteBil are cleared before this early return. On an aggregator
        ' already verified for the same columns and destinations both come back empty, while
        ' ConnDBLoc keeps its connections.
        If Me.Stato > StatiAggregatore.ParametriDaVerificare AndAlso Colonne = Me.ColonneVerificate Then Return True

        ' Prepara l'elenco di campi da confrontare
        If AggregaPrimaColonna = True Then
            ' Source currency fields go to slots 0-3 for the first column and to slots 4-7 for the
            ' second, matching the halves of CamposDest filled below.
            Array.Copy(S1, 0, P, 0, S1.Length)
        End If
        If AggregaSecondaColonna = True Then
            Array.Copy(S2, 0, P, 4, S2.Length)
        End If
        ' E.g. with the first column aggregated, the second not, and DestPrimaColonna not Prima, P
        ' holds the four PD names plus four empty slots, and slots 0-3 of CamposDest take the S2
        ' names. The source CodPrimaDivisa is then compared with the aggregated CodSecondaDivisa.
        If DestPrimaColonna = BilanciTeste.ColonneBilancio.Prima Then
            Array.Copy(S1, 0, CamposDest, 0, S1.Length)
        Else
            Array.Copy(S2, 0, CamposDest, 0, S2.Length)
        End If

        If DestSecondaColonna = BilanciTeste.ColonneBilancio.Prima Then
            Array.Copy(S1, 0, CamposDest, 4, S1.Length)
        Else
            Array.Copy(S2, 0, CamposDest, 4, S2.Length)
        End If

        ' Default result: when any incompatibility is found, the function reaches its end
        ' returning False and Stato stays unverified.
        VerificaParametriBilanci = False

        If Me.prvBilancioAggregato Is Nothing Then
            Throw New InvalidOperationException("'BilancioAggregato' non contiene un valore valido")
        End If

        If Me.prvRegoleAggregazione Is Nothing Then
            Throw New InvalidOperationException("'RegoleAggregazione' non contiene un valore valido")
        End If

        For Each RegolaAggr As DataRow In Me.prvRegoleAggregazione
            Dim CodBilancio As Integer
            Dim CodiceAzienda As Integer = RegolaAggr.Item("CodAzienda")
            Dim EnvConnOrig As AppObject.EnvConn
            CodBilancio = RegolaAggr.Item("CodBilancio")

            ' A failed open aborts the whole check with an exception instead of recording an
            ' incompatibility.
            If Me.ConnDBLoc.Contains(CodiceAzienda) = False Then
                EnvConnOrig = New AppObject.EnvConn(Me.prvCodAppl)
                ' The database name is Merger plus the company code padded to three digits, e.g.
                ' company 7 gives Merger007.
                EnvConnOrig.EnvConnOpen("Merger" & CodiceAzienda.ToString.PadLeft(3, "0"))

                If EnvConnOrig.Conn Is Nothing = False Then
                    Me.ConnDBLoc.Add(CodiceAzienda, EnvConnOrig.Conn)
                Else
                    Throw New InvalidOperationException("Database 'Merger" & CodiceAzienda.ToString.PadLeft(3, "0") & "' inesistente! Impossibile continuare")
                End If

            End If

            ' Each company and balance pair is checked once per call, so duplicate rules for the
            ' same source add no duplicate incompatibilities.
            If Not Me.TesteBil.Contains(CodiceAzienda.ToString & "_" & CodBilancio.ToString) Then
                TBD_BilOrig = New BilanciTeste(Me.ConnDBLoc.Item(CodiceAzienda), "BilanciTesteOrigine")

                TBD_BilOrig.WhereString = "Codice=" & CodBilancio

                TBD_BilOrig.GetTable()
                If TBD_BilOrig.GetDataTable.Rows.Count <= 0 Then
                    Throw New InvalidOperationException("Il bilancio " & CodBilancio & " nel database 'Merger" & CodiceAzienda.ToString.PadLeft(3, "0") & "' non esite! Impossibile continuare")
                End If

                Me.TesteBil.Add(CodiceAzienda.ToString & "_" & CodBilancio.ToString, TBD_BilOrig.GetDataTable.Rows(0))

                ' A different account structure yields one Struttura entry. The field checks below
                ' still run, so one header can produce several entries.
                If TBD_BilOrig.GetDataTable.Rows(0).Item("CodStruttura") <> Me.prvBilancioAggregato.Item("CodStruttura") Then
                    Me.prvIncompatibilita.Add(New InfoIncompatibilita(InfoIncompatibilita.TipoIncompatibilita.Struttura, "CodStruttura", TBD_BilOrig.GetDataTable.Rows(0)))
                End If

                For j As Integer = 0 To P.GetUpperBound(0)
                    ' Empty slots skip the columns not being aggregated. Each differing field adds
                    ' a Campo entry that carries the source field name and the source header row.
                    If P(j) <> "" AndAlso TBD_BilOrig.GetDataTable.Rows(0).Item(P(j)) <> Me.prvBilancioAggregato.Item(CamposDest(j)) Then
                        Me.prvIncompatibilita.Add(New InfoIncompatibilita(InfoIncompatibilita.TipoIncompatibilita.Campo, P(j), TBD_BilOrig.GetDataTable.Rows(0)))
                    End If
                Next

            End If

        Next

        ' Stato and ColonneVerificate change only together, so the shortcut above applies only to
        ' the exact setup that passed.
        If Me.prvIncompatibilita.Count = 0 Then
            Me.Stato = StatiAggregatore.CompatibilitaVerificata
            Me.ColonneVerificate = Colonne
            Return True
        End If

    End Function

    ''' <summary>
    ''' Compares accounts only: the first column is verified, nothing is aggregated or saved, and
    ''' the result lists each anomaly found.
    ''' </summary>
    Public Function VerificaContiBilanci() As ContiAnomaliCollection

        Return Me.AggregaEVerifica(True, False, True, False, BilanciTeste.ColonneBilancio.Prima, BilanciTeste.ColonneBilancio.Seconda, False)

    End Function

    ''' <summary>
    ''' Aggregates and saves without account checks; the anomaly collection built by
    ''' AggregaEVerifica is discarded.
    ''' </summary>
    Public Sub AggregaBilanci(ByVal AggregaPrimaColonna As Boolean, ByVal AggregaSecondaColonna As Boolean, ByVal DestPrimaColonna As BilanciTeste.ColonneBilancio, ByVal DestSecondaColonna As BilanciTeste.ColonneBilancio, ByVal UsaRettificato As Boolean)

        Me.AggregaEVerifica(False, True, AggregaPrimaColonna, AggregaSecondaColonna, DestPrimaColonna, DestSecondaColonna, UsaRettificato)

    End Sub

    Public Function AggregaBilanciConVerificaConti(ByVal AggregaPrimaColonna As Boolean, ByVal AggregaSecondaColonna As Boolean, ByVal DestPrimaColonna As BilanciTeste.ColonneBilancio, ByVal DestSecondaColonna As BilanciTeste.ColonneBilancio, ByVal UsaRettificato As Boolean) As ContiAnomaliCollection

        Return Me.AggregaEVerifica(True, True, AggregaPrimaColonna, AggregaSecondaColonna, DestPrimaColonna, DestSecondaColonna, UsaRettificato)

    End Function

    ''' <summary>
    ''' Shared engine for the three public entry points: VerificaConti collects account anomalies,
    ''' AggregaConti writes amounts, and both can be on at once. Source rows are matched to
    ''' aggregated rows by Conto and Sottoconto, and nothing is saved until every rule has been
    ''' processed.
    ''' </summary>
    Private Function AggregaEVerifica(ByVal VerificaConti As Boolean, ByVal AggregaConti As Boolean, ByVal AggregaPrimaColonna As Boolean, ByVal AggregaSecondaColonna As Boolean, ByVal DestPrimaColonna As BilanciTeste.ColonneBilancio, ByVal DestSecondaColonna As BilanciTeste.ColonneBilancio, ByVal UsaRettificato As Boolean) As ContiAnomaliCollection


        Dim VRRT_Aggr As VBilanciRigheRettificateTrad
        Dim VRRT_DatiOrig As VBilanciRigheRettificateTrad
        Dim DBAzModello As AppDb.AppDbConnection

        Dim DestPrimaCol As String
        Dim DestSecondaCol As String

        ' Fields that must agree between a source account and the aggregated account with the same
        ' Conto and Sottoconto.
        Dim CampiDaVerificare() As String = {"NaturaConto", "TipoConto", "Parametro", "Decimali", "DecimaliSD", "Somma"}
        Dim CampoCnt As String
        Dim CampoSD As String

        Dim EnvConnAziendaModello As AppObject.EnvConn

        AggregaEVerifica = New ContiAnomaliCollection

        ' Stato drops back to ParametriDaVerificare whenever a parameter setter changes a value,
        ' and a verification holds only for its own columns and destinations, so the check runs
        ' again here in either case before any amount is written.
        If Me.VerificaParametriBilanci(AggregaPrimaColonna, AggregaSecondaColonna, DestPrimaColonna, DestSecondaColonna) = False Then
            Throw New ParametriBilanciNonValidiException
        End If

        ' Checked only after the parameter verification, so a missing BilancioAggregato or
        ' RegoleAggregazione is reported first.
        If Me.prvCodAzienda = -1 Then
            Throw New InvalidOperationException("'CodAzienda' non contiene un valore valido")
        End If

        ' Only when both columns are aggregated can they collide, because both would then write
        ' into the same amount field.
        If AggregaConti = True And AggregaPrimaColonna = True And AggregaSecondaColonna = True And DestPrimaColonna = DestSecondaColonna Then
            Throw New InvalidOperationException("Le colonne di destinazione sono uguali!")
        End If

        ' The aggregated rows and the intercompany table live in CodAzienda's database: the local
        ' connection when CodAzienda is the current company, otherwise its Merger database.
        If Me.prvCodAzienda = Me.prvAppEnv.EnvAziende.AziendaCorrente Then
            DBAzModello = Me.prvAppEnv.EnvConnLocal.Conn
        Else
            EnvConnAziendaModello = New AppObject.EnvConn(Me.prvCodAppl)
            EnvConnAziendaModello.EnvConnOpen("Merger" & Me.prvCodAzienda.ToString.PadLeft(3, "0"))

            If EnvConnAziendaModello.Conn Is Nothing = False Then

                DBAzModello = EnvConnAziendaModello.Conn

            Else

                Throw New InvalidOperationException("Database 'Merger" & Me.prvCodAzienda.ToString.PadLeft(3, "0") & "' indicato per il bilancio modello è inesistente! Impossibile continuare")

            End If
        End If

        ' UsaRettificato makes the adjusted amounts the source of both columns.
        If UsaRettificato = True Then
            CampoCnt = "ImportoRett"
            CampoSD = "ImportoSDRett"
        Else
            CampoCnt = "Importo"
            CampoSD = "ImportoSD"
        End If

        ' Prima writes into Importo, and any other destination writes into ImportoSD, for both
        ' source columns.
        If DestPrimaColonna = BilanciTeste.ColonneBilancio.Prima Then
            DestPrimaCol = "Importo"
        Else
            DestPrimaCol = "ImportoSD"
        End If

        If DestSecondaColonna = BilanciTeste.ColonneBilancio.Prima Then
            DestSecondaCol = "Importo"
        Else
            DestSecondaCol = "ImportoSD"
        End If

        ' All rows of the aggregated balance are loaded once; the loop below changes them in
        ' memory, and Update saves them at the end.
        VRRT_Aggr = New VBilanciRigheRettificateTrad(DBAzModello, "VBilanciRigheRettificateTrad")
        VRRT_Aggr.WhereString = "BR.BilancioID=?"
        VRRT_Aggr.Param(0) = Me.prvBilancioAggregato.Item("Codice")
        VRRT_Aggr.GetTable()

        ' The area list and the target table are reset before the rules run, so entries from an
        ' earlier run are not carried over. The walk starts from the aggregated balance itself.
        If Me.prvAggregaPosteIntercompany = True Then
            ' Prepara la lista delle aziende in area de consolidare

            Me.prvElencoAziendeInArea.Clear()
            Me.TrovaAziendeConsolidate(Me.prvCodAzienda, Me.prvBilancioAggregato.Item("Codice"))

            If Me.prvIntercompany Is Nothing Then
                Me.prvIntercompany = New AppDBBaseClass.Intercompany(DBAzModello, "Intercompany")
            Else
                Me.prvIntercompany.GetDataTable.Clear()
            End If

        End If

        For Each RegolaAggr As DataRow In Me.prvRegoleAggregazione

            ' The source connection comes from ConnDBLoc, which verification filled for the
            ' company of every rule.
            VRRT_DatiOrig = New VBilanciRigheRettificateTrad(Me.ConnDBLoc.Item(RegolaAggr.Item("CodAzienda")), "VBilanciRigheRettificateTrad_DatiOrigine")
            VRRT_DatiOrig.WhereString = AppDBBaseClass.RegoleAggregazione.SetFilter(RegolaAggr)
            ' Qualifies every BilancioID in the rule's filter with the BR alias, the same alias
            ' the aggregated query uses.
            VRRT_DatiOrig.WhereString = VRRT_DatiOrig.WhereString.Replace("BilancioID", "BR.BilancioID")

            VRRT_DatiOrig.GetTable()

            For Each RigaOrig As DataRow In VRRT_DatiOrig.GetDataTable.Rows
                Dim TrovatoAggr As Boolean

                TrovatoAggr = False

                ' Only the first aggregated row with the same Conto and Sottoconto is used. A
                ' source account with no match is never added to the aggregated balance.
                Dim QueryFind() As DataRow = VRRT_Aggr.GetDataTable.Select("Conto='" & RigaOrig.Item("Conto") & "' AND Sottoconto='" & RigaOrig.Item("Sottoconto") & "'")
                Dim RigaAggr As DataRow

                ' RowState shows whether this aggregated row has already received an amount in
                ' this run. Unchanged means it has not, so the stored value is replaced; after
                ' that write the row is Modified, and later source rows for the same account add
                ' to it.
                If QueryFind.Length > 0 And AggregaConti = True Then

                    ' Se è stata trovata una riga...
                    RigaAggr = QueryFind(0)
                    ' .. se è una riga non toccata dai cambiamenti ..
                    If RigaAggr.RowState = DataRowState.Unchanged Then

                        ' ..se si sta aggregando anche la prima colonna calcola il nuovo importo...
                        If AggregaPrimaColonna Then
                            ' A DBNull source amount counts as 0. E.g. an amount of 1,234,000 with
                            ' Fattore 0.5 and RiduzioneCifreImporti 3 gives 1,234,000 × 0.5 ×
                            ' 0.001 = 617.
                            RigaAggr.Item(DestPrimaCol) = IIf(IsDBNull(RigaOrig.Item(CampoCnt)), 0, RigaOrig.Item(CampoCnt)) * RegolaAggr.Item("Fattore") * CDec(10 ^ (-Me.prvRiduzioneCifreImporti))
                        End If
                        ' ..se si sta aggregando anche la seconda colonna calcola il nuovo importo...
                        If AggregaSecondaColonna Then
                            RigaAggr.Item(DestSecondaCol) = IIf(IsDBNull(RigaOrig.Item(CampoSD)), 0, RigaOrig.Item(CampoSD)) * _
                            RegolaAggr.Item("Fattore") * CDec(10 ^ (-Me.prvRiduzioneCifreImporti))
                        End If

                    Else
                        ' ..se si sta aggregando anche la prima colonna calcola il nuovo importo...
                        If AggregaPrimaColonna Then
                            ' Same formula as above, added to what earlier rows or rules already
                            ' put into this row.
                            RigaAggr.Item(DestPrimaCol) += IIf(IsDBNull(RigaOrig.Item(CampoCnt)), 0, RigaOrig.Item(CampoCnt)) * RegolaAggr.Item("Fattore") * CDec(10 ^ (-Me.prvRiduzioneCifreImporti))
                        End If
                        ' ..se si sta aggregando anche la seconda colonna calcola il nuovo importo...
                        If AggregaSecondaColonna Then
                            RigaAggr.Item(DestSecondaCol) += IIf(IsDBNull(RigaOrig.Item(CampoSD)), 0, RigaOrig.Item(CampoSD)) * RegolaAggr.Item("Fattore") * CDec(10 ^ (-Me.prvRiduzioneCifreImporti))
                        End If
                    End If

                End If

                ' Runs whether or not amounts are aggregated. A missing account gives one
                ' ContoInesistente entry. Otherwise each differing field in CampiDaVerificare gives its
                ' own entry.
                If VerificaConti = True Then
                    If QueryFind.Length <= 0 Then
                        AggregaEVerifica.Add(New ContiAnomali(ContiAnomali.TipoAnomalia.ContoInesistente, "", 0, RigaOrig))
                    Else
                        Dim RigaOrigCnt As DataRow = QueryFind(0)
                        For Each CampoVerifica As String In CampiDaVerificare
                            If RigaOrigCnt.Item(CampoVerifica) <> RigaOrig.Item(CampoVerifica) Then
                                AggregaEVerifica.Add(New ContiAnomali(ContiAnomali.TipoAnomalia.CampoNonConforme, CampoVerifica, 0, RigaOrig))
                            End If
                        Next

                    End If
                End If

            Next

            ' The intercompany rows of this rule's source balance are merged after its account
            ' rows.
            If Me.prvAggregaPosteIntercompany = True Then Me.AggregaIntercompany(RegolaAggr)

        Next

        ' Saves only when amounts were aggregated. When only verification runs, the intercompany
        ' rows built in memory are not saved either.
        If AggregaConti = True Then
            VRRT_Aggr.Update()
            If prvAggregaPosteIntercompany Then
                Me.prvIntercompany.Update()
            End If
        End If

    End Function

    ''' <summary>
    ''' Copies the eligible intercompany rows of one rule's source balance into prvIntercompany,
    ''' merging rows that share a key. prvIntercompany must already exist and the area list must be
    ''' filled, as AggregaEVerifica and the parameterless overload do before calling it; the caller
    ''' saves the table.
    ''' </summary>
    Public Function AggregaIntercompany(ByRef RegolaAggregazione As DataRow)

        Dim IntercompanyConn As AppDBBaseClass.Intercompany

        IntercompanyConn = New AppDBBaseClass.Intercompany(Me.ConnDBLoc.Item(RegolaAggregazione.Item("CodAzienda")), "SrcIntercompany")

        ' Takes only type-1 rows that are not in the area and not excluded; the copies are written
        ' as type 0.
        IntercompanyConn.WhereString = "BilancioID=" & RegolaAggregazione.Item("CodBilancio") & " AND DiArea='F' AND TipoIntercompany=1 AND Escludi='F'"
        IntercompanyConn.GetTable()

        Dim RigaAggr As DataRow


        Me.prvIntercompany.GetTableSchema()

        For Each RigaIntCnt As DataRow In IntercompanyConn.GetDataTable.Rows
            Dim RigaSel() As DataRow

            RigaAggr = Me.prvIntercompany.GetDataTable.NewRow
            ' Copying ItemArray needs source and target tables with the same columns in the same
            ' order.
            RigaAggr.ItemArray = RigaIntCnt.ItemArray

            ' Imposta la BilancioID sui valori di destinazione
            RigaAggr.Item("BilancioID") = RegolaAggregazione.Item("BilancioID")
            ' Mette in importo valuta ciò che stava in importo ValSD
            RigaAggr.Item("Importo") = RigaAggr.Item("ImportoSD") * CDec(10 ^ (-Me.prvRiduzioneCifreImporti))
            ' Azzera gli altri importi
            RigaAggr.Item("ImportoSD") = 0
            ' BilancioID, Importo, ImportoSD and TipoIntercompany are rewritten before the key
            ' lookup below, so the lookup uses the target values.
            RigaAggr.Item("TipoIntercompany") = 0


            ' A missing percentage becomes 1; otherwise it is weighted by the rule factor, e.g.
            ' 0.6 with Fattore 0.5 gives 0.3.
            If IsDBNull(RigaIntCnt.Item("PercCompetenza")) = True Then
                RigaAggr.Item("PercCompetenza") = 1
            Else
                RigaAggr.Item("PercCompetenza") = RigaIntCnt.Item("PercCompetenza") * RegolaAggregazione.Item("Fattore")
            End If

            ' DiArea becomes T when TrovaAziendeConsolidate placed the counterpart company in the
            ' area; otherwise the copied value stays.
            If Me.prvElencoAziendeInArea.Contains(RigaIntCnt.Item("AziendaDestID")) Then
                RigaAggr.Item("DiArea") = "T"
            End If

            ' Cerca se esiste nel bilancio aggregato un record con le stesse caratteristiche
            RigaSel = Me.prvIntercompany.GetDataTable.Select("BilancioID = " & RigaAggr.Item("BilancioID") & _
                                                        " AND Conto = '" & RigaAggr.Item("Conto") & "'" & _
                                                        " AND Sottoconto = '" & RigaAggr.Item("Sottoconto") & "'" & _
                                                        " AND AziendaSrcID = " & RigaAggr.Item("AziendaSrcID") & _
                                                        " AND AziendaDestID = " & RigaAggr.Item("AziendaDestID") & _
                                                        " AND TipoIntercompany = 0")

            ' Se non esite semplicemente aggiunge la riga altrimenti ne somma il contenuto
            If RigaSel.Length > 0 Then
                ' An existing row with the same balance, account, source company and destination
                ' company gets this row's Importo weighted by PercCompetenza added to it, e.g. 200
                ' at 0.3 adds 60.
                RigaSel(0).Item("Importo") += (RigaAggr.Item("Importo") * RigaAggr.Item("PercCompetenza"))
            Else
                ' When no row matches, the copy itself is added, so a later source row with the
                ' same key merges into it.
                Me.prvIntercompany.GetDataTable.Rows.Add(RigaAggr)
            End If

        Next

    End Function

    ''' <summary>
    ''' Fills prvElencoAziendeInArea with the companies reached from one balance. A header with
    ''' Ambito 1 and Origine 1 or 2 is followed through its aggregation rules to the balances it
    ''' came from, and any other header adds its own company. Headers come from the TesteBil cache,
    ''' and connections are opened as in the verification.
    ''' </summary>
    Private Function TrovaAziendeConsolidate(ByVal CodiceAzienda As Integer, ByVal CodiceBilancio As Integer)

        Dim BilancioTesta As BilanciTeste
        Dim RegoleAggrOrig As AppDBBaseClass.RegoleAggregazione

        If Me.ConnDBLoc.Contains(CodiceAzienda) = False Then
            Dim EnvConnOrig As New AppObject.EnvConn(Me.prvCodAppl)
            EnvConnOrig.EnvConnOpen("Merger" & CodiceAzienda.ToString.PadLeft(3, "0"))
            If EnvConnOrig.Conn Is Nothing = False Then
                Me.ConnDBLoc.Add(CodiceAzienda, EnvConnOrig.Conn)
            Else
                Throw New InvalidOperationException("Database 'Merger" & CodiceAzienda.ToString.PadLeft(3, "0") & "' inesistente! Impossibile continuare")
            End If
        End If


        If Me.TesteBil.Contains(CodiceAzienda.ToString & "_" & CodiceBilancio.ToString) = False Then
            BilancioTesta = New BilanciTeste(Me.ConnDBLoc.Item(CodiceAzienda), "BilanciTesteOrigine")
            BilancioTesta.WhereString = "Codice=" & CodiceBilancio
            BilancioTesta.GetTable()
            If BilancioTesta.GetDataTable.Rows.Count <= 0 Then
                ' A missing header ends this branch silently, unlike VerificaParametriBilanci, so
                ' that company is left out of the area.
                Exit Function
            Else
                Me.TesteBil.Add(CodiceAzienda.ToString & "_" & CodiceBilancio.ToString, BilancioTesta.GetDataTable.Rows(0))
            End If
        End If

        If Me.TesteBil(CodiceAzienda.ToString & "_" & CodiceBilancio.ToString)("Ambito") = 1 _
        And Me.TesteBil(CodiceAzienda.ToString & "_" & CodiceBilancio.ToString)("Origine") = 1 Then

            ' Se la testata è di ambito Consolidato e di origine Aggregato
            ' Verifica quali siano le aziende da cui ha origine il bilancio
            RegoleAggrOrig = New AppDBBaseClass.RegoleAggregazione(Me.ConnDBLoc.Item(CodiceAzienda), "ConnessioneAzienda")
            ' For origin 1, the rules stored under this balance code name its sources.
            RegoleAggrOrig.WhereString = "BilancioID=" & CodiceBilancio.ToString
            RegoleAggrOrig.GetTable()
            For Each RigaOrig As DataRow In RegoleAggrOrig.GetDataTable.Rows
                TrovaAziendeConsolidate(RigaOrig.Item("CodAzienda"), RigaOrig.Item("CodBilancio"))
            Next

        ElseIf Me.TesteBil(CodiceAzienda.ToString & "_" & CodiceBilancio.ToString)("Ambito") = 1 _
        And Me.TesteBil(CodiceAzienda.ToString & "_" & CodiceBilancio.ToString)("Origine") = 2 Then

            ' Se la testata è di ambito Consolidato e di origine Importata
            ' Verifica quali siano le aziende da cui ha origine il bilancio
            RegoleAggrOrig = New AppDBBaseClass.RegoleAggregazione(Me.ConnDBLoc.Item(CodiceAzienda), "ConnessioneAzienda")
            ' For origin 2, the rules are looked up under the balance named in RiclassificaBilSrc
            ' instead.
            RegoleAggrOrig.WhereString = "BilancioID=" & Me.TesteBil(CodiceAzienda.ToString & "_" & CodiceBilancio.ToString)("RiclassificaBilSrc")
            RegoleAggrOrig.GetTable()
            For Each RigaOrig As DataRow In RegoleAggrOrig.GetDataTable.Rows
                TrovaAziendeConsolidate(RigaOrig.Item("CodAzienda"), RigaOrig.Item("CodBilancio"))
            Next
        Else
            ' Each company is listed once, however many of its balances are reached.
            If Me.prvElencoAziendeInArea.Contains(CodiceAzienda) = False Then Me.prvElencoAziendeInArea.Add(CodiceAzienda)
        End If

    End Function

    ''' <summary>
    ''' Rebuilds and saves only the intercompany table of the aggregated balance, without touching
    ''' account rows and without running VerificaParametriBilanci. ConnDBLoc must therefore already
    ''' hold a connection for each rule's company, as an earlier verification leaves it.
    ''' </summary>
    Public Sub AggregaIntercompany()

        Dim ConnDbAziendaCorr As AppDb.AppDbConnection
        Dim ConnAziendaModello As AppObject.EnvConn

        If Me.prvCodAzienda = Me.prvAppEnv.EnvAziende.AziendaCorrente Then
            ConnDbAziendaCorr = Me.prvAppEnv.EnvConnLocal.Conn
        Else
            ConnAziendaModello = New AppObject.EnvConn(Me.prvCodAppl)
            ConnAziendaModello.EnvConnOpen("Merger" & Me.prvCodAzienda.ToString.PadLeft(3, "0"))

            If ConnAziendaModello.Conn Is Nothing = False Then
                ConnDbAziendaCorr = ConnAziendaModello.Conn
            Else
                Throw New InvalidOperationException("Database 'Merger" & Me.prvCodAzienda.ToString.PadLeft(3, "0") & "' indicato per il bilancio modello è inesistente! Impossibile continuare")
            End If
        End If

        ' Prepara la lista delle aziende in area de consolidare

        Me.prvElencoAziendeInArea.Clear()
        ' BilancioAggregato must be set; its Codice is the balance the walk starts from.
        Me.TrovaAziendeConsolidate(Me.prvCodAzienda, Me.prvBilancioAggregato.Item("Codice"))

        If Me.prvIntercompany Is Nothing Then
            Me.prvIntercompany = New AppDBBaseClass.Intercompany(ConnDbAziendaCorr, "Intercompany")
        Else
            Me.prvIntercompany.GetDataTable.Clear()
        End If

        For Each RegolaAggr As DataRow In Me.prvRegoleAggregazione
            Me.AggregaIntercompany(RegolaAggr)
        Next

        ' The merged rows of all rules are saved in one update at the end.
        Me.prvIntercompany.Update()

    End Sub

End Class
End Namespace
