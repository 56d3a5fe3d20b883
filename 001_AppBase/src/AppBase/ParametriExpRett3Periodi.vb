' Gathers up to six balance-sheet selections and a target file, then runs an Excel export through
' ExpDettRett3Periodi. The load handler marks every slot 0 to 5 as unselected and loads the
' Periodi table. Each ButtonEditN handler opens the SelezionaBilancio dialog. The SelectedRow
' handler fills the shared fields codice, descrizione and periodo, and the button handler then
' copies them into slot N of bilancioId and descrPeriodi. Export checks the slots: 0 to 2 for the
' SP section and 3 to 5 for the CE section. It then hands both arrays to the exporter.
Namespace AppBase
Public Class ParametriExpRett3Periodi
    Public CurrAppEnv As AppObject.AppEnv
    Public TestaBilancio As AppDBBaseClass.BilanciRettificatiTeste
    Private bilancioId(6) As Integer
    Private descrPeriodi(6) As String
    Private prvPeriodi As AppDBBaseClass.Periodi
    Private ElencoSezioni As String

    Private Sub ParametriExpDettConsExt_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' -1 marks a slot with no balance chosen, and btnEsporta_Click tests for exactly this
        ' value.
        bilancioId(0) = -1
        bilancioId(1) = -1
        bilancioId(2) = -1
        bilancioId(3) = -1
        bilancioId(4) = -1
        bilancioId(5) = -1

        ' The table is loaded once so SelBil_SelectedRow can resolve a period code to its year and
        ' month; CurrAppEnv must be assigned before the form loads.
        prvPeriodi = New AppDBBaseClass.Periodi(CurrAppEnv.EnvConnGlobal.Conn, "Periodi")
        prvPeriodi.GetTable()
    End Sub

    Private Sub OutFile_ButtonClick(ByVal sender As Object, ByVal e As DorleMex.XtraEditors.Controls.ButtonClickEventArgs) Handles OutFile.ButtonClick
        Dim Dialog As New SaveFileDialog
        Dim FullPath As String

        Dialog.Filter = "Microsoft Excel (*.xls)|*.xls"
        ' The month is padded to two digits; for company code A01, year 2023 and month 3 the
        ' folder becomes "\Documenti\A01\2023 03" under CurrAppEnv.Path.
        FullPath = "\Documenti\" & _
                    CurrAppEnv.EnvAziende.CodAzienda & "\" & _
                    CurrAppEnv.EnvPeriodi.Esercizio.ToString & " " & _
                    CurrAppEnv.EnvPeriodi.Mese.ToString.PadLeft(2, "0"c)

        Dialog.InitialDirectory = CurrAppEnv.Path & FullPath
        Dialog.RestoreDirectory = True

        If Dialog.ShowDialog() = DialogResult.OK Then
            OutFile.Text = Dialog.FileName
        End If

    End Sub

    Private Sub btnAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnnulla.Click
        Me.Close()
    End Sub

    Private Sub btnEsporta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEsporta.Click
        Dim BilId(3) As Integer
        Dim Rett3Periodi As ExpDettRett3Periodi
        ' Only an empty name is rejected; the path itself is not otherwise checked here.
        If OutFile.Text = "" Then
            MsgBox("Nome file non valido", MsgBoxStyle.Information)
            Exit Sub
        End If

        ' There is no Finally block, so every early exit and the Catch restore the default cursor
        ' themselves.
        Cursor = Cursors.WaitCursor
        Try
            ' SP alone needs slots 0 to 2, both sections need all six, and CE alone needs slots 3
            ' to 5. With neither section ticked no check runs and the export still proceeds.
            If EsportaSP.EditValue = True And EsportaCE.EditValue = False Then
                If (bilancioId(0) = -1 Or bilancioId(1) = -1 Or bilancioId(2) = -1) Then
                    Cursor = Cursors.Default
                    MsgBox("Numero bilanci selezionati non valido", MsgBoxStyle.Information)
                    Exit Sub
                End If
            End If
            If EsportaSP.EditValue = True And EsportaCE.EditValue = True Then
                If (bilancioId(0) = -1 Or bilancioId(1) = -1 Or bilancioId(2) = -1 Or _
                    bilancioId(3) = -1 Or bilancioId(4) = -1 Or bilancioId(5) = -1) Then
                    Cursor = Cursors.Default
                    MsgBox("Numero bilanci selezionati non valido", MsgBoxStyle.Information)
                    Exit Sub
                End If
            End If

            If EsportaSP.EditValue = False And EsportaCE.EditValue = True Then
                If (bilancioId(3) = -1 Or bilancioId(4) = -1 Or bilancioId(5) = -1) Then
                    Cursor = Cursors.Default
                    MsgBox("Numero bilanci selezionati non valido", MsgBoxStyle.Information)
                    Exit Sub
                End If
            End If

            ' Slots that were never clicked hold Nothing in descrPeriodi, while a cancelled or
            ' unmatched selection leaves an empty string.
            Rett3Periodi = New ExpDettRett3Periodi(CurrAppEnv, bilancioId, descrPeriodi)
            Rett3Periodi.SezioneCE = EsportaCE.EditValue
            Rett3Periodi.SezioneSP = EsportaSP.EditValue

            Rett3Periodi.Esporta(OutFile.Text)
            Cursor = Cursors.Default
            MsgBox("Esportata completata con successo", MsgBoxStyle.Information)
        Catch ex As Exception
            Cursor = Cursors.Default
            ' ex.ToString shows the exception type, message and stack trace in the message box.
            MsgBox("Errore durante l'esportazione" + vbCrLf + ex.ToString, MsgBoxStyle.Critical)
        End Try
    End Sub


    Private WithEvents SelBil As SelezionaBilancio
    ''' <summary>
    ''' ShowDialog blocks, so SelectedRow has already filled the shared fields before this returns.
    ''' TestaBilancio must be set first, because CInt fails on a null CodStruttura or Ambito.
    ''' </summary>
    Protected Sub OpenSelezionaBilancio(ByRef SelBil As SelezionaBilancio)
        SelBil.AppEnv = CurrAppEnv
        SelBil.CodiceStruttura = CInt(TestaBilancio.Item("CodStruttura"))
        SelBil.Ambito = CInt(TestaBilancio.Item("Ambito"))
        SelBil.FiltraAziendaCorrente = True
        SelBil.FiltraBilanci = True
        SelBil.FiltraPerAmbito = True
        SelBil.CloseAfterSelect = True
        SelBil.MdiParent = ParentForm
        SelBil.ShowDialog()
        SelBil.Dispose()
    End Sub


    ''' <summary>
    ''' These fields carry the chosen row from SelBil_SelectedRow back to whichever ButtonEdit
    ''' handler opened the dialog.
    ''' </summary>
    Private codice As Integer
    Private descrizione As String
    Private periodo As String
    Protected Sub SelBil_SelectedRow(ByRef Row As System.Data.DataRow, ByRef Conn As AppDb.AppDbConnection) Handles SelBil.SelectedRow
        codice = Row("Codice")
        descrizione = Row("DescBilancio")
        ' The period code is concatenated into a filter expression. If no row matches, periodo
        ' keeps the empty value set by the caller.
        Dim periodoRows() As DataRow = prvPeriodi.SelectRow("Codice=" & Row("Periodo"))
        If periodoRows.Length > 0 Then
            ' Mese is 1-based while the month-name list is indexed from 0, so month 3 reads entry
            ' 2.
            periodo = periodoRows(0)("Esercizio") & " - " & CurrAppEnv.EnvPeriodi.NomeMesi(CurrAppEnv.EnvLanguage)(periodoRows(0)("Mese") - 1).DEscription
        End If
    End Sub

    Private Sub ButtonEdit1_ButtonClick(ByVal sender As Object, ByVal e As DorleMex.XtraEditors.Controls.ButtonClickEventArgs) Handles ButtonEdit1.ButtonClick
        ' Resetting to -1 means cancelling the dialog clears any earlier choice and leaves the
        ' slot marked unselected for the export check.
        codice = -1
        descrizione = ""
        periodo = ""
        SelBil = New SelezionaBilancio
        OpenSelezionaBilancio(SelBil)
        ButtonEdit1.EditValue = descrizione
        ButtonEdit1.Text = descrizione
        bilancioId(0) = codice
        descrPeriodi(0) = periodo

    End Sub

    Private Sub ButtonEdit2_ButtonClick(ByVal sender As Object, ByVal e As DorleMex.XtraEditors.Controls.ButtonClickEventArgs) Handles ButtonEdit2.ButtonClick
        codice = -1
        descrizione = ""
        periodo = ""
        SelBil = New SelezionaBilancio
        OpenSelezionaBilancio(SelBil)
        ButtonEdit2.EditValue = descrizione
        ButtonEdit2.Text = descrizione
        bilancioId(1) = codice
        descrPeriodi(1) = periodo
    End Sub

    Private Sub ButtonEdit3_ButtonClick(ByVal sender As Object, ByVal e As DorleMex.XtraEditors.Controls.ButtonClickEventArgs) Handles ButtonEdit3.ButtonClick
        codice = -1
        descrizione = ""
        periodo = ""
        SelBil = New SelezionaBilancio
        OpenSelezionaBilancio(SelBil)
        ButtonEdit3.EditValue = descrizione
        ButtonEdit3.Text = descrizione
        bilancioId(2) = codice
        descrPeriodi(2) = periodo
    End Sub

    ''' <summary>
    ''' Slots 3 to 5, filled by ButtonEdit4 to ButtonEdit6, are the ones required when the CE
    ''' section is exported.
    ''' </summary>
    Private Sub ButtonEdit4_ButtonClick(ByVal sender As Object, ByVal e As DorleMex.XtraEditors.Controls.ButtonClickEventArgs) Handles ButtonEdit4.ButtonClick
        codice = -1
        descrizione = ""
        periodo = ""
        SelBil = New SelezionaBilancio
        OpenSelezionaBilancio(SelBil)
        ButtonEdit4.EditValue = descrizione
        ButtonEdit4.Text = descrizione
        bilancioId(3) = codice
        descrPeriodi(3) = periodo
    End Sub

    Private Sub ButtonEdit5_ButtonClick(ByVal sender As Object, ByVal e As DorleMex.XtraEditors.Controls.ButtonClickEventArgs) Handles ButtonEdit5.ButtonClick
        codice = -1
        descrizione = ""
        periodo = ""
        SelBil = New SelezionaBilancio
        OpenSelezionaBilancio(SelBil)
        ButtonEdit5.EditValue = descrizione
        ButtonEdit5.Text = descrizione
        bilancioId(4) = codice
        descrPeriodi(4) = periodo
    End Sub

    Private Sub ButtonEdit6_ButtonClick(ByVal sender As Object, ByVal e As DorleMex.XtraEditors.Controls.ButtonClickEventArgs) Handles ButtonEdit6.ButtonClick
        codice = -1
        descrizione = ""
        periodo = ""
        SelBil = New SelezionaBilancio
        OpenSelezionaBilancio(SelBil)
        ButtonEdit6.EditValue = descrizione
        ButtonEdit6.Text = descrizione
        bilancioId(5) = codice
        descrPeriodi(5) = periodo
    End Sub
End Class
End Namespace
