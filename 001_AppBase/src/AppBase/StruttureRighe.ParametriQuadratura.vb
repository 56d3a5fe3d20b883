' Adds balancing-parameter (Parametro) handling to the StruttureRighe form for accounts and
' sub-accounts. Two dropdown handlers stop a parameter value from being given to more than one
' account or sub-account, cancelling the close-up when it is already in use. Two menu handlers
' load parameter or formula data for the current structure into a modal report viewer. A delete
' hook warns before removing a row that still has parameters, and a copy handler replaces the
' current structure's parameters with those of a structure picked from a list.
Imports AppObject
Imports AppComponents
Imports DorleMex.XtraEditors.Repository
Imports DorleMex.XtraEditors
Imports System.ComponentModel
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DorleMex.XtraEditors.Controls
Imports AppDBBaseClass

Namespace AppBase
Partial Public Class StruttureRighe
    Inherits AppWindows.MultiplePageForm

    ''' <summary>
    ''' Runs as the account-level parameter list closes, and setting e.Cancel keeps the list open
    ''' until another value is picked. A value of zero means no parameter and skips the checks. The
    ''' account check excludes the account being edited, so re-selecting its own parameter passes.
    ''' The sub-account check has no exclusion, so any sub-account already holding the parameter
    ''' blocks it.
    ''' </summary>
    Private Sub Quadratura_QueryCloseUp(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Quadratura.QueryCloseUp
        If (Not IsDBNull(Quadratura)) AndAlso (Quadratura.EditValue <> 0) Then
            Dim MyRows As DataRow()
            Dim MyWhere As String
            ' With parameter 5 and account '100' the filter reads Parametro=5 AND Conto<>'100'.
            ' Both values are joined in as text.
            MyWhere = "Parametro=" & Quadratura.EditValue & " AND Conto<>'" & Conto.EditValue & "'"
            MyRows = StruttConti.SelectRow(MyWhere)
            If MyRows.Length > 0 Then
                ' ErrorMsg_5 is filled with the parameter's display text and the account code of
                ' the first matching row only.
                MsgBox(AppEnv.ReplaceSTR(ResourceMgr.GetObject("ErrorMsg_5"), New String() {Me.Quadratura.Text, MyRows(0).Item("Conto")}), MsgBoxStyle.Information)
                e.Cancel = True
                Exit Sub
            Else
                MyWhere = "Parametro=" & Quadratura.EditValue
                MyRows = StruttSottoConti.SelectRow(MyWhere)
                If MyRows.Length > 0 Then
                    MsgBox(AppEnv.ReplaceSTR(ResourceMgr.GetObject("ErrorMsg_5"), New String() {Me.Quadratura.Text, MyRows(0).Item("Conto") & " " & MyRows(0).Item("SottoConto")}), MsgBoxStyle.Information)
                    e.Cancel = True
                    Exit Sub
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs as the sub-account parameter list closes. Zero again means no parameter, and a conflict
    ''' sets e.Cancel and names the first clashing row.
    ''' </summary>
    Private Sub SQuadratura_QueryCloseUp(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SQuadratura.QueryCloseUp
        If (Not IsDBNull(SQuadratura)) AndAlso (SQuadratura.EditValue <> 0) Then
            Dim MyRows As DataRow()
            Dim MyWhere As String
            MyWhere = "Parametro=" & SQuadratura.EditValue
            MyRows = StruttConti.SelectRow(MyWhere)
            If MyRows.Length > 0 Then
                MsgBox(AppEnv.ReplaceSTR(ResourceMgr.GetObject("ErrorMsg_5"), New String() {Me.SQuadratura.Text, MyRows(0).Item("Conto")}), MsgBoxStyle.Information)
                e.Cancel = True
                Exit Sub
            Else
                ' Counts every sub-account row but the edited one, and any account row holding
                ' the parameter blocks the choice.
                MyWhere = "Parametro=" & SQuadratura.EditValue & " AND (Conto<>'" & SConto.EditValue & "' OR Sottoconto<>'" & SSottoConto.EditValue & "')"
                MyRows = StruttSottoConti.SelectRow(MyWhere)
                If MyRows.Length > 0 Then
                    ' Account and sub-account codes are joined with a space so the message
                    ' identifies the clashing sub-account.
                    MsgBox(AppEnv.ReplaceSTR(ResourceMgr.GetObject("ErrorMsg_5"), New String() {Me.SQuadratura.Text, MyRows(0).Item("Conto") & " " & MyRows(0).Item("SottoConto")}), MsgBoxStyle.Information)
                    e.Cancel = True
                    Exit Sub
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Prints the current structure's parameter list. The form caption goes to the report as its
    ''' RagioneSociale parameter. The data is loaded through the rptParametriVociConto query for
    ''' CodiceStruttura and CodTraduzione under a wait cursor. The loaded table then goes to a modal
    ''' viewer that reads the .rpt file from the Report folder under the startup path.
    ''' </summary>
    Private Sub MenuItem2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        Dim rptParameters As New ArrayList
        rptParameters.Add(New ValueDescriptionItem(Me.Text, "RagioneSociale"))
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim myData As New ParametriVociConto(AppEnv.EnvConnGlobal.Conn, "rptParametriVociConto", CodiceStruttura, CodTraduzione)
        myData.GetTable()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Dim ReportViewer As New frmReportView
        ReportViewer.rptPath = Application.StartupPath & "\Report"
        ReportViewer.rptName = "rptParametriVociConto.rpt"
        ReportViewer.rptTable = myData.GetIntTable
        ReportViewer.rptParameters = rptParameters
        ReportViewer.ShowDialog()
    End Sub

    ''' <summary>
    ''' Same flow as the parameter report, but it loads formula data through rptFormuleVociConto and
    ''' opens the matching report file.
    ''' </summary>
    Private Sub MenuItem5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        Dim rptParameters As New ArrayList
        rptParameters.Add(New ValueDescriptionItem(Me.Text, "RagioneSociale"))
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim myData As New FormuleVociConto(AppEnv.EnvConnGlobal.Conn, "rptFormuleVociConto", CodiceStruttura, CodTraduzione)
        myData.GetTable()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Dim ReportViewer As New frmReportView
        ReportViewer.rptPath = Application.StartupPath & "\Report"
        ReportViewer.rptName = "rptFormuleVociConto.rpt"
        ReportViewer.rptTable = myData.GetIntTable
        ReportViewer.rptParameters = rptParameters
        ReportViewer.ShowDialog()
    End Sub

    ''' <summary>
    ''' Asks only when the user has already confirmed the delete and no earlier handler has
    ''' cancelled it. Cancel is ByRef, so answering No stops the deletion for the caller, while Yes
    ''' leaves it unchanged.
    ''' </summary>
    Private Sub StruttureRighe_BeforeDelete(ByRef Cancel As Boolean, ByVal DeleteQueryAnnswer As Boolean) Handles Me.BeforeDelete
        If DeleteQueryAnnswer And Not Cancel Then
            If chkParametri() Then
                Dim Messaggio As Integer
                Messaggio = MsgBox("Attenzione, sono presenti parametri di quadratura, continuare?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "Attenzione")
                If Messaggio = MsgBoxResult.No Then
                    Cancel = True
                Else
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads every parameter row of the current structure through chkParametriVociConto and filters
    ''' them in memory by account and sub-account pair. The focused grid level picks the source row:
    ''' level 0 reads from StruttConti, deeper levels from StruttSottoConti. Returns True when at
    ''' least one row matches.
    ''' </summary>
    Private Function chkParametri() As Boolean
        Dim TmpTable As New ParametriVociConto(AppEnv.EnvConnGlobal.Conn, "chkParametriVociConto", CodiceStruttura, CodTraduzione)
        Dim sqlstr As String
        Dim MyRows() As DataRow
        TmpTable.GetTable()
        If Me.ListGrid.FocusedView.DetailLevel = 0 Then
            sqlstr = "Conto = '" & (StruttConti("Conto") + "' AND Sottoconto = '" + StruttConti("Sottoconto") + "'")
            MyRows = TmpTable.SelectRow(sqlstr)
        Else
            sqlstr = "Conto = '" & (StruttSottoConti("Conto") + "' AND Sottoconto = '" + StruttSottoConti("Sottoconto") + "'")
            MyRows = TmpTable.SelectRow(sqlstr)
        End If
        If MyRows.Length > 0 Then Return True
        Return False
    End Function


    ''' <summary>
    ''' Copies balancing parameters from another structure into the current one. The picker lists
    ''' StruttureTeste showing only code and description, with both columns locked. Its check column
    ''' is made editable with plain True/False values and no grayed state.
    ''' </summary>
    Private Sub MICopiaParametri_Click(sender As Object, e As EventArgs) Handles MICopiaParametri.Click
        Dim DR As DorleMex.XtraEditors.XtraForm
        Dim TmpTable As New DEStruttureTeste(AppEnv.EnvConnGlobal.Conn, "StruttureTeste")
        TmpTable.GetTable()
        DR = New SelezionaStruttureXBRL
        CType(DR, SelezionaStruttureXBRL).SetTitolo = "Elenco strutture di bilancio"
        CType(DR, SelezionaStruttureXBRL).ViewDef(TmpTable)
        CType(DR, SelezionaStruttureXBRL).VisibleColumnList = "CodStruttura,DescStruttura"

        CType(DR, SelezionaStruttureXBRL).ZoomGrid.RepositoryItemCheckEdit1.Properties.ReadOnly = False
        CType(DR, SelezionaStruttureXBRL).ZoomGrid.RepositoryItemCheckEdit1.Properties.ValueChecked = True
        CType(DR, SelezionaStruttureXBRL).ZoomGrid.RepositoryItemCheckEdit1.Properties.ValueUnchecked = False
        CType(DR, SelezionaStruttureXBRL).ZoomGrid.RepositoryItemCheckEdit1.Properties.AllowGrayed = False
        CType(DR, SelezionaStruttureXBRL).ZoomGrid.RepositoryItemCheckEdit1.Properties.CheckStyle = CheckStyles.Standard
        CType(DR, SelezionaStruttureXBRL).ZoomGrid.RepositoryItemCheckEdit1.Properties.NullStyle = StyleIndeterminate.Inactive

        CType(DR, SelezionaStruttureXBRL).ZoomGrid.GridView2.BehaviorOptions = CType(DR, SelezionaStruttureXBRL).ZoomGrid.GridView2.BehaviorOptions Or CType(16, BehaviorOptionsFlags)

        CType(DR, SelezionaStruttureXBRL).ZoomGrid.GridView2.Columns.Item("CodStruttura").ColumnEdit = CType(DR, SelezionaStruttureXBRL).ZoomGrid.TextEditLocked
        CType(DR, SelezionaStruttureXBRL).ZoomGrid.GridView2.Columns.Item("DescStruttura").ColumnEdit = CType(DR, SelezionaStruttureXBRL).ZoomGrid.TextEditLocked
        CType(DR, SelezionaStruttureXBRL).ZoomGrid.GridView2.Columns.Item("DescStruttura").Caption = "Descrizione"
        CType(DR, SelezionaStruttureXBRL).ZoomGrid.GridView2.BestFitColumns()

        ' Cancelling the picker, or confirming with no selected row, changes nothing.
        If DR.ShowDialog = DialogResult.OK Then
            Dim Riga As DataRow
            Dim Rif As Integer
            Dim Imp As Integer
            Riga = CType(DR, SelezionaStruttureXBRL).GetSelect
            If Not Riga Is Nothing Then
                ' Source rows are loaded with the chosen structure's Codice and CodTradDef, not
                ' the current form's structure and translation codes.
                Dim SottoCont As New ParametriVociConto(AppEnv.EnvConnGlobal.Conn, "ParametriVociConto", Riga("Codice"), Riga("CodTradDef"))
                SottoCont.GetTable()
                Imp = SottoCont.GetIntTable.Rows.Count
                If Imp > 0 Then
                    If MsgBox("I parametri esistenti verranno cancellati." & vbLf & "Copiare i parametri di bilancio?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Avviso") = MsgBoxResult.Yes Then
                        ' Existing parameters are deleted only after the user agrees, and only
                        ' when the source has rows. The delete runs before any save, so afterwards
                        ' the current structure holds only the rows saved below.
                        ParametriVociConto.CancellaParametri(AppEnv.EnvConnGlobal.Conn, CodiceStruttura)
                        Do While Not SottoCont.NoMoreRows
                            ' Rif counts only saves that return True. With 10 source rows and 9
                            ' successful saves, the summary reads "Parametri copiati 9 di 10."
                            If ParametriVociConto.SalvaParametro(AppEnv.EnvConnGlobal.Conn, CodiceStruttura, CType(SottoCont.Item("Conto"), String), CType(SottoCont.Item("Sottoconto"), String), CType(SottoCont.Item("CodiceDb"), Integer)) Then Rif += 1
                            SottoCont.GetNextRow()
                        Loop
                        MsgBox("Parametri copiati " & Rif & " di " & Imp & ".", MsgBoxStyle.Information, "Avviso")
                    End If
                Else
                    MsgBox("Nessun parametro da copiare.", MsgBoxStyle.Question, "Avviso")
                End If
            End If
        Else
            Exit Sub
        End If
    End Sub

End Class
End Namespace
