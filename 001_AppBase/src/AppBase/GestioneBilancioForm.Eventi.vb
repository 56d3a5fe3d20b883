' Event handlers for the bilancio management form, all working on the current record of
' prvTesteBilancio. They fill the description and parameter editors from a zoom lookup and copy a
' trascodifica from another bilancio chosen in a SelezionaBilancio window. They also keep at most
' one Predefinito = "T" row per group of rows sharing Ambito, PerConsolidare (with CodHolding),
' CodStruttura and Tipo. Deletion depends on the base form raising its events in order:
' BeforeDeleteQuery resets _BilancioId, BeforeDelete asks about related entities and saves the
' ids, and AfterDelete removes the related entities only if an id was saved.
Imports AppObject
Imports AppWindows
Imports AppDb
Imports AppDBBaseClass
Imports DorleMex.XtraEditors
Imports AppComponents
Imports AppBase.AppContext
Imports ImpExpData
Imports DorleMex.XtraEditors.Controls

Namespace AppBase
Partial Public Class GestioneBilancioForm
    Inherits SinglePageForm

#Region "Dichiarazioni Variabili"

#End Region
    ''' <summary>
    ''' Shows the wait cursor while prvTesteBilancio inserts the rows for the given bilancio and
    ''' structure, using both the global and the local connection.
    ''' </summary>
    Protected Overridable Sub InsertRigheBilancio(ByVal BilancioId As Integer, ByVal CodStruttura As Integer)
        Cursor.Current = Cursors.WaitCursor

        prvTesteBilancio.InsertRigheBilancio(AppEnv.EnvConnGlobal.Conn, AppEnv.EnvConnLocal.Conn, False, BilancioId, CodStruttura)
        Cursor.Current = Cursors.Default

    End Sub
#Region "Codice necessario"

