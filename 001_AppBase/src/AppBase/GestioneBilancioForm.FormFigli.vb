' Manages balance-sheet headers in a single-page data-entry form and opens the child forms that
' work on the selected header. Before a new header is saved, the form fills in its code, period,
' structure and origin, and records the new code and structure in wBilancioId and wCodStruttura.
' After the update, those two values drive InsertRigheBilancio, and the after-command handler
' resets them to -1. The XML import loads the imported headers into the same table and keeps a
' single default balance per matching group. The Open methods copy fields of the current header
' row into each child form before showing it.
Imports AppObject
Imports AppDbBaseClass
Imports AppDb
Imports DocumentManager
Imports AppWindows

Namespace AppBase

Partial Public Class GestioneBilancioForm
	Inherits AppWindows.SinglePageForm

    ''' <summary>
    ''' Runs once a data-entry command has finished. A new record is prefilled from the current
    ''' balance parameters. After a read, the buttons and menu items are enabled according to
    ''' whether any header exists.
    ''' </summary>
    Private Sub NuovoBilancio_AfterExecDataEntryCommand() Handles Me.AfterExecDataEntryCommand
        Select Case DataEntryStatus
            Case AppWindows.SinglePageForm.Operation.NEW_RECORD
                LookUpTipoBilancio.Enabled = True
                ' With no parameter row there is nothing to prefill, so the new entry is cancelled
                ' and Msg02 is shown.
                If prvParametriBilancio.NoMoreRows Then
                    SetDataEntryStatus(SinglePageForm.Operation.UNDO_RECORD)
                    MsgBox(Msg02)
                Else
                    ' SeekRow takes an array of key values, and a structure needs only one.
                    Dim Key(0) As Object
                    ButtonEditDesc.EditValue = prvParametriBilancio.Item("Descrizione")
                    LookUpStrBilancio.EditValue = prvParametriBilancio.Item("StrutturaBilancio")
                    Key(0) = prvParametriBilancio.Item("StrutturaBilancio")
                    prvStrutture.SeekRow(Key)
                    ' The default translation comes from the structure; if the seek finds no row,
                    ' the lookup keeps its previous value.
                    If Not prvStrutture.GetCurrentRow Is Nothing Then LookUpTraduzione.EditValue = prvStrutture.Item("CodTradDef")
                    LookUpPrimaDivisa.EditValue = prvParametriBilancio.Item("PrimaDivisa")
                    LookUpArrotondaPD.EditValue = prvParametriBilancio.Item("ArrotondaPD")
                    SpinDecContoPD.EditValue = prvParametriBilancio.Item("DecimaliContoPD")
                    SpinDecSottocontoPD.EditValue = prvParametriBilancio.Item("DecimaliSottocontoPD")
                    LookUpSecondaDivisa.EditValue = prvParametriBilancio.Item("SecondaDivisa")
                    LookUpArrotondaSD.EditValue = prvParametriBilancio.Item("ArrotondaSD")
                    SpinDecContoSD.EditValue = prvParametriBilancio.Item("DecimaliContoSD")
                    SpinDecSottocontoSD.EditValue = prvParametriBilancio.Item("DecimaliSottocontoSD")
                    chkIntercompany.EditValue = prvParametriBilancio.Item("Intercompany")
                    chkSommaIntercompany.EditValue = prvParametriBilancio.Item("SommaIntercompany")
                    ' The intercompany flags are written straight into the header row as well as
                    ' into the two check boxes.
                    prvTesteBilancio.Item("Intercompany") = prvParametriBilancio.Item("Intercompany")
                    prvTesteBilancio.Item("SommaIntercompany") = prvParametriBilancio.Item("SommaIntercompany")
                End If
            Case AppWindows.SinglePageForm.Operation.READ_RECORD
                ' An empty list leaves only New usable, and the export, edit, update-structure,
                ' delete and XBRL items are disabled.
                If prvTesteBilancio.RecordCount = 0 Then
                    btnNuovo.Enabled = True
                    MIEsporta.Enabled = False
                    MIModifica.Enabled = False
                    MIAggiornaStruttura.Enabled = False
                    MIElimina.Enabled = False
                    MIBilancioXBRL.Enabled = False
                Else
                    btnGenera.Enabled = True
                    btnDettaglio.Enabled = True
                    btnRettifiche.Enabled = True
                    btnStampe.Enabled = True
                    MIEsporta.Enabled = True
                    MIAggiornaStruttura.Enabled = True
                    MIElimina.Enabled = True
                    MIModifica.Enabled = True
                    ' The XBRL item depends on IsBilancioXBRL, and the toolbar is rebuilt from the
                    ' header's Origine.
                    MIBilancioXBRL.Enabled = IsBilancioXBRL()
                    SetToolBar(prvTesteBilancio.Item("Origine"))
                End If
        End Select
        ' Reset after every command, so only a save of a new record can leave real values for
        ' NuovoBilancio_AfterUpdate.
        wBilancioId = -1
        wCodStruttura = -1
    End Sub

    ''' <summary>
    ''' Runs before a data-entry command. New records default to Ambito 0 and PerConsolidare "F".
    ''' Saving a new record completes the fields the user does not enter.
    ''' </summary>
    Private Sub NuovoBilancio_BeforeExecDataEntryCommand() Handles Me.BeforeExecDataEntryCommand
        Select Case OperationSelected
            Case SinglePageForm.Operation.NEW_RECORD
                prvTesteBilancio.DefaultValues("Ambito") = 0
                prvTesteBilancio.DefaultValues("PerConsolidare") = "F"
            Case SinglePageForm.Operation.SAVE_RECORD
                If DataEntryStatus = SinglePageForm.Operation.NEW_RECORD Then
                    Dim Key(0) As Object
                    ' The header code is the next value of counter 1.
                    prvTesteBilancio.Item("Codice") = prvContatore.GetCounterValue(1)
                    AppEnv.EnvPeriodi.GetPeriodo()
                    ' A PeriodoID of -1 means GetPeriodo found no current period, so one is
                    ' created and its value is stored.
                    If AppEnv.EnvPeriodi.PeriodoID <> -1 Then
                        prvTesteBilancio.Item("Periodo") = AppEnv.EnvPeriodi.PeriodoID
                    Else
                        prvTesteBilancio.Item("Periodo") = AppEnv.EnvPeriodi.CreatePeriodo
                        ' The list, read with no period, is read again with the new one.
                        prvTesteBilancio.Param(0) = prvTesteBilancio.Item("Periodo")
                    End If
                    ' The record stores the structure's Codice column, found by seeking with the
                    ' lookup's value, not the lookup value itself.
                    Key(0) = LookUpStrBilancio.EditValue
                    prvStrutture.SeekRow(Key)
                    prvTesteBilancio.Item("CodStruttura") = prvStrutture.Item("Codice")
                    ' A translation already chosen is kept, and the structure default is used only
                    ' when the field is null.
                    If IsDBNull(prvTesteBilancio.Item("CodTradDef")) Then _
                        prvTesteBilancio.Item("CodTradDef") = prvStrutture.Item("CodTradDef")
                    prvTesteBilancio.Item("TipoCE") = prvStrutture.Item("TipoCE")
                    prvTesteBilancio.Item("Origine") = CurrOrigine
                    'controllo se devo creare le righe del bilancio
                    wBilancioId = prvTesteBilancio.Item("Codice")
                    wCodStruttura = prvTesteBilancio.Item("CodStruttura")
                End If
        End Select
    End Sub

#Region " Metodi umanizzanti "
#Region " Gestione Bilanci "
#Region " Metodi che aprono form figli "
	''' <summary>
	''' Asks for an XML file, starting in AppEnv.Path\Documenti\&lt;company&gt;\&lt;year&gt;
	''' &lt;month&gt;, where month 3 becomes "03". It then imports the file for the current period,
	''' adds the imported headers to the table and marks the last imported one as the default of its
	''' group.
	''' </summary>
	Protected Overridable Sub OpenImportaBilancio()
		Dim xmlFile As OpenFileDialog = New OpenFileDialog
		xmlFile.Filter = "File XML (*.xml)|*.xml"
		Dim Dir As String = "\Documenti\" & AppEnv.EnvAziende.CodAzienda & "\" & AppEnv.EnvPeriodi.Esercizio.ToString _
		   & " " & AppEnv.EnvPeriodi.Mese.ToString.PadLeft(2, "0"c)
		xmlFile.InitialDirectory = AppEnv.Path & Dir
		xmlFile.RestoreDirectory = True
		If xmlFile.ShowDialog() = DialogResult.OK Then
			ImpBilancio = New ImportaEsportaBilanci(AppEnv)
			Me.Cursor = Cursors.WaitCursor
			Try
				' Predefinito stays False during the import, and the Finally block sets it back to
				' True whether or not the import succeeds.
				Predefinito = False
				ImpBilancio.ImportaBilancio(xmlFile.FileName, AppEnv.EnvPeriodi.PeriodoID)
				Dim newBil As DataRow
				' LoadDataRow with True adds each row as unchanged, and newBil ends up holding the
				' last row loaded.
				For Each rowValues As Object() In BilanciImportatiTemp
					newBil = prvTesteBilancio.GetDataTable.LoadDataRow(rowValues, True)
				Next
				Dim prevBil() As DataRow
				' Looks for other defaults with the same scope, consolidation flag, structure and
				' type, and with the same holding when consolidating. With scope 0, a null Ambito
				' or PerConsolidare counts as 0 or "F"; with scope 1, only a null PerConsolidare
				' counts as "F".
				If CurrAmbito = 0 Then
					If newBil("PerConsolidare") Is System.DBNull.Value OrElse newBil("PerConsolidare") = "F" Then
						prevBil = prvTesteBilancio.GetDataTable.Select("(Ambito = 0 OR Ambito IS NULL) AND (PerConsolidare = 'F' OR PerConsolidare IS NULL) AND Predefinito = 'T' AND Codice <> " & newBil("Codice") & " AND CodStruttura = " & newBil("CodStruttura") & " AND Tipo = " & newBil("Tipo"))
					Else
						prevBil = prvTesteBilancio.GetDataTable.Select("Ambito = 0 AND PerConsolidare = 'T' AND CodHolding = " & newBil("CodHolding") & " AND " & _
						   "Predefinito = 'T' AND Codice <> " & newBil("Codice") & " AND CodStruttura = " & newBil("CodStruttura") & " AND Tipo = " & newBil("Tipo"))
					End If
				Else
					If newBil("PerConsolidare") Is System.DBNull.Value OrElse newBil("PerConsolidare") = "F" Then
						prevBil = prvTesteBilancio.GetDataTable.Select("Ambito = 1 AND (PerConsolidare = 'F' OR PerConsolidare IS NULL) AND Predefinito = 'T' AND Codice <> " & newBil("Codice") & " AND CodStruttura = " & newBil("CodStruttura") & " AND Tipo = " & newBil("Tipo"))
					Else
						prevBil = prvTesteBilancio.GetDataTable.Select("Ambito = 1 AND PerConsolidare = 'T' AND CodHolding = " & newBil("CodHolding") & " AND " & _
						   "Predefinito = 'T' AND Codice <> " & newBil("Codice") & " AND CodStruttura = " & newBil("CodStruttura") & " AND Tipo = " & newBil("Tipo"))
					End If
				End If
				' Exactly one default per group: if none exists, the new row is set to "T";
				' otherwise every earlier default is cleared and the new row takes over.
				If prevBil.Length = 0 Then
					If newBil("Predefinito") <> "T" Then newBil("Predefinito") = "T"
				Else
					For Each vbil As DataRow In prevBil
						vbil("Predefinito") = "F"
					Next
					newBil("Predefinito") = "T"
				End If
				' Because the loaded rows were accepted, only the Predefinito edits made
				' afterwards leave rows modified for Update.
				prvTesteBilancio.Update()
			Catch ex As InvalidInputDataException
				' Invalid input shows the error detail and then a critical failure message; Exit
				' Sub skips the success message, while Finally still runs.
				MsgBox(CStr(ResourceMgr.GetObject("ErrorMsg_2")) + vbCrLf + ex.Message)
				MsgBox(CStr(ResourceMgr.GetObject("ErrorMsg_3")), MsgBoxStyle.Critical)
				Exit Sub
			Catch ex As Exception
				MsgBox(ex.ToString)
				MsgBox(CStr(ResourceMgr.GetObject("ErrorMsg_3")), MsgBoxStyle.Critical)
				Exit Sub
			Finally
				Predefinito = True
				Me.Cursor = System.Windows.Forms.Cursors.Default
			End Try
			MsgBox(CStr(ResourceMgr.GetObject("InfoMsg_2")))
		End If
	End Sub

	''' <summary>
	''' ByRef lets the caller's variable receive a new form when the old one is missing or disposed;
	''' a living form is activated and reconfigured instead.
	''' </summary>
	Protected Overridable Sub OpenFormImportaDatiBilancio(ByRef frmDatiBilancio As ImportaDatiExt)
		If frmDatiBilancio Is Nothing OrElse frmDatiBilancio.IsDisposed Then
			frmDatiBilancio = New ImportaDatiExt
		Else
			frmDatiBilancio.Activate()
		End If
		frmDatiBilancio.AppEnv = AppEnv
		frmDatiBilancio.CodiceBilancio = prvTesteBilancio.Item("Codice")
		frmDatiBilancio.TipoImportazione = ImportaDatiExt.Tipo.DATI_BILANCIO
		' Appending "" turns a DBNull into an empty string, so a null flag counts as not locked;
		' the same test is used in the other Open methods.
		frmDatiBilancio.BloccaBilancio = (prvTesteBilancio.Item("BloccaBilancio") & "" = "T")
		frmDatiBilancio.MdiParent = Me.ParentForm
		frmDatiBilancio.Show()
	End Sub

	''' <summary>
	''' The caller must pass an existing instance. This form is parented to AppEnv.ApplContainer
	''' rather than to Me.ParentForm.
	''' </summary>
	Protected Overridable Sub OpenFormTrascodifica(ByRef frmTrascodifica As Trascodifica)
		frmTrascodifica.AppEnv = AppEnv
		frmTrascodifica.CodiceBilancio = prvTesteBilancio.Item("Codice")
		frmTrascodifica.CodiceStruttura = prvTesteBilancio.Item("CodStruttura")
		frmTrascodifica.CodiceTraduzione = prvTesteBilancio.Item("CodTradDef")
		frmTrascodifica.BloccaBilancio = (prvTesteBilancio.Item("BloccaBilancio") & "" = "T")
		frmTrascodifica.MdiParent = AppEnv.ApplContainer
		frmTrascodifica.Show()
	End Sub

	''' <summary>
	''' The aggregator is created once and reused. Each call points it at the current company and
	''' header row, with a figure reduction of 1, and then gives it to the parameters form.
	''' </summary>
	Protected Overridable Sub OpenFormParametriAggregatore(ByRef frmParametriAggregatore As ParametriAggregatore)
		frmParametriAggregatore.AppEnv = AppEnv
		frmParametriAggregatore.BilancioID = prvTesteBilancio.Item("Codice")
		frmParametriAggregatore.CodiceStruttura = prvTesteBilancio.Item("CodStruttura")
		If BilAggregato Is Nothing Then
			BilAggregato = New AggregatoreBilanci(AppEnv)
		End If
		BilAggregato.CodAzienda = AppEnv.EnvAziende.AziendaCorrente
		BilAggregato.BilancioAggregato = prvTesteBilancio.GetCurrentRow
		BilAggregato.RiduzioneCifreImporti = 1
		frmParametriAggregatore.Aggregatore = BilAggregato
		frmParametriAggregatore.Show()
	End Sub

	''' <summary>
	''' Builds a zoom of the reclassifications whose source structure is the current balance's
	''' structure, showing the source and destination structure codes.
	''' </summary>
	Protected Overridable Sub OpenFormSelRiclassifiche()
		currZoomRiclassifiche = New ZoomForm
		currZoomRiclassifiche.Text = "Seleziona Riclassifica"
		currZoomRiclassifiche.Connection = AppEnv.EnvConnGlobal.Conn
		currZoomRiclassifiche.ZoomName = "StruttureRiclassificheTeste"
		currZoomRiclassifiche.FieldsNameList = "StruttureRiclassificheTeste.Codice,StruttureRiclassificheTeste.Descrizione," & _
	   "StruttureRiclassificheTeste.StrutturaSrc,StruttureRiclassificheTeste.StrutturaDest," & _
	   "StruttureTeste.CodStruttura AS CodStrutturaSrc,StruttureTeste_1.CodStruttura AS " & _
	   "CodStrutturaDest,StruttureRiclassificheTeste.UsaSecondaDivisa"
		' The structure code is inserted directly into the filter text.
		currZoomRiclassifiche.WhereString = "StruttureRiclassificheTeste.StrutturaSrc=" & prvTesteBilancio.Item("CodStruttura")
		' StruttureTeste is joined twice, the second time as StruttureTeste_1, so that the source
		' and destination codes come from separate rows.
		currZoomRiclassifiche.ViewDef = "StruttureRiclassificheTeste INNER JOIN StruttureTeste ON " & _
	   "StruttureRiclassificheTeste.StrutturaSrc = StruttureTeste.Codice INNER JOIN " & _
	   "StruttureTeste StruttureTeste_1 ON StruttureRiclassificheTeste.StrutturaDest = " & _
	   "StruttureTeste_1.Codice"
		currZoomRiclassifiche.VisibleColumnList = "Descrizione,CodStrutturaSrc,CodStrutturaDest"
		currZoomRiclassifiche.ZoomGrid.ColumnCaption("CodStrutturaSrc") = "Struttura Sorgente"
		currZoomRiclassifiche.ZoomGrid.ColumnCaption("CodStrutturaDest") = "Struttura Destinazione"
		currZoomRiclassifiche.Show()
	End Sub

	''' <summary>
	''' Passes the period, identifiers, currencies, rounding, decimals, lock flag and description of
	''' the current header to the detail form.
	''' </summary>
	Protected Overridable Sub OpenFormDettaglioBilancio(ByRef frmDettaglioBilancio As DettaglioBilancio)
		frmDettaglioBilancio.AppEnv = AppEnv
		frmDettaglioBilancio.PeriodoID = prvTesteBilancio.Item("Periodo")
		frmDettaglioBilancio.BilancioID = prvTesteBilancio.Item("Codice")
		frmDettaglioBilancio.StrutturaBilancioID = prvTesteBilancio.Item("CodStruttura")
		frmDettaglioBilancio.CodiceTraduzione = prvTesteBilancio.Item("CodTradDef")
		frmDettaglioBilancio.OrigineBilancio = prvTesteBilancio.Item("Origine")
		frmDettaglioBilancio.Ambito = prvTesteBilancio.Item("Ambito")
		frmDettaglioBilancio.CodPrimaDivisa = prvTesteBilancio.Item("CodPrimaDivisa")
		frmDettaglioBilancio.TipoArrotondamentoPD = prvTesteBilancio.Item("ArrotondaPD")
		frmDettaglioBilancio.CifreDecimaliCPD = prvTesteBilancio.Item("DecimaliContoPD")
		frmDettaglioBilancio.CifreDecimaliSCPD = prvTesteBilancio.Item("DecimaliSottoContoPD")
		frmDettaglioBilancio.CodSecondaDivisa = prvTesteBilancio.Item("CodSecondaDivisa")
		frmDettaglioBilancio.TipoArrotondamentoSD = prvTesteBilancio.Item("ArrotondaSD")
		frmDettaglioBilancio.CifreDecimaliCSD = prvTesteBilancio.Item("DecimaliContoSD")
		frmDettaglioBilancio.CifreDecimaliSCSD = prvTesteBilancio.Item("DecimaliSottoContoSD")
		frmDettaglioBilancio.DivisaPercRif = prvTesteBilancio.Item("DivisaPercRif")
		frmDettaglioBilancio.DecimaliPerc = prvTesteBilancio.Item("DecimaliPerc")
		frmDettaglioBilancio.BloccaBilancio = (prvTesteBilancio.Item("BloccaBilancio") & "" = "T")
		frmDettaglioBilancio.DescBilancio = prvTesteBilancio.Item("DescBilancio")
		frmDettaglioBilancio.MdiParent = Me.ParentForm
		frmDettaglioBilancio.Show()
	End Sub

	''' <summary>
	''' The adjustment group chosen by the caller is forwarded unchanged, together with the current
	''' header's identifiers and lock flag.
	''' </summary>
	Protected Overridable Sub OpenFormRettifiche(ByRef frmRettifiche As Rettifiche, ByVal GruppoRettifiche As DERettificheTeste.GruppiRettifiche)
		frmRettifiche.AppEnv = AppEnv
		frmRettifiche.BilancioID = prvTesteBilancio.Item("Codice")
		frmRettifiche.CodiceStruttura = prvTesteBilancio.Item("CodStruttura")
		frmRettifiche.CodiceTraduzione = prvTesteBilancio.Item("CodTradDef")
		frmRettifiche.GruppoRettifiche = GruppoRettifiche
		frmRettifiche.BloccaBilancio = (prvTesteBilancio.Item("BloccaBilancio") & "" = "T")
		frmRettifiche.MdiParent = Me.ParentForm
		frmRettifiche.Show()
	End Sub
#End Region
#Region " Metodi che eseguono azione "

	''' <summary>
	''' Runs the aggregation on the shared BilAggregato, so OpenFormParametriAggregatore must have
	''' created it first. Any error is shown in full in a message box.
	''' </summary>
	Protected Overridable Sub EseguiAggregazione(ByVal AzzeraImporti As Boolean)
		Try
			BilAggregato.AggregaBilanci(True, False, BilanciTeste.ColonneBilancio.Prima, BilanciTeste.ColonneBilancio.Seconda, False)
		Catch ex As Exception
			MsgBox(ex.ToString)
		End Try
	End Sub
#End Region
#Region " Metodi Gestione DataRow "
#End Region
#End Region

#End Region

    ''' <summary>
    ''' After a new header is stored, its balance rows are created from the code and structure saved
    ''' before the save, and the table is then reloaded.
    ''' </summary>
    Private Sub NuovoBilancio_AfterUpdate() Handles Me.AfterUpdate
        If DataEntryStatus = AppWindows.SinglePageForm.Operation.NEW_RECORD Then
            InsertRigheBilancio(wBilancioId, wCodStruttura)
            prvTesteBilancio.GetTable()
        End If
    End Sub
End Class

End Namespace
