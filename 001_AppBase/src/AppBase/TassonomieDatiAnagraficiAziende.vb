' A list window that shows one taxonomy's company master-data values, grouped by company. The
' taxonomy is identified by the public Codice field. Load builds the data source, the two lookups
' that turn IDs into a company name and a description, and the Aggiorna and Copia toolbar buttons.
' Aggiorna runs the data object's update for Codice and then reloads the table. Copia opens a
' picker of other 'info' taxonomies, and the selection handler overwrites every current Valore
' with the matching value from the chosen taxonomy, then saves.
Imports AppDBBaseClass

Namespace AppBase
Public Class TassonomieDatiAnagraficiAziende
    Inherits AppWindows.MultiplePageForm

    'Dichiarazioni 
    Public AppEnv As AppObject.AppEnv
    ''' <summary>
    ''' Load reads both AppEnv and this key, so the caller must set them before the form is shown.
    ''' </summary>
    Public Codice As Integer

    ''' <summary>
    ''' Rows for Codice. The Load, Aggiorna and copy handlers all share this object, and it is also
    ''' the form's DataSource.
    ''' </summary>
    Dim XBRLDatiAnagrafici As AppDBBaseClass.XBRLTassonomieDatiAnagrafici
    Dim prvAziende As AppDBBaseClass.Aziende
    Dim prvTassonomieTrad As XBRLTassonomieRigheTrad
    Dim LookUpAziende As DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit
    Dim LookUpTassonomieTrad As DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit
    Dim btnSeparator1 As ToolBarButton
    Dim btnAggiorna As ToolBarButton
    ''' <summary>
    ''' WithEvents lets the selection handler below attach to whichever picker instance the Copia
    ''' button created last.
    ''' </summary>
    Dim WithEvents currZoom As SelezionaAnagraficaXBRL
    Dim btnCopia As ToolBarButton


    Private Sub TassonomieDatiAnagraficiAziende_AfterExecDataEntryCommand() Handles Me.AfterExecDataEntryCommand
        ' A status of -1 locks the grid again after a command.
        If DataEntryStatus = -1 Then
            LockGrid()
        End If
        ' After an undo, Aggiorna is enabled again.
        If DataEntryStatus = Operation.UNDO_RECORD Then
            btnAggiorna.Enabled = True
        End If

    End Sub

    Private Sub TassonomieDatiAnagraficiAziende_BeforeExecDataEntryCommand() Handles MyBase.BeforeExecDataEntryCommand

        ' In edit mode (the screen offers no insert) only the values become editable; the description lookup stays read-only.
        If DataEntryStatus = Operation.MODIFY_RECORD Then
            UnlockGrid()
            LookUpTassonomieTrad.Properties.ReadOnly = True
        End If

    End Sub

    Private Sub TassonomieDatiAnagraficiAziende_CustomButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles Me.CustomButtonClick
        If e.Button.Equals(btnAggiorna) Then

            XBRLDatiAnagrafici.UpdateTassonomieDatiAnagrafici(Codice)
            ' The table is read again after the update call, so the grid does not keep the rows it
            ' loaded before the update.
            XBRLDatiAnagrafici.GetTable()
            RefreshWindowState()

        ElseIf e.Button.Equals(btnCopia) Then

            currZoom = New SelezionaAnagraficaXBRL()
            currZoom.ZoomName = "AnagraficaXBRL"
            currZoom.Connection = Me.AppEnv.EnvConnGlobal.Conn
            ' The WHERE text is built by concatenation. It keeps only 'info' taxonomy headers and
            ' leaves out the one being edited, so a taxonomy cannot be copied onto itself.
            currZoom.WhereString = "XBRLTassonomieTeste.Tipo = 'info' AND Codice <> " + XBRLDatiAnagrafici("Codice").ToString
            currZoom.FieldsNameList = "Codice,Descrizione,Versione"
            currZoom.ViewDef = "XBRLTassonomieTeste"
            currZoom.VisibleColumnList = "Descrizione,Versione"
            currZoom.ZoomGrid.ColumnCaptionList = "Descrizione;Tassonomia"
            currZoom.ZoomGrid.ColumnWidthList = "180,90"

            currZoom.ShowDialog()
            ' The picker is disposed once ShowDialog returns. Each Copia click therefore creates a
            ' fresh picker.
            currZoom.Dispose()


        End If
    End Sub

    Private Sub currZoom_SelezionaAnagraficaXBRL(ByVal RowSelected As System.Data.DataRow) Handles currZoom.SelezionaAnagraficaXBRL
        Dim r As DataRow
        Dim res() As DataRow
        Dim DatiAnagraficiCopiaDA As AppDBBaseClass.XBRLTassonomieDatiAnagrafici

        If MessageBox.Show("Attenzione, i dati presenti verranno sovrascritti." & vbCrLf & "Si vuole continuare?", "Avviso", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then Exit Sub

        ' Reads the source taxonomy's rows by the Codice of the picked row, through a second data
        ' object so the target table is left alone.
        DatiAnagraficiCopiaDA = New AppDBBaseClass.XBRLTassonomieDatiAnagrafici(Me.AppEnv.EnvConnGlobal.Conn, "XBRLDatiAnagrafici_SRC", CInt(RowSelected("Codice")))

        With DatiAnagraficiCopiaDA
            .FieldsNameList = "AziendaID,Codice,TassonomiaID,TipoContenuto,Valore"
            .GetTable()

            For Each r In XBRLDatiAnagrafici.GetDataTable.Rows

                ' Versions are compared as text, so the order is lexical. Versions at or above
                ' this one store the same TassonomiaID as the target. Older ones are looked up
                ' without the "itcc-ci_" prefix: for example, a target ID "itcc-ci_X" searches for
                ' "X". That branch assumes every target ID carries the prefix.
                If RowSelected("Versione") >= "itcc-ci-2014-11-11" Then
                    res = .GetDataTable.Select("AziendaId = '" & r("AziendaId").ToString & "' AND TassonomiaID = '" & r("TassonomiaID").ToString & "' AND TipoContenuto = '" & r("TipoContenuto").ToString & "'")
                Else
                    res = .GetDataTable.Select("AziendaId = '" & r("AziendaId").ToString & "' AND TipoContenuto = '" & r("TipoContenuto").ToString & "' AND TassonomiaID = '" & r("TassonomiaID").ToString.Substring("itcc-ci_".Length) & "'")
                End If

                ' Only the first match is used. When no source row matches, the target value is
                ' cleared to DBNull rather than left as it was.
                If res.Length > 0 Then
                    r("Valore") = res(0)("Valore")
                Else
                    r("Valore") = DBNull.Value
                End If
            Next
        End With
        ' A single save writes all the overwritten values after the loop.
        XBRLDatiAnagrafici.Update()
    End Sub

    Private Sub TassonomieDatiAnagraficiDettaglio_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Hides the first standard toolbar button.
        CmdToolBar.Buttons(0).Visible = False
        btnSeparator1 = AddToolBarButton(ToolBarButtonStyle.Separator, "", Nothing)
        btnAggiorna = AddToolBarButton(ToolBarButtonStyle.PushButton, "Aggiorna", ImageList2.Images.Item(2))
        btnCopia = AddToolBarButton(ToolBarButtonStyle.PushButton, "Copia", ImageList2.Images.Item(3))


        XBRLDatiAnagrafici = New AppDBBaseClass.XBRLTassonomieDatiAnagrafici(AppEnv.EnvConnGlobal.Conn, "XBRLDatiAnagrafici", Codice)
        XBRLDatiAnagrafici.FieldsNameList = "AziendaID,Codice,TassonomiaID,TipoContenuto,Valore"
        ' The data object is only configured here; the hidden-column and caption calls that follow
        ' rely on the columns set by FieldsNameList.
        Me.DataSource = XBRLDatiAnagrafici
        Me.HideListGridColumnList("Codice,TipoContenuto")
        Me.ListGrid.ColumnCaptionList = "AziendaID;Azienda;TassonomiaID;Descrizione"

        With DirectCast(Me.ListGrid.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
            .BehaviorOptions = .BehaviorOptions Or DevExpress.XtraGrid.Views.Grid.BehaviorOptionsFlags.AutoGroupProgressive
            ' Grouping by AziendaID shows the values company by company.
            .Columns("AziendaID").GroupIndex = 1
        End With
        prvAziende = New AppDBBaseClass.Aziende(Me.AppEnv.EnvConnGlobal.Conn, "Aziende")
        prvAziende.FieldsNameList = "Codice,CodAzienda,RagioneSociale"
        prvAziende.GetTable()

        LookUpAziende = New DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit()
        ' The company table is loaded once at Load, so companies added later will not appear until
        ' the window is reopened.
        LookUpAziende.Properties.LookUpData.DataSource = prvAziende.GetDataTable
        LookUpAziende.Properties.PopulateColumns()
        With LookUpAziende.Properties.LookUpData
            .KeyField = "Codice"
            .DisplayField = "RagioneSociale"
            .ListFields("RagioneSociale").Caption = "Azienda"
        End With

        LookUpAziende.Properties.NullString = "(Non Definito)"

        ' Removes the editor's first button, so the cell only displays the resolved name.
        LookUpAziende.Properties.Buttons.RemoveAt(0)
        ListGrid.GridView2.Columns("AziendaID").ColumnEdit = LookUpAziende


        prvTassonomieTrad = New XBRLTassonomieRigheTrad(Me.AppEnv.EnvConnGlobal.Conn, "XBRLTassonomieRigheTrad")
        With prvTassonomieTrad
            .FieldsNameList = "TassonomiaID,Descrizione"
            ' The parameters fill the two placeholders in order: this taxonomy's Codice, and a
            ' translation code fixed at 1.
            .WhereString = "Codice = ? AND CodTraduzione = ?"
            .Param(0) = Codice
            .Param(1) = 1
            .GetTable()
        End With

        LookUpTassonomieTrad = New DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit()
        With LookUpTassonomieTrad
            .Properties.LookUpData.DataSource = prvTassonomieTrad.GetDataTable
            .Properties.PopulateColumns()
            With .Properties.LookUpData
                .KeyField = "TassonomiaID"
                .DisplayField = "Descrizione"
                .ListFields("Descrizione").Caption = "Descrizione"
            End With

            .Properties.NullString = "(Non Definito)"
            .Properties.Buttons.RemoveAt(0)
            .Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.NoBorder
        End With
        ' The grid keeps showing TassonomiaID values but displays them as Descrizione. An ID with
        ' no translation row shows "(Non Definito)".
        ListGrid.GridView2.Columns("TassonomiaID").ColumnEdit = LookUpTassonomieTrad


        Me.ListGrid.ListDataGrid.Styles.AddReplace("FocusedCell", New DorleMex.Utils.ViewStyle("FocusedCell"))
        Me.ListGrid.GridView2.BestFitColumns()
        btnAggiorna.Enabled = True

        ' Changing the height and restoring it raises resize handling, so the layout is worked out
        ' again with the new columns and buttons.
        Me.Height += 1
        Me.Height -= 1



    End Sub

End Class
End Namespace