#Region "Form Events"

    ''' <summary>
    ''' Runs when the zoom opened by ButtonEditDesc_ButtonClick returns a row. Each editor gets the
    ''' column of the same meaning, so the form shows the chosen parameter set. Because currZoom is
    ''' bound with Handles, the handler follows each new ZoomForm assigned to the field.
    ''' </summary>
    Protected Overridable Sub currZoom_SelectedRow(ByVal RowSelected As System.Data.DataRow) Handles currZoom.SelectedRow
        Me.ButtonEditDesc.EditValue = RowSelected("Descrizione")
        Me.LookUpStrBilancio.EditValue = RowSelected("StrutturaBilancio")
        Me.LookUpPrimaDivisa.EditValue = RowSelected("PrimaDivisa")
        Me.LookUpArrotondaPD.EditValue = RowSelected("ArrotondaPD")
        Me.SpinDecContoPD.EditValue = RowSelected("DecimaliContoPD")
        Me.SpinDecSottocontoPD.EditValue = RowSelected("DecimaliSottocontoPD")
        Me.LookUpSecondaDivisa.EditValue = RowSelected("SecondaDivisa")
        Me.LookUpArrotondaSD.EditValue = RowSelected("ArrotondaSD")
        Me.SpinDecContoSD.EditValue = RowSelected("DecimaliContoSD")
        Me.SpinDecSottocontoSD.EditValue = RowSelected("DecimaliSottocontoSD")
        Me.chkIntercompany.EditValue = RowSelected("Intercompany")
        Me.chkSommaIntercompany.EditValue = RowSelected("SommaIntercompany")
    End Sub

    ''' <summary>
    ''' A new ZoomForm is built on every click. The WHERE clause limits the rows to parameter codes
    ''' linked to the current company. For example, with AziendaCorrente 5 the filter ends in "WHERE
    ''' AziendaID = 5)". Only the Descrizione column is visible.
    ''' </summary>
    Private Sub ButtonEditDesc_ButtonClick(ByVal sender As Object, ByVal e As DorleMex.XtraEditors.Controls.ButtonClickEventArgs) Handles ButtonEditDesc.ButtonClick
        currZoom = New ZoomForm
        currZoom.Connection = Me.AppEnv.EnvConnGlobal.Conn
        currZoom.ZoomName = "ParametriBilancio"
        currZoom.WhereString = "Codice IN (SELECT ParametroID FROM Aziende_ParametriBilancio WHERE AziendaID = " & AppEnv.EnvAziende.AziendaCorrente.ToString & ")"
        currZoom.ViewDef = "ParametriBilancio"
        currZoom.VisibleColumnList = "Descrizione"

        currZoom.Show()
    End Sub

    ''' <summary>
    ''' Only flips the checked mark. Nothing else reads it here.
    ''' </summary>
    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        MenuItem2.Checked = Not MenuItem2.Checked
    End Sub

    ''' <summary>
    ''' BloccaBilancio is joined with "" so that a DBNull value compares as an empty string and
    ''' counts as not blocked. Delete mode starts only when a record exists.
    ''' </summary>
    Private Sub MIElimina_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIElimina.Click

        If prvTesteBilancio("BloccaBilancio") & "" = "T" Then
            MsgBox(Me.Msg10, MsgBoxStyle.Information)
        Else
            If prvTesteBilancio.RecordCount > 0 Then
                Me.SetDataEntryStatus(Operation.DELETE_RECORD)
            End If
        End If
    End Sub

    ''' <summary>
    ''' An open selector window is reused and brought forward; a new one is created only when none
    ''' exists or the old one was disposed. It goes through a local variable and is written back to
    ''' SelBilTrascodifica, so its SelectedRow stays handled below.
    ''' </summary>
    Protected Overridable Sub MICopiaTrascodifica_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MICopiaTrascodifica.Click
        Dim SelBil As SelezionaBilancio
        If prvTesteBilancio("BloccaBilancio") & "" = "T" Then
            MsgBox(Me.Msg10, MsgBoxStyle.Information)
        Else
            If SelBilTrascodifica Is Nothing OrElse SelBilTrascodifica.IsDisposed Then
                SelBilTrascodifica = New SelezionaBilancio
            Else
                SelBilTrascodifica.Activate()
            End If
            SelBil = SelBilTrascodifica
            OpenTrascSelezionaBilancio(SelBil)
            SelBilTrascodifica = SelBil

        End If
    End Sub

    ''' <summary>
    ''' Sets up the selector with the current bilancio's code and structure. EscludiBilancioCorrente
    ''' keeps the current bilancio out of the choices, and the window opens as an MDI child of this
    ''' form's parent form.
    ''' </summary>
    Protected Sub OpenTrascSelezionaBilancio(ByRef SelBilTrascodifica As SelezionaBilancio)
        SelBilTrascodifica.AppEnv = Me.AppEnv
        SelBilTrascodifica.CodiceBilancio = prvTesteBilancio("Codice")
        SelBilTrascodifica.CodiceStruttura = prvTesteBilancio("CodStruttura")
        SelBilTrascodifica.EscludiBilancioCorrente = True
        SelBilTrascodifica.FiltraBilanci = False

        SelBilTrascodifica.MdiParent = Me.ParentForm
        SelBilTrascodifica.Show()

    End Sub

    ''' <summary>
    ''' EnvLocalTmp and prvTrascodifica are created once, on the first selection, and then reused.
    ''' prvTrascodifica is built with the Codice current at that moment, but each Copia call passes
    ''' the current Codice again as the target.
    ''' </summary>
    Protected Sub SelBilTrascodifica_SelectedRow(ByRef Row As System.Data.DataRow, ByRef Conn As AppDb.AppDbConnection) Handles SelBilTrascodifica.SelectedRow
        If EnvLocalTmp Is Nothing Then
            EnvLocalTmp = New AppObject.EnvConn(AppEnv.CodiceApplicazione)
        End If
        If prvTrascodifica Is Nothing Then
            prvTrascodifica = New TrascodificaValorizzata(Me.AppEnv.EnvConnLocal.Conn, "CopiaTrascodifica", CInt(Me.prvTesteBilancio("Codice")))
        End If


        ' For a bilancio of the current company, the copy uses prvTrascodifica's own connection.
        ' For any other company, a connection is first opened by a name built from the company
        ' code padded to three digits: CodAzienda 7 gives "Merger007".
        If Row("CodAzienda") = AppEnv.EnvAziende.AziendaCorrente Then
            prvTrascodifica.Copia(CInt(Row("Codice")), CInt(Me.prvTesteBilancio("Codice")))
        Else
            EnvLocalTmp.EnvConnOpen("Merger" & Row("CodAzienda").ToString.PadLeft(3, "0"c))
            prvTrascodifica.Copia(CInt(Row("Codice")), CInt(Me.prvTesteBilancio("Codice")), EnvLocalTmp.Conn)
        End If

    End Sub

    ''' <summary>
    ''' In modify mode the bilancio type cannot be changed, and the first button of the description
    ''' editor is disabled so the parameter zoom cannot be reopened.
    ''' </summary>
    Private Sub MIModifica_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIModifica.Click
        If prvTesteBilancio.RecordCount > 0 Then
            Me.SetDataEntryStatus(Operation.MODIFY_RECORD)
            Me.LookUpTipoBilancio.Enabled = False
            If Not Me.ButtonEditDesc.Properties.Buttons.Item(0) Is Nothing Then Me.ButtonEditDesc.Properties.Buttons.Item(0).Enabled = False
        End If

    End Sub

