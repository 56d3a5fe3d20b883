' Toolbar and menu actions of the balance management form, all driven by the current row of
' prvTesteBilancio. Reclassification rules are copied from the global connection into the local
' one as per-balance rows. Those rows later feed the reclassified generation path. The Genera
' button chooses among three paths by the header's Origine: company generation through
' BilancioSocietà, aggregation through AggregatoreBilanci, or reclassification through
' BilancioRiclassificato followed by Quadratura. MenuItem2.Checked is shared by all three paths as
' the "zero amounts first" switch. Other handlers open adjustment, detail, import and report
' forms, collect imported headers and recompute the default-statement flag.
Imports Microsoft.VisualBasic
Imports System.Collections
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Data
Imports System.Drawing

Imports AppWindows
Imports AppDb
Imports AppObject
Imports AppDBBaseClass
Imports ImpExpData
Imports AppComponents.ConvertiValuta

Namespace AppBase
Partial Public Class GestioneBilancioForm
    Inherits AppWindows.SinglePageForm

#Region " Windows Form Designer generated code "

#Region " Classic Toolbar Buttons "
#End Region


#End Region

#Region " Properties "

#End Region

#Region " Shared Functions "

    ''' <summary>
    ''' Appends every rule of structure RiclassificaID into BilanciRiclassifiche on the destination
    ''' connection, stamping each row with Codice. For example, RiclassificaID = 7 and Codice = 42
    ''' select "42 AS Codice,ContoDest,..." from StruttureRiclassifiche WHERE "Codice = 7". Each
    ''' copied row therefore carries the balance code 42 instead of the structure code 7.
    ''' </summary>
    Private Sub CopyRiclassifica(ByRef SorgenteConn As AppDb.AppDbConnection, ByRef DestinazioneConn As AppDb.AppDbConnection, ByVal RiclassificaID As Integer, ByVal Codice As Integer)
        Dim srcTable As New AppDbLGTable(SorgenteConn, "Sorgente")
        srcTable.FromString = "StruttureRiclassifiche"
        ' The leading literal column takes the place of the source Codice, so the destination rows
        ' are keyed by the balance header and not by the structure.
        srcTable.FieldsNameList = Codice.ToString & " AS Codice,ContoDest,SottocontoDest,ContoSrc,SottoContoSrc,Segno,Regola,AppRegolaSuSottoConto"
        srcTable.WhereString = "Codice = " & RiclassificaID.ToString
        Dim destTable As New AppDb.AppDbLGTable(DestinazioneConn, "Destinazione")
        destTable.FromString = "BilanciRiclassifiche"
        destTable.AppendFrom(srcTable)

        ' Both table wrappers are released only after AppendFrom has finished reading the source
        ' and writing the destination.
        srcTable.Dispose()
        srcTable = Nothing
        destTable.Dispose()
        destTable = Nothing
    End Sub

    ''' <summary>
    ''' The old rows must be deleted before the copy. Copying first would let the delete remove the
    ''' fresh rows, and skipping the delete would leave every rule twice.
    ''' </summary>
    Private Sub UpdateRiclassifica(ByRef SorgenteConn As AppDb.AppDbConnection, ByRef DestinazioneConn As AppDb.AppDbConnection, ByVal RiclassificaID As Integer, ByVal Codice As Integer)
        ' Delete riclassifica
        BilanciRiclassifiche.DeleteRiclassifica(DestinazioneConn, Codice)

        ' Copy riclassifica
        CopyRiclassifica(SorgenteConn, DestinazioneConn, RiclassificaID, Codice)
    End Sub

    ''' <summary>
    ''' The reclassified balance takes again the rules of its reclassification in place of its own.
    ''' </summary>
    Private Sub miAggiornaRiclassifica_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miAggiornaRiclassifica.Click
        ' The structure comes from the global connection and the per-balance copy goes to the
        ' local one. CodRiclassifica picks the structure and Codice is the balance that receives
        ' its rules.
        UpdateRiclassifica(AppEnv.EnvConnGlobal.Conn, AppEnv.EnvConnLocal.Conn, prvTesteBilancio.Item("CodRiclassifica"), prvTesteBilancio.Item("Codice"))
    End Sub

#End Region

#Region " Toolbar Buttons Handler "

    ''' <summary>
    ''' Opens the adjustments form restricted to the ContiOrdine group.
    ''' </summary>
    Protected Overridable Sub MICOrdine_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MICOrdine.Click
        Dim frmRettifiche As Rettifiche

        frmRettifiche = New Rettifiche(AppEnv.EnvLanguage)
        Me.OpenFormRettifiche(frmRettifiche, DERettificheTeste.GruppiRettifiche.ContiOrdine)
    End Sub

    ''' <summary>
    ''' Collects a snapshot of each imported header into BilanciImportatiTemp for later use
    ''' elsewhere in the form.
    ''' </summary>
    Private Sub ImpBilancio_BilancioImportato(ByRef TestaBilancio As DataRow) Handles ImpBilancio.BilancioImportato
        Dim DatiBilanciTemp As Object()

        ' ReDim with upper bound 24 gives 25 slots. Only the first 24 are filled, so the last one
        ' stays Nothing.
        ReDim DatiBilanciTemp(24)
        ' Array.Copy throws if the row has fewer than 24 columns. Any columns beyond the 24th are
        ' dropped.
        Array.Copy(TestaBilancio.ItemArray, DatiBilanciTemp, 24)
        BilanciImportatiTemp.Add(DatiBilanciTemp)
    End Sub

    ''' <summary>
    ''' Single dispatcher for the custom toolbar. It compares e.Button by identity against each
    ''' button field, so only the first matching branch runs. It can also be called directly with a
    ''' synthetic event.
    ''' </summary>
    Protected Overridable Sub GestioneBilancioForm_CustomButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles Me.CustomButtonClick
        Dim frmTrascodifica As Trascodifica
        Dim fmrParAggr As ParametriAggregatore
        Dim BilSocieta As BilancioSocietà
        Dim BilDatiBilancio As AppDBBaseClass.BilanciDatiBilancio
        Dim RegoleAggr As AppDBBaseClass.RegoleAggregazione
        Dim cmd As AppDB.AppDbCommand
        Dim InterDest As AppDBBaseClass.Intercompany
        Dim InterSrc As AppDBBaseClass.Intercompany
        Dim Riclass As AppDBBaseClass.BilanciRiclassifiche
        Dim StrRiclass As AppDBBaseClass.StruttureRiclassificheTeste
        Dim RigheSottoContiSrc As AppDBBaseClass.BilanciRigheRettificate
        Dim RigheSottoConti As AppDBBaseClass.BilanciRighe
        Dim CercaRigheAltreDivise As Boolean
        Dim Conti As DEBilanciConti
        Dim SottoConti As DEBilanciSottoconti
        Dim RigheParam As ParametriRigheBilancio
        Dim IntraQuadr As Quadratura
        Dim TestaBilancio As AppDBBaseClass.BilanciTeste
        Dim FormRiclass As Riclassifica
        Dim drArr As DataRow()
        Dim FormRettifiche As Rettifiche

        If e.Button.Equals(btnNuovo) Then
            ' What "Nuovo" does depends on the generation mode currently selected: a plain new
            ' record, a reclassification or an import.
            Select Case (CurrTipoGenerazione)
                Case TipoGenerazione.Bilancio
                    ' Copia da un bilancio già esistente
                    SetDataEntryStatus(AppWindows.SinglePageForm.Operation.NEW_RECORD)
                Case TipoGenerazione.Riclassifica
                    ' Riclassifica un bilancio esistente
                    If prvTesteBilancio("Origine") = Origine.Bilancio_Riclassificato Then
                        ' A balance whose Origine is already Bilancio_Riclassificato cannot be
                        ' reclassified again, so only the resource message is shown.
                        MsgBox(CStr(ResourceMgr.GetObject("ErrorMsg_4")))
                    Else
                        OpenFormSelRiclassifiche()
                    End If
                Case TipoGenerazione.Importa_Bilancio
                    OpenImportaBilancio()
            End Select

        ElseIf e.Button.Equals(btnDettaglio) Then
            ' The detail form is reused while it is alive and recreated once it has been closed.
            ' Either way, the instance goes through OpenFormDettaglioBilancio.
            If frmDettaglioBilancio Is Nothing OrElse frmDettaglioBilancio.IsDisposed Then
                frmDettaglioBilancio = New DettaglioBilancio(AppEnv.EnvLanguage)
            Else
                frmDettaglioBilancio.Activate()
            End If

            OpenFormDettaglioBilancio(frmDettaglioBilancio)

        ElseIf e.Button.Equals(btnDatiBilancio) Then
            OpenFormImportaDatiBilancio(frmDatiBilancio)

        ElseIf e.Button.Equals(btnTrascodifica) Then
            frmTrascodifica = New Trascodifica
            OpenFormTrascodifica(frmTrascodifica)

        ElseIf e.Button.Equals(btnAggregato) Then
            fmrParAggr = New ParametriAggregatore
            OpenFormParametriAggregatore(fmrParAggr)

        ElseIf e.Button.Equals(btnGenera) Then
            'Genera dati di bilancio (partendo da trascodifica + rettifiche + aggregazioni)
            If prvTesteBilancio.Item("BloccaBilancio") & "" = "T" Then
                ' Appending "" turns DBNull into an empty string, so a null BloccaBilancio counts
                ' as unlocked and only "T" blocks generation.
                MsgBox(Msg10, MsgBoxStyle.Information)
                Exit Sub
            End If
            ' The header's Origine decides which generator runs. Values not listed here do
            ' nothing.
            Select Case prvTesteBilancio.Item("Origine")
                Case Origine.Bilancio, Origine.Bilancio_Composto
                    ' SOCIETA'
                    If prvTesteBilancio.Item("Origine") Is DBNull.Value _
                    OrElse prvTesteBilancio.Item("Origine") = 0 Then
                        ' Company generation is taken when Origine is null or 0. Any other value
                        ' matched by this Case goes to aggregation. The balance's imported data is
                        ' loaded first.
                        BilDatiBilancio = New AppDBBaseClass.BilanciDatiBilancio(AppEnv.EnvConnLocal.Conn, "BilancioDatiBilancio", prvTesteBilancio.Item("Codice"))
                        BilDatiBilancio.GetTable()
                        ' With no imported rows there is nothing to generate from, so Msg03 is
                        ' shown and the handler stops before BilancioSocietà is created.
                        If BilDatiBilancio.NoMoreRows Then
                            MsgBox(Msg03)
                            Exit Sub
                        End If

                        ' Se arriviamo fin qui il bilancio non deriva da una cessione
                        BilSocieta = New BilancioSocietà
                        ' The generator takes its rounding and decimal settings for accounts and
                        ' sub-accounts from the header's "PD" columns, plus the translation code.
                        BilSocieta.AppEnv = AppEnv
                        BilSocieta.BilancioID = prvTesteBilancio.Item("Codice")
                        BilSocieta.CodiceTraduzione = prvTesteBilancio.Item("CodTradDef")
                        BilSocieta.TipoArrotondamento = prvTesteBilancio.Item("ArrotondaPD")
                        BilSocieta.CifreDecimaliC = prvTesteBilancio.Item("DecimaliContoPD")
                        BilSocieta.CifreDecimaliSC = prvTesteBilancio.Item("DecimaliSottocontoPD")
                        BilSocieta.AzzeraImporti = MenuItem2.Checked  'Azzeramento degli importi prima di generare
                        ' "T" maps to True. Null or any other text maps to False, again through
                        ' the & "" conversion.
                        BilSocieta.PrelevaIntercompany = IIf(prvTesteBilancio.Item("Intercompany") & "" = "T", True, False)
                        BilSocieta.SommaIntercompany = IIf(prvTesteBilancio.Item("SommaIntercompany") & "" = "T", True, False)

                        BilSocieta.GeneraPD()

                        ' After GeneraPD, the handler re-enters itself with a synthetic
                        ' btnDettaglio click, so the detail form opens or is activated on the
                        ' fresh data.
                        GestioneBilancioForm_CustomButtonClick(Me, New System.Windows.Forms.ToolBarButtonClickEventArgs(btnDettaglio))

                    Else

                        ' The aggregator is created lazily and kept across clicks. Its company,
                        ' target row and rules are overwritten on every run, so nothing stale from
                        ' a previous balance is used.
                        If BilAggregato Is Nothing Then BilAggregato = New AggregatoreBilanci(AppEnv)
                        BilAggregato.CodAzienda = AppEnv.EnvAziende.AziendaCorrente
                        BilAggregato.BilancioAggregato = prvTesteBilancio.GetCurrentRow
                        BilAggregato.RiduzioneCifreImporti = 1

                        ' Leggiamo le singole regole di aggregazione
                        RegoleAggr = New AppDBBaseClass.RegoleAggregazione(AppEnv.EnvConnLocal.Conn, "RegoleAggregazione")
                        ' The rule query uses a positional ? bound to Param(0). Rules with
                        ' CodBilancio of 0 or less are not read.
                        RegoleAggr.WhereString = "BilancioID=? AND CodBilancio>0"
                        RegoleAggr.Param(0) = prvTesteBilancio.Item("Codice")
                        RegoleAggr.GetTable()
                        ' Select() with no filter returns every loaded rule as a DataRow array.
                        BilAggregato.RegoleAggregazione = RegoleAggr.GetDataTable.Select()

                        ' The zeroing choice is passed through, as for company generation.
                        Me.EseguiAggregazione(MenuItem2.Checked)

                    End If

                Case Origine.Bilancio_Riclassificato
                    ' RICLASSIFICHE

                    ' Instanziamo un bilancio riclassificato
                    If BilRiclassificato Is Nothing Then BilRiclassificato = New BilancioRiclassificato()

                    ' Chiediamo se l'aggregato ha la seconda divisa
                    StrRiclass = New AppDBBaseClass.StruttureRiclassificheTeste(AppEnv.EnvConnGlobal.Conn, "StruttureRiclassifiche")
                    ' The structure is looked up on the global connection, where CodRiclassifica
                    ' points.
                    StrRiclass.WhereString = "Codice = " & prvTesteBilancio.Item("CodRiclassifica")
                    StrRiclass.GetTable()

                    ' The flag stays False when the structure is not found. It becomes True only
                    ' when UsaSecondaDivisa is "T".
                    CercaRigheAltreDivise = False
                    If StrRiclass.RecordCount > 0 Then
                        ' Cerchiamo le righe del bilancio in prima divisa solo se la riclassifica non ha la 2 divisa
                        CercaRigheAltreDivise = (StrRiclass.Item("UsaSecondaDivisa") & "" = "T")
                    End If

                    ' Leggiamo le singole righe della tabella "Riclassifica" (quella interna al modulo, che è diversa da quella
                    ' guida
                    Riclass = New AppDBBaseClass.BilanciRiclassifiche(AppEnv.EnvConnLocal.Conn, "BilanciRiclassifiche")
                    ' These are the per-balance rule rows written by CopyRiclassifica, ordered by
                    ' destination account and then destination sub-account.
                    Riclass.WhereString = "Codice = " & prvTesteBilancio.Item("Codice")
                    Riclass.OrderFieldsList = "ContoDest,SottocontoDest"
                    Riclass.GetTable()
                    BilRiclassificato.Riclassifica = Riclass.GetDataTable().Select()

                    ' Prima di aggregare cancelliamo gli importi già riportati in precedenza, che potrebbero essere
                    ' andati in conflitto con l'attuale situazione.
                    cmd = New AppDB.AppDbCommand(AppEnv.EnvConnLocal.Conn.ProviderType)
                    ' One command and one parameter serve all three statements. The parameter
                    ' stays bound to this balance's Codice, so each statement targets only that
                    ' balance.
                    cmd.Connection = AppEnv.EnvConnLocal.Conn
                    cmd.Parameters.Add(New AppDbDataParameter(cmd.Connection.ProviderType))
                    cmd.Parameters.Item(0).ParameterName = "@Parameter1"
                    cmd.CommandText = "UPDATE BilanciRighe SET ImportoSD = 0 WHERE BilancioID=?"
                    cmd.Parameters.Item(0).Value = prvTesteBilancio.Item("Codice")

                    ' Second-currency amounts are always cleared before reclassifying, whatever
                    ' MenuItem2 says.
                    cmd.ExecuteNonQuery() ' Cancella ImportoSD           

                    ' Only intercompany rows with Origine = 1 are removed. The remaining rows are
                    ' then read back as InterDest.
                    cmd.CommandText = "DELETE FROM Intercompany WHERE BilancioID=? AND Origine=1"
                    cmd.ExecuteNonQuery() ' Cancella intercompany rettificato

                    ' Copiato il 06/10/2014
                    If MenuItem2.Checked Then
                        ' First-currency amounts are zeroed only when the same "zero first" menu
                        ' option is checked.
                        cmd.CommandText = "UPDATE BilanciRighe SET Importo = 0 WHERE BilancioID=?"
                        cmd.ExecuteNonQuery() ' Cancella Importo
                    End If

                    ' Leggiamo anche le rettifiche di Intercompany da applicare nella riclassifica
                    'INTERCOMPANY DESTINAZIONE
                    InterDest = New AppDBBaseClass.Intercompany(AppEnv.EnvConnLocal.Conn, "IntercompanyDest")
                    ' This read comes after the delete above, so it holds only the intercompany
                    ' rows that survived it.
                    InterDest.WhereString = "BilancioID=" & prvTesteBilancio.Item("Codice")
                    InterDest.GetTable()

                    'INTERCOMPANY SORGENTE
                    InterSrc = New AppDBBaseClass.Intercompany(AppEnv.EnvConnLocal.Conn, "IntercompanySrc")
                    ' The source side is the balance named in RiclassificaBilSrc, the balance
                    ' being reclassified.
                    InterSrc.WhereString = "BilancioID=" & prvTesteBilancio.Item("RiclassificaBilSrc")
                    InterSrc.GetTable()

                    RigheSottoConti = New AppDBBaseClass.BilanciRighe(AppEnv.EnvConnLocal.Conn, "SottoConti")
                    RigheSottoConti.WhereString = "BilancioID = " & prvTesteBilancio.Item("Codice")
                    RigheSottoConti.GetTable()
                    BilRiclassificato.RigheSottoConti = RigheSottoConti
                    ' The filter uses the alias BR, so it must match the alias in the query built
                    ' by BilanciRigheRettificate.
                    RigheSottoContiSrc = New AppDBBaseClass.BilanciRigheRettificate(AppEnv.EnvConnLocal.Conn, "SottoConti", True)
                    RigheSottoContiSrc.WhereString = "BR.BilancioID = " & prvTesteBilancio.Item("RiclassificaBilSrc")

                    RigheSottoContiSrc.GetTable()
                    ' ... completiamo il bilancio riclassificato ...
                    BilRiclassificato.RigheSottoContiSorgente = RigheSottoContiSrc
                    BilRiclassificato.Intercompany = InterDest
                    BilRiclassificato.IntercompanySorgente = InterSrc

                    ' Only the current row of the source lines is checked. A null ImportoRett
                    ' shows ErrorMsg_5, and the valorisation then runs with False as its third
                    ' argument instead of True.
                    If RigheSottoContiSrc.Item("ImportoRett") Is DBNull.Value Then
                        MsgBox(CStr(ResourceMgr.GetObject("ErrorMsg_5")), MsgBoxStyle.Information)
                        ' ... e alla fine lo valorizziamo per stamparlo
                        BilRiclassificato.ValorizzaRiclassificato(prvTesteBilancio.Item("Codice"), prvTesteBilancio.Item("RiclassificaBilSrc"), False, CercaRigheAltreDivise)
                    Else
                        ' ... e alla fine lo valorizziamo per stamparlo
                        BilRiclassificato.ValorizzaRiclassificato(prvTesteBilancio.Item("Codice"), prvTesteBilancio.Item("RiclassificaBilSrc"), True, CercaRigheAltreDivise)
                    End If

                    ' The second-currency figures are recomputed through Quadratura only when
                    ' Ambito is 0 or null. Any other scope stops after valorisation.
                    If prvTesteBilancio.Item("Ambito") Is DBNull.Value OrElse prvTesteBilancio.Item("Ambito") = 0 Then

                        ' Sub-accounts are loaded before accounts because DEBilanciConti receives
                        ' the loaded SottoConti object.
                        RigheParam = New ParametriRigheBilancio(AppEnv.EnvConnLocal.Conn, "BilanciRighe_Paramatro", prvTesteBilancio.Item("Codice"))
                        SottoConti = New DEBilanciSottoconti(AppEnv.EnvConnLocal.Conn, "SottoConti", prvTesteBilancio.Item("Codice"), prvTesteBilancio.Item("CodTradDef"))
                        SottoConti.GetTable()

                        Conti = New DEBilanciConti(AppEnv.EnvConnLocal.Conn, "Conti", prvTesteBilancio.Item("Codice"), prvTesteBilancio.Item("CodTradDef"), SottoConti)
                        Conti.GetTable()

                        IntraQuadr = New Quadratura

                        ' Quadratura receives the period, the loaded rows and both currencies'
                        ' codes, rounding and decimals from the header, then GeneraSD runs on
                        ' them.
                        IntraQuadr.AppEnv = AppEnv
                        IntraQuadr.PeriodoID = prvTesteBilancio.Item("Periodo")
                        IntraQuadr.BilancioID = prvTesteBilancio.Item("Codice")
                        IntraQuadr.RigheConti = Conti
                        IntraQuadr.RigheSottoConti = SottoConti
                        IntraQuadr.ParametriRigheBilancio = RigheParam
                        IntraQuadr.CodPrimaDivisa = prvTesteBilancio.Item("CodPrimaDivisa")
                        IntraQuadr.TipoArrotondamentoPD = prvTesteBilancio.Item("ArrotondaPD")
                        IntraQuadr.CifreDecimaliCPD = prvTesteBilancio.Item("DecimaliContoPD")
                        IntraQuadr.CifreDecimaliSCPD = prvTesteBilancio.Item("DecimaliSottoContoPD")
                        IntraQuadr.CodSecondaDivisa = prvTesteBilancio.Item("CodSecondaDivisa")
                        IntraQuadr.TipoArrotondamentoSD = prvTesteBilancio.Item("ArrotondaSD")
                        IntraQuadr.CifreDecimaliCSD = prvTesteBilancio.Item("DecimaliContoSD")
                        IntraQuadr.CifreDecimaliSCSD = prvTesteBilancio.Item("DecimaliSottoContoSD")
                        IntraQuadr.GeneraSD()
                    Else

                    End If

            End Select

        ElseIf e.Button.Equals(btnRiclassifica) Then
            ' The whole header table is loaded, and the source header is then picked from it in
            ' memory.
            TestaBilancio = New AppDBBaseClass.BilanciTeste(AppEnv.EnvConnLocal.Conn, "BilanciTesteRiclassifica")
            FormRiclass = New Riclassifica

            FormRiclass.MyEnv = AppEnv

            FormRiclass.SoloStruttura = False
            ' CodiceRiclassifica and CodiceDestinazione both take this balance's Codice. The
            ' origin is RiclassificaBilSrc.
            FormRiclass.CodiceRiclassifica = prvTesteBilancio.Item("Codice")
            FormRiclass.CodiceOrigine = prvTesteBilancio.Item("RiclassificaBilSrc")
            FormRiclass.CodiceDestinazione = prvTesteBilancio.Item("Codice")
            FormRiclass.CodiceTraduzione = prvTesteBilancio.Item("CodTradDef")

            TestaBilancio.GetTable()
            ' If no header has Codice equal to RiclassificaBilSrc, drArr is empty and drArr(0)
            ' throws.
            drArr = TestaBilancio.SelectRow("Codice=" & prvTesteBilancio.Item("RiclassificaBilSrc"))
            FormRiclass.CodiceTraduzioneSrc = drArr(0).Item("CodTradDef")

            ' Carica il form Riclassifica passando i codici delle strutture
            ' (codice della riclassifica, codice della destinazione e codice dell'origine
            ' e apre il form
            FormRiclass.MdiParent = Me.MdiParent
            ' Opened as a non-modal MDI child of this form's parent.
            FormRiclass.Show()

        ElseIf e.Button.Equals(btnRettifiche) Then

            ' Company adjustments, the Società group.
            FormRettifiche = New Rettifiche(AppEnv.EnvLanguage)
            OpenFormRettifiche(FormRettifiche, DERettificheTeste.GruppiRettifiche.Società)

        ElseIf e.Button.Equals(btnStampe) Then
            ' The print, edit and delete buttons reuse their menu handlers, passing the toolbar
            ' event arguments as the EventArgs.
            MIB_Click(MIBilancio, e)
        ElseIf e.Button.Equals(btnModifica) Then
            MIModifica_Click(MIModifica, e)
        ElseIf e.Button.Equals(btnElimina) Then
            MIElimina_Click(MIElimina, e)

        End If

    End Sub

    ''' <summary>
    ''' Intercompany adjustments.
    ''' </summary>
    Private Sub MIRettificheI_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIRettificheI.Click
        Dim frmRettifiche As Rettifiche

        frmRettifiche = New Rettifiche(AppEnv.EnvLanguage)
        Me.OpenFormRettifiche(frmRettifiche, DERettificheTeste.GruppiRettifiche.Intercompany)
    End Sub

    ''' <summary>
    ''' Intercompany adjustments for memorandum accounts, the Intercompany_ContiOrdine group.
    ''' </summary>
    Private Sub MIRettificheICO_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIRettificheICO.Click
        Dim frmRettifiche As Rettifiche

        frmRettifiche = New Rettifiche(AppEnv.EnvLanguage)
        Me.OpenFormRettifiche(frmRettifiche, DERettificheTeste.GruppiRettifiche.Intercompany_ContiOrdine)
    End Sub

#End Region

#Region " Report Conti Eliminati "

    ''' <summary>
    ''' Builds the eliminated-accounts report for this balance. The data is loaded into a table and
    ''' handed to a modal viewer together with the company name as a report parameter.
    ''' </summary>
    Private Sub MIDBCE_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIDBCE.Click
        Dim rptSource As CRDatiBilancioContiEliminati
        Dim rptForm As frmReportView
        Dim rptParameters As ArrayList

        rptParameters = New ArrayList
        rptParameters.Add(New AppObject.ValueDescriptionItem(AppEnv.EnvAziende.RagioneSociale, "RagioneSociale"))
        ' The wait cursor covers only the data load and is reset before the viewer opens.
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        rptSource = New CRDatiBilancioContiEliminati(AppEnv.EnvConnLocal.Conn, "rptDatiBilancioContiEliminati", prvTesteBilancio.Item("Codice"))
        rptSource.GetTable()
        System.Windows.Forms.Cursor.Current = Cursors.Default

        rptForm = New frmReportView()
        ' The .rpt file is looked up in the Report folder under the application's startup path.
        rptForm.rptPath = Application.StartupPath & "\Report"
        rptForm.rptName = "rptDatiBilancioContiEliminati.rpt"
        rptForm.rptTable = rptSource.GetDataTable()
        rptForm.rptParameters = rptParameters
        rptForm.ShowDialog()
    End Sub

#End Region

#Region " Set Predefinite "

    ''' <summary>
    ''' This runs on every validation of the holding lookup and overwrites whatever chkPredefinito
    ''' held. The flag becomes T only when no other default statement exists with the same
    ''' CodStruttura and Tipo in the same scope. It is recomputed only for Ambito 0 or null.
    ''' </summary>
    Private Sub LookUpEditHolding_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles LookUpEditHolding.Validated

        ' The search runs on the rows already loaded in prvTesteBilancio's table, not on the
        ' database.
        If prvTesteBilancio.Item("Ambito") Is DBNull.Value OrElse prvTesteBilancio.Item("Ambito") = 0 Then
            Dim drs() As DataRow

            If prvTesteBilancio.Item("PerConsolidare") Is DBNull.Value OrElse prvTesteBilancio.Item("PerConsolidare") = "F" Then
                ' A record whose Codice is still empty uses -1, so the Codice <> clause excludes
                ' only a row with Codice -1. For example, Codice 5, CodStruttura 3 and Tipo 1 give
                ' "... Codice <> 5 AND CodStruttura = 3 AND Tipo = 1".
                drs = prvTesteBilancio.GetDataTable.Select("(Ambito = 0 OR Ambito IS NULL) AND (PerConsolidare = 'F' OR PerConsolidare IS NULL) AND Predefinito = 'T' AND Codice <> " & IIf(prvTesteBilancio.Item("Codice").ToString = "", -1, prvTesteBilancio.Item("Codice")) & " AND CodStruttura = " & prvTesteBilancio.Item("CodStruttura") & " AND Tipo = " & prvTesteBilancio.Item("Tipo"))
                ' Controlla che nella stessa societa' non esista già un bilancio d'esercizio predefinito per quella struttura
            Else
                ' For consolidation, the scope is the same CodHolding, and Ambito must be exactly
                ' 0 (null is not accepted here).
                drs = prvTesteBilancio.GetDataTable.Select("Ambito = 0 AND PerConsolidare = 'T' AND CodHolding = " & prvTesteBilancio.Item("CodHolding") & " AND " & "Predefinito = 'T' AND Codice <> " & IIf(prvTesteBilancio.Item("Codice").ToString = "", -1, prvTesteBilancio.Item("Codice")) & " AND CodStruttura = " & prvTesteBilancio.Item("CodStruttura") & " AND Tipo = " & prvTesteBilancio.Item("Tipo"))
                ' Controlla che nella stessa holding non esista già un bilancio consolidato predefinito per quella struttura
            End If

            ' The row and the check box are set together so the editor shows the stored value. Any
            ' existing default elsewhere forces "F".
            If drs.Length = 0 Then
                prvTesteBilancio.Item("Predefinito") = "T"
                chkPredefinito.EditValue = "T"
            Else
                prvTesteBilancio.Item("Predefinito") = "F"
                chkPredefinito.EditValue = "F"
            End If
        End If

    End Sub

#End Region

End Class

End Namespace
