' Builds a detail view of the aggregation rules of one balance sheet. The constructor loads the
' rules for the given BilancioID and adds display columns that exist only in their in-memory
' table. SetDettaglio or SetDettaglioCelle then walks the rules and fills those columns from each
' company's own database: it reads the balance header for the description and period, then takes
' the amount from an account line or from a table cell. Conto and Sottoconto must be set before
' SetDettaglio, because its account query uses them. Callers read the filled rows through
' Dettaglio or GetDataTable.
Imports AppDb
Imports AppObject
Imports AppDBBaseClass
Imports AppBase.VisteDB

Namespace AppBase

    Public Class DettaglioAggregato

        ''' <summary>
        ''' One connection object serves every company; the walks reopen it on another company
        ''' database whenever the rule's CodAzienda changes.
        ''' </summary>
        Private EnvLocalTmp As EnvConn
        Private RegoleAggregazione As RegoleAggregazione
        ''' <summary>
        ''' Holds the last Periodi lookup made by either walk; only its first match is ever read.
        ''' </summary>
        Private Rows() As DataRow
        Private RigheBilanci As VBilanciRigheRettificateTrad
        Private prvPeriodi As AppDBBaseClass.Periodi


        ''' <summary>
        ''' Cell-content query of SetDettaglioCelle, rebuilt for each rule whose table header is
        ''' found.
        ''' </summary>
        Private ContenutoCella As TabelleCelleContNum

        ''' <summary>
        ''' Account and sub-account become the second and third parameters of the account-line query
        ''' in SetDettaglio; SetDettaglioCelle does not read them.
        ''' </summary>
        Public WriteOnly Property Conto() As String
            Set(value As String)
                prvConto = value
            End Set
        End Property

        Public WriteOnly Property Sottoconto() As String
            Set(value As String)
                prvSottoconto = value
            End Set
        End Property

        Private prvConto As String
        Private prvSottoconto As String

        Public ReadOnly Property Dettaglio() As AppDbTable
            Get
                Return RegoleAggregazione
            End Get

        End Property

        Public ReadOnly Property GetDataTable() As DataTable
            Get
                Return RegoleAggregazione.GetDataTable
            End Get

        End Property

        Private prvAppEnv As AppEnv
        Private Aziende As AppDBBaseClass.Aziende

        ''' <summary>
        ''' Loads the rules for BilancioID, then appends columns that the walks fill. Importo
        ''' defaults to 0 and Escluso to False, so rows the walks never reach still format and
        ''' filter. Periodi and Aziende come from the global connection and are loaded only here.
        ''' </summary>
        Sub New(ByVal AppEnv As AppEnv, ByVal BilancioID As Integer)

            RegoleAggregazione = New RegoleAggregazione(AppEnv.EnvConnLocal.Conn, "RegoleAggregazione")

            RegoleAggregazione.WhereString = "BilancioID=?"
            RegoleAggregazione.Param(0) = BilancioID
            RegoleAggregazione.GetTable()

            Dim CodAziendaColumn As New DataColumn("CodiceAzienda", GetType(System.String))
            RegoleAggregazione.GetDataTable.Columns.Add(CodAziendaColumn)
            Dim DescAziendaColumn As New DataColumn("DescAzienda", GetType(System.String))
            RegoleAggregazione.GetDataTable.Columns.Add(DescAziendaColumn)

            Dim DescBilancioColumn As New DataColumn("DescBilancio", GetType(System.String))
            RegoleAggregazione.GetDataTable.Columns.Add(DescBilancioColumn)

            Dim CodPeriodoColumn As New DataColumn("CodPeriodo", GetType(System.Int32))

            RegoleAggregazione.GetDataTable.Columns.Add(CodPeriodoColumn)
            Dim DescPeriodoColumn As New DataColumn("DescPeriodo", GetType(System.String))
            RegoleAggregazione.GetDataTable.Columns.Add(DescPeriodoColumn)
            Dim ImportoColumn As New DataColumn("Importo", GetType(System.Decimal))
            ImportoColumn.DefaultValue = 0
            RegoleAggregazione.GetDataTable.Columns.Add(ImportoColumn)
            Dim ImportoCharColumn As New DataColumn("strImporto", GetType(System.String))
            RegoleAggregazione.GetDataTable.Columns.Add(ImportoCharColumn)

            Dim EsclusoColumn As New DataColumn("Escluso", GetType(System.Boolean))
            EsclusoColumn.DefaultValue = False
            RegoleAggregazione.GetDataTable.Columns.Add(EsclusoColumn)


            prvPeriodi = New AppDBBaseClass.Periodi(AppEnv.EnvConnGlobal.Conn, "Periodi")
            prvPeriodi.GetTable()

            ' Created with the application code but not opened; each walk opens it per company.
            EnvLocalTmp = New EnvConn(AppEnv.CodiceApplicazione)

            prvAppEnv = AppEnv

            Aziende = New AppDBBaseClass.Aziende(AppEnv.EnvConnGlobal.Conn, "Aziende")
            Aziende.GetTable()

        End Sub

        ''' <summary>
        ''' Fills the company, balance, period, amount and exclusion columns of every rule. The
        ''' flags choose the amount column: second currency appends SD and adjusted appends Rett.
        ''' Both true reads ImportoSDRett, and both false reads Importo.
        ''' </summary>
        Public Sub SetDettaglio(ByVal LeggiSecondaDivisa As Boolean, ByVal LeggiRettificato As Boolean)
            Dim CodAzienda As String = ""
            Dim Bilancio As BilanciTeste = Nothing
            Dim CampoImportoVal As String = "Importo"
            If LeggiSecondaDivisa Then CampoImportoVal &= "SD"
            If LeggiRettificato Then CampoImportoVal &= "Rett"
            RegoleAggregazione.MoveToFirst()
            Do While Not RegoleAggregazione.NoMoreRows
                ' The connection and header query are rebuilt only when the company differs from
                ' the previous rule, so consecutive rules of one company share them. The database
                ' name is Merger plus the code left-padded to three digits, e.g. code 7 gives
                ' Merger007.
                If CodAzienda <> RegoleAggregazione.Item("CodAzienda").ToString Then
                    CodAzienda = RegoleAggregazione.Item("CodAzienda").ToString
                    EnvLocalTmp.EnvConnOpen("Merger" & RegoleAggregazione.Item("CodAzienda").ToString.PadLeft(3, "0"c))
                    Bilancio = New BilanciTeste(EnvLocalTmp.Conn, "BilanciTeste")
                    Bilancio.WhereString = "Codice=?"
                End If

                ' The first match is read without a count check, so each rule's company is
                ' expected to exist in Aziende.
                Dim RowsAzienda() As DataRow = Aziende.GetDataTable.Select("Codice=" & CodAzienda)
                RegoleAggregazione.Item("CodiceAzienda") = RowsAzienda(0)("CodAzienda")
                RegoleAggregazione.Item("DescAzienda") = RowsAzienda(0)("RagioneSociale")

                ' A rule's amount and exclusion are those of this account, not of one read before.
                RegoleAggregazione.Item("Importo") = 0
                RegoleAggregazione.Item("Escluso") = False
                Bilancio.Param(0) = RegoleAggregazione.Item("CodBilancio")
                ' Reloads the header for this rule's CodBilancio. When none is found, the
                ' description and period columns are not filled and Importo keeps the 0 set above.
                Bilancio.GetTable(True)
                If Bilancio.GetDataTable.Rows.Count > 0 Then
                    Dim RowBilancio As DataRow = Bilancio.GetDataTable.Rows(0)
                    RegoleAggregazione.Item("DescBilancio") = RowBilancio("DescBilancio")
                    RegoleAggregazione.Item("CodPeriodo") = RowBilancio("Periodo")
                    Rows = prvPeriodi.SelectRow("Codice = " & RegoleAggregazione.Item("CodPeriodo"))
                    If Rows.Length > 0 Then
                        ' Mese starts at 1 and the month-name list at 0, so Mese 3 reads entry 2
                        ' of the names for the current language. The text is Esercizio, a space,
                        ' then that name.
                        RegoleAggregazione.Item("DescPeriodo") = Rows(0)("Esercizio") & " " & prvAppEnv.EnvPeriodi.NomeMesi(prvAppEnv.EnvLanguage)(Rows(0)("Mese") - 1).Description
                    End If

                    ' A new account-line query is built for each rule, filtered on the rule's
                    ' balance and on the Conto and Sottoconto set by the caller.
                    RigheBilanci = New VBilanciRigheRettificateTrad(EnvLocalTmp.Conn, "RigheBilancio")
                    RigheBilanci.WhereString = "BR.BilancioID=? And BR.Conto=? And BR.Sottoconto=?"

                    RigheBilanci.Param(0) = RegoleAggregazione.Item("CodBilancio")
                    RigheBilanci.Param(1) = prvConto
                    RigheBilanci.Param(2) = prvSottoconto


                    RigheBilanci.GetTable()

                    ' Only the current row is read. With no account row, Importo stays 0 and the
                    ' rule is not marked excluded.
                    If Not RigheBilanci.NoMoreRows Then
                        ' Verifico che sia il caso di non escludere la riga
                        Dim Verifica As Boolean = VerificaConto(Val(RegoleAggregazione.Item("TipoFiltro") & ""), RegoleAggregazione.Item("Filtro") & "")
                        If Verifica Then
                            ' A null amount counts as 0, and the value is then scaled by the
                            ' rule's Fattore, so an amount of 1000 with Fattore -1 stores -1000.
                            RegoleAggregazione.Item("Importo") = IIf(IsDBNull(RigheBilanci.Item(CampoImportoVal)), 0, RigheBilanci.Item(CampoImportoVal)) * RegoleAggregazione.Item("Fattore")
                        Else
                            RegoleAggregazione.Item("Escluso") = True
                        End If
                    End If
                End If
                ' Runs for every rule, whether or not a header was found, so strImporto shows
                ' Importo in the application's currency format.
                RegoleAggregazione.Item("strImporto") = Format(RegoleAggregazione.Item("Importo"), prvAppEnv.FormatoValuta)
                RegoleAggregazione.GetNextRow()
            Loop
        End Sub

        ''' <summary>
        ''' Same walk as SetDettaglio, but the amount comes from one cell at PosRiga and PosCol of
        ''' the table with the given CodInterno attached to each rule's balance. TipoContenuto picks
        ''' which stored value is read, and the Conto, Sottoconto and currency flags play no part.
        ''' </summary>
        Public Sub SetDettaglioCelle(ByVal CodInterno As String, ByVal PosRiga As Integer, ByVal PosCol As Integer, TipoContenuto As Integer)
            Dim CodAzienda As String = ""
            Dim Bilancio As BilanciTeste = Nothing
            Dim CampoImportoVal As String = "Importo"
            RegoleAggregazione.MoveToFirst()
            Do While Not RegoleAggregazione.NoMoreRows
                If CodAzienda <> RegoleAggregazione.Item("CodAzienda").ToString Then
                    CodAzienda = RegoleAggregazione.Item("CodAzienda").ToString
                    EnvLocalTmp.EnvConnOpen("Merger" & RegoleAggregazione.Item("CodAzienda").ToString.PadLeft(3, "0"c))
                    Bilancio = New BilanciTeste(EnvLocalTmp.Conn, "BilanciTeste")
                    Bilancio.WhereString = "Codice=?"
                End If

                Bilancio.Param(0) = RegoleAggregazione.Item("CodBilancio")
                Bilancio.GetTable(True)
                If Bilancio.GetDataTable.Rows.Count > 0 Then
                    Dim RowBilancio As DataRow = Bilancio.GetDataTable.Rows(0)
                    RegoleAggregazione.Item("DescBilancio") = RowBilancio("DescBilancio")
                    RegoleAggregazione.Item("CodPeriodo") = RowBilancio("Periodo")
                    Rows = prvPeriodi.SelectRow("Codice = " & RegoleAggregazione.Item("CodPeriodo"))
                    If Rows.Length > 0 Then
                        RegoleAggregazione.Item("DescPeriodo") = Rows(0)("Esercizio") & " " & prvAppEnv.EnvPeriodi.NomeMesi(prvAppEnv.EnvLanguage)(Rows(0)("Mese") - 1).Description
                    End If

                    Dim RowsAzienda() As DataRow = Aziende.GetDataTable.Select("Codice=" & CodAzienda)
                    ' Here DescAzienda carries the code and name joined by " - ", and
                    ' CodiceAzienda is not filled.
                    RegoleAggregazione.Item("DescAzienda") = RowsAzienda(0)("CodAzienda") & " - " & RowsAzienda(0)("RagioneSociale")

                    ' Prendo il contenuto della cella della tabella
                    RegoleAggregazione.Item("Importo") = 0
                    Dim JTC As New TabelleTeste(EnvLocalTmp.Conn, "TesteTabelle")
                    JTC.WhereString = "CodInterno=? And CodEntitaColl=? And Tipo=?"
                    JTC.Param(0) = CodInterno
                    JTC.Param(1) = RegoleAggregazione.Item("CodBilancio")
                    ' The table type follows the header's Ambito: 1 looks up a
                    ' consolidated-balance table, and any other value looks up a plain balance
                    ' table.
                    If Bilancio.Item("Ambito") = 1 Then
                        JTC.Param(2) = TabelleTeste.TipoTabella.BILANCIO_CONSOLIDATO
                    Else
                        JTC.Param(2) = TabelleTeste.TipoTabella.BILANCIO
                    End If
                    JTC.GetTable(True)
                    If JTC.GetDataTable.Rows.Count > 0 Then
                        ContenutoCella = New TabelleCelleContNum(EnvLocalTmp.Conn, "ContenutoCelleNumerico")
                        ContenutoCella.WhereString = "Codice=? And PosRiga=? And PosCol=?"
                        ContenutoCella.Param(0) = JTC.Item("Codice")
                        ContenutoCella.Param(1) = PosRiga
                        ContenutoCella.Param(2) = PosCol
                        ContenutoCella.GetTable()
                        If ContenutoCella.GetDataTable.Rows.Count > 0 Then
                            ' Numero cells copy Valore1 as stored, with null giving 0. Formula
                            ' cells multiply Valore2 by the rule's Fattore, with null giving 0.
                            ' Any other type leaves Importo at the 0 set above.
                            If TipoContenuto = DETabellaCelle.TipiContenuto.Numero Then
                                RegoleAggregazione.Item("Importo") = IIf(ContenutoCella.Item("Valore1") Is DBNull.Value, 0, ContenutoCella.Item("Valore1"))
                            ElseIf TipoContenuto = DETabellaCelle.TipiContenuto.Formula Then
                                If IsDBNull(ContenutoCella.Item("Valore2")) Then
                                    RegoleAggregazione.Item("Importo") = 0
                                Else
                                    RegoleAggregazione.Item("Importo") = ContenutoCella.Item("Valore2") * RegoleAggregazione.Item("Fattore")
                                End If
                            End If
                        End If
                    End If

                End If
                RegoleAggregazione.GetNextRow()
            Loop

        End Sub

        ''' <summary>
        ''' Avvia la verifica del conto se è il caso di escludere la riga
        ''' </summary>
        ''' <param name="TipoFiltro">
        ''' 0-Classi
        ''' 1-Codici
        ''' 2-Gruppi Codici
        ''' 3-Descrizione
        ''' </param>
        ''' <param name="Filtro">
        ''' 0-Filtro stringa delimitata da |
        ''' 1-Filtro stringa delimitata da |
        ''' 2-Filtro stringa contenente una tabella
        ''' 3-Filtro stringa delimitata da |
        ''' </param>
        ''' <returns>True se il conto non va escluso</returns>
        Public Function VerificaConto(ByVal TipoFiltro As Integer, Filtro As String) As Boolean


            Select Case TipoFiltro
                Case 0

                Case 1

                Case 2

                Case 3

            End Select

            Return True


        End Function


    End Class

End Namespace