#End Region

#Region " Eventi di struttura "

#Region " Eventi degli oggetti contenuti nel form "

    ''' <summary>
    ''' Only error code 1 shows a message; other validation error codes are ignored here.
    ''' </summary>
    Private Sub GestioneBilancio_RowValidatingError(ByVal e As AppDb.AppDbValidatingErrorEventArgs) Handles MyBase.RowValidatingError
        Select Case e.ErrorCode
            Case 1
                MsgBox(Msg11, MsgBoxStyle.Information)
        End Select

    End Sub

    ''' <summary>
    ''' Applies only outside read mode, when the current row has just become Predefinito = "T". The
    ''' Predefinito field serves as a guard: it is set False before other rows are changed and set
    ''' True again afterwards, so a PredefinitoChanged event raised during that work skips this
    ''' block.
    ''' </summary>
    Private Sub prvTesteBilancio_PredefinitoChanged() Handles prvTesteBilancio.PredefinitoChanged
        Dim i As Integer
        Dim rw() As DataRow
        If Me.OperationSelected <> Operation.READ_RECORD Then
            If Predefinito AndAlso Me.prvTesteBilancio("Predefinito") = "T" Then
                Predefinito = False
                ' The group is chosen by CurrAmbito and PerConsolidare. With CurrAmbito 0, rows
                ' whose Ambito is NULL count as Ambito 0. A null PerConsolidare counts as "F", and
                ' consolidation rows must also share CodHolding. The values are joined into the
                ' filter unquoted, so the filter reads them as numbers. For example, Codice 12,
                ' CodStruttura 3 and Tipo 1 give "... Codice <> 12 AND CodStruttura = 3 AND Tipo =
                ' 1".
                If Me.CurrAmbito = 0 Then
                    If prvTesteBilancio("PerConsolidare") Is System.DBNull.Value OrElse Me.prvTesteBilancio("PerConsolidare") = "F" Then
                        rw = prvTesteBilancio.GetDataTable.Select("(Ambito = 0 OR Ambito IS NULL) AND (PerConsolidare = 'F' OR PerConsolidare IS NULL) AND Predefinito = 'T' AND Codice <> " & prvTesteBilancio("Codice") & " AND CodStruttura = " & prvTesteBilancio("CodStruttura") & " AND Tipo = " & prvTesteBilancio("Tipo"))
                    Else
                        rw = prvTesteBilancio.GetDataTable.Select("Ambito = 0 AND PerConsolidare = 'T' AND CodHolding = " & prvTesteBilancio("CodHolding") & " AND " & _
                                                          "Predefinito = 'T' AND Codice <> " & prvTesteBilancio("Codice") & " AND CodStruttura = " & prvTesteBilancio("CodStruttura") & " AND Tipo = " & prvTesteBilancio("Tipo"))
                    End If
                Else
                    If prvTesteBilancio("PerConsolidare") Is System.DBNull.Value OrElse Me.prvTesteBilancio("PerConsolidare") = "F" Then
                        rw = prvTesteBilancio.GetDataTable.Select("Ambito = 1 AND (PerConsolidare = 'F' OR PerConsolidare IS NULL) AND Predefinito = 'T' AND Codice <> " & prvTesteBilancio("Codice") & " AND CodStruttura = " & prvTesteBilancio("CodStruttura") & " AND Tipo = " & prvTesteBilancio("Tipo"))
                    Else
                        rw = prvTesteBilancio.GetDataTable.Select("Ambito = 1 AND PerConsolidare = 'T' AND CodHolding = " & prvTesteBilancio("CodHolding") & " AND " & _
                                                          "Predefinito = 'T' AND Codice <> " & prvTesteBilancio("Codice") & " AND CodStruttura = " & prvTesteBilancio("CodStruttura") & " AND Tipo = " & prvTesteBilancio("Tipo"))
                    End If
                End If
                ' An empty result has an upper bound of -1, so the loop is skipped.
                For i = 0 To rw.GetUpperBound(0)

                    rw(i)("Predefinito") = "F"
                Next
                Predefinito = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses the same grouping as the handler above, again leaving out the current Codice. If no
    ''' other row in the group is the default, the current row is forced to "T", so a group is never
    ''' saved without a default. If the current row is already "T", every other default in the group
    ''' is set to "F".
    ''' </summary>
    Private Sub GestioneBilancio_BeforeUpdate(ByRef Cancel As Boolean) Handles MyBase.BeforeUpdate
        Dim rw() As DataRow

        If Me.DataEntryStatus = Operation.READ_RECORD Then
            If Me.CurrAmbito = 0 Then
                If prvTesteBilancio("PerConsolidare") Is System.DBNull.Value OrElse Me.prvTesteBilancio("PerConsolidare") = "F" Then
                    rw = prvTesteBilancio.GetDataTable.Select("(Ambito = 0 OR Ambito IS NULL) AND (PerConsolidare = 'F' OR PerConsolidare IS NULL) AND Predefinito = 'T' AND Codice <> " & prvTesteBilancio("Codice") & " AND CodStruttura = " & prvTesteBilancio("CodStruttura") & " AND Tipo = " & prvTesteBilancio("Tipo"))
                Else
                    rw = prvTesteBilancio.GetDataTable.Select("Ambito = 0 AND PerConsolidare = 'T' AND CodHolding = " & prvTesteBilancio("CodHolding") & " AND " & _
                                                      "Predefinito = 'T' AND Codice <> " & prvTesteBilancio("Codice") & " AND CodStruttura = " & prvTesteBilancio("CodStruttura") & " AND Tipo = " & prvTesteBilancio("Tipo"))
                End If
            Else
                If prvTesteBilancio("PerConsolidare") Is System.DBNull.Value OrElse Me.prvTesteBilancio("PerConsolidare") = "F" Then
                    rw = prvTesteBilancio.GetDataTable.Select("Ambito = 1 AND (PerConsolidare = 'F' OR PerConsolidare IS NULL) AND Predefinito = 'T' AND Codice <> " & prvTesteBilancio("Codice") & " AND CodStruttura = " & prvTesteBilancio("CodStruttura") & " AND Tipo = " & prvTesteBilancio("Tipo"))
                Else
                    rw = prvTesteBilancio.GetDataTable.Select("Ambito = 1 AND PerConsolidare = 'T' AND CodHolding = " & prvTesteBilancio("CodHolding") & " AND " & _
                                                 "Predefinito = 'T' AND Codice <> " & prvTesteBilancio("Codice") & " AND CodStruttura = " & prvTesteBilancio("CodStruttura") & " AND Tipo = " & prvTesteBilancio("Tipo"))
                End If
            End If
            If rw.Length = 0 Then
                If prvTesteBilancio("Predefinito") <> "T" Then prvTesteBilancio("Predefinito") = "T"
            Else
                If prvTesteBilancio("Predefinito") = "T" Then
                    Dim j As Integer
                    For j = 0 To rw.GetUpperBound(0)
                        rw(j)("Predefinito") = "F"
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' _BilancioId is reset to -1 first, so AfterDelete does no cleanup unless BeforeDelete later
    ''' stores a real code.
    ''' </summary>
    Private Sub GestioneBilancio_BeforeDeleteQuery(ByRef Cancel As Boolean) Handles MyBase.BeforeDeleteQuery
        Dim rw As DataRow()
        _BilancioId = -1

        ' Unlike the update check, this filter keeps the current row and ignores Predefinito, so
        ' it counts the whole group. For example, if the group holds rows 12 (the default) and 15,
        ' the length is 2 and deleting 12 is refused. Deleting the last row of a group is allowed
        ' even when it is the default.
        If Me.CurrAmbito = 0 Then
            If prvTesteBilancio("PerConsolidare") Is System.DBNull.Value OrElse Me.prvTesteBilancio("PerConsolidare") = "F" Then
                rw = prvTesteBilancio.GetDataTable.Select("(Ambito = 0 OR Ambito IS NULL) AND (PerConsolidare = 'F' OR PerConsolidare IS NULL) AND CodStruttura = " & prvTesteBilancio("CodStruttura") & " AND Tipo = " & prvTesteBilancio("Tipo"))
            Else
                rw = prvTesteBilancio.GetDataTable.Select("Ambito = 0 AND PerConsolidare = 'T' AND CodHolding = " & prvTesteBilancio("CodHolding") & " AND " & _
                                                     "CodStruttura = " & prvTesteBilancio("CodStruttura") & " AND Tipo = " & prvTesteBilancio("Tipo"))
            End If
        Else
            If prvTesteBilancio("PerConsolidare") Is System.DBNull.Value OrElse Me.prvTesteBilancio("PerConsolidare") = "F" Then
                rw = prvTesteBilancio.GetDataTable.Select("Ambito = 1 AND (PerConsolidare = 'F' OR PerConsolidare IS NULL) AND CodStruttura = " & prvTesteBilancio("CodStruttura") & " AND Tipo = " & prvTesteBilancio("Tipo"))
            Else
                rw = prvTesteBilancio.GetDataTable.Select("Ambito = 1 AND PerConsolidare = 'T' AND CodHolding = " & prvTesteBilancio("CodHolding") & " AND " & _
                                                    "CodStruttura = " & prvTesteBilancio("CodStruttura") & " AND Tipo = " & prvTesteBilancio("Tipo"))
            End If
        End If
        If rw.Length > 1 Then
            If Me.prvTesteBilancio("Predefinito") = "T" Then
                Cancel = True
                MsgBox(Msg04)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Acts only when the user confirmed the delete and BeforeDeleteQuery did not cancel it.
    ''' </summary>
    Private Sub GestioneBilancioForm_BeforeDelete(ByRef Cancel As Boolean, ByVal DeleteQueryAnnswer As Boolean) Handles MyBase.BeforeDelete
        Dim resp As Integer
        If DeleteQueryAnnswer And Not Cancel Then
            If Me.EsisteEntitaColl(CType(prvTesteBilancio("Periodo"), Integer), CType(prvTesteBilancio("Codice"), Integer)) Then
                ' With CurrAmbito 0, the user can choose to delete the related entities as well.
                ' In any other Ambito, Msg01 is shown and the answer is treated as No, so the
                ' delete is always cancelled when related entities exist.
                If Me.CurrAmbito = 0 Then
                    resp = MsgBox("Attenzione, ci sono attività correlate, (bilancio rettificato, note integrative, dati di bilancio e/o trascodifica)." & _
                    vbLf + vbCr + "Cancellando il bilancio selezionato si cancelleranno anche tali attività, continuare?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Attenzione")
                Else
                    MsgBox(Me.Msg01, MsgBoxStyle.Exclamation)
                    resp = MsgBoxResult.No
                End If

                If resp = MsgBoxResult.No Then
                    Cancel = True
                    Exit Sub
                End If
            End If
            ' Periodo and Codice are saved before the record goes away, because AfterDelete needs
            ' them. The bilancio rows are deleted here, before the record itself.
            _BilancioId = CType(Me.prvTesteBilancio("Codice"), Integer)
            _PeriodoId = CType(Me.prvTesteBilancio("Periodo"), Integer)
            Me.prvTesteBilancio.DeleteRigheBilancio()
        End If
    End Sub

    ''' <summary>
    ''' Removes the related entities using the ids saved in BeforeDelete. The check on _BilancioId
    ''' &gt; 0 skips this when BeforeDelete exited early or never ran.
    ''' </summary>
    Private Sub GestioneBilancioForm_AfterDelete(ByVal Cancel As Boolean) Handles MyBase.AfterDelete
        If Not Cancel And _BilancioId > 0 Then
            Me.DeleteEntitaColl(_PeriodoId, _BilancioId)
        End If
    End Sub

#End Region

#End Region

#End Region

End Class
End Namespace
