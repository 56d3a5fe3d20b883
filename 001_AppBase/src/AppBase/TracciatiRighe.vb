' Edits the field rows of one record layout in a single-page data-entry form. The rows are loaded
' through DefinizioneCampi, filtered by definition code, layout code, sequence and flow type. The
' Load handler builds the grid, the lookup lists and the bindings. TipoFlusso picks between plain
' position fields (0) and a file preview (1), where field boundaries are drawn as divisions from
' CampoExtDA/CampoExtA. Base-form events keep the preview, its cursor and the divider buttons in
' step with the data-entry state, fill keys and external names on new rows before saving, and
' unlink rows instead of deleting them. On closing, the form records in TracciatoUtilizzabile
' whether any row marked 'T' in Necessario has a null tempCodice.
Imports AppDbBaseClass
Imports AppObject
Imports DevExpress.XtraGrid.StyleFormatCondition
Imports DevExpress.XtraGrid.FormatConditionEnum

Namespace AppBase
Public Class TracciatiRighe
    Inherits AppWindows.SinglePageForm
    ''' <summary>
    ''' Data source shared by every handler; prvDef("x") reads column x of its current row, so the
    ''' cursor position matters.
    ''' </summary>
    Private prvDef As DefinizioneCampi
    ''' <summary>
    ''' Grid styles, restricted in Load to rows with a negative Codice.
    ''' </summary>
    Private Stili As AppDbBaseClass.Stili
    Private Col As DevExpress.XtraGrid.Columns.GridColumn
    ''' <summary>
    ''' Picker editor built in Load for the Necessario column.
    ''' </summary>
    Private pi As DorleMex.XtraEditors.Persistent.PersistentPickImage

#Region " Codice generato da Progettazione Windows Form "

    ''' <summary>
    ''' Sets the UI culture before InitializeComponent, so the designer resources and ResourceMgr
    ''' strings resolve in that language; an unknown culture name shows a message and leaves the
    ''' current culture unchanged.
    ''' </summary>
    Public Sub New(ByRef Language As String)
        MyBase.New(Language)
        If Language IsNot Nothing Then
            Try
                System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(Language)
            Catch
                MessageBox.Show("The language you have selected is not avaiable!" & Chr(13) & Chr(10) & "The application will use the default language", "Application message", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
    End Sub

#End Region

#Region " Variabile membro  "
    ' ===> Variabile membro  <===
    Private prvTracciatoUtilizzabile As Boolean = False
    ''' <summary>
    ''' Lookup items for ValoreDefault: a null entry, an empty-string entry, the distinct defaults
    ''' already stored in the rows, then any values the user types.
    ''' </summary>
    Private ElencoValoriDef As New ArrayList
    ''' <summary>
    ''' Field type lookup: 1 numeric and 10 text, plus 20 tabulated only when CodiceDefinizione is
    ''' 6.
    ''' </summary>
    Private ElencoTipoCampo As New ArrayList
    ''' <summary>
    ''' Attribute list loaded only when CodiceDefinizione is 6; it feeds DescrizioneCombo.
    ''' </summary>
    Private ElencoAttributi As AppDbBaseClass.Attributi
    Private ValueItem As ValueDescriptionItem

#End Region

#Region " Proprietà  "
    ' ===> Proprietà  <===
    Public CodiceDefinizione As Integer
    ''' <summary>
    ''' These public fields, together with CodiceDefinizione, are read in Load, so the caller must
    ''' set them before the form is shown.
    ''' </summary>
    Public CodiceTracciato As Integer
    Public Sequenza As Integer
    Public TipoFlusso As Integer
    Public EspandiTracciato As Boolean
    Public FileName As String
    Public AppEnv As AppObject.AppEnv
    ''' <summary>
    ''' Localized strings for the culture chosen in the constructor.
    ''' </summary>
    Private ResourceMgr As New System.Resources.ResourceManager("AppBase._TracciatiRighe", System.Reflection.Assembly.GetExecutingAssembly)

    ''' <summary>
    ''' Stays False until Closing has run its check.
    ''' </summary>
    Public ReadOnly Property TracciatoUtilizzabile() As Boolean
        Get
            Return prvTracciatoUtilizzabile
        End Get
    End Property


#End Region

#Region " Implementazione dell'interfaccia/Overrides  "
    ' ===> Implementazione dell'interfaccia/Overrides  <===
    Private Sub TracciatiRighe_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The four filter values come from the public fields, so the rows shown depend on how the
        ' caller set them.
        prvDef = New DefinizioneCampi(AppEnv.EnvConnGlobal.Conn, "DefinizioneCampi", CodiceDefinizione, CodiceTracciato, Sequenza, TipoFlusso)
        Stili = New AppDbBaseClass.Stili(AppEnv.EnvConnGlobal.Conn, "Stili")
        Stili.WhereString = "Codice<0"
        Stili.GetTable()
        ' The grid columns that are hidden and referenced by name below come from this data
        ' source, so it is assigned first.
        DataSource = prvDef
        prvDef.MoveToFirst()
        ' Hides every listed column; the column unhidden later is Necessario, which gets
        ' VisibleIndex 0.
        HideListGridColumnList("CodiceDef,Tipo,Nome,Necessario,ChiaveDef,ValoriNullDef,Codice,Sequenza,NomeCampoExt,CampoExtDa,CampoExtA,NomeCampoInt,TipoCampoInt,Chiave,ValoriNull,ValoreDefault,TabellaGlobale,tempCodice,NomeCampoExtDef,NomeCampoExtGlb")
        ListGrid.LoadStyles(Stili)

        'Valorizzare ElencoTipoCampo
        ElencoTipoCampo.Add(New ValueDescriptionItem(1S, ResourceMgr.GetObject("ElencoTipoCampo_Numerico")))
        ElencoTipoCampo.Add(New ValueDescriptionItem(10S, ResourceMgr.GetObject("ElencoTipoCampo_Testo")))

        ' Any TipoFlusso other than 0 or 1 leaves the designer visibility and binds neither
        ' CampoExtDa nor CampoExtA.
        Select Case TipoFlusso
            Case 0
                CampoExtDa.Visible = True
                CampoExtA.Visible = False
                CampoDaA.Visible = False
                NomeCampoSorgente.Visible = False
                LNomeCampoSorgente.Visible = True
                ImpPreview.Visible = False
                BindComponent(CampoExtDa, "EditValue", "CampoExtDa")
                BindComponent(CampoExtA, "EditValue", "CampoExtA")
            Case 1
                CampoExtDa.Visible = True
                CampoExtA.Visible = True
                CampoDaA.Visible = True
                NomeCampoSorgente.Visible = False
                LNomeCampoSorgente.Visible = False
                ImpPreview.Visible = True
                ImpPreview.FileName = FileName
                ImpPreview.ShowCursor = False

                Dim CurRow As DataRow
                ' Each stored range is 1-based and inclusive, and becomes two preview boundaries:
                ' CampoExtDA=5 and CampoExtA=12 give divisions at 4 and 12.
                For Each CurRow In prvDef.GetDataTable.Rows
                    If Not IsDBNull(CurRow("CampoExtDA")) Then ImpPreview.SetDivision(CurRow("CampoExtDA") - 1)
                    If Not IsDBNull(CurRow("CampoExtA")) Then ImpPreview.SetDivision(CurRow("CampoExtA"))
                Next

                BindComponent(CampoExtDa, "EditValue", "CampoExtDa", ImpPreview.IsUsable)
                BindComponent(CampoExtA, "EditValue", "CampoExtA", ImpPreview.IsUsable)
                ' The divider buttons stay off until an edit or new-record command enables them.
                InsLimite.Enabled = False
                DelLimite.Enabled = False
        End Select



        'Valorizzare ElencoValoriDef
        ElencoValoriDef.Add(New ValueDescriptionItem(System.DBNull.Value, ResourceMgr.GetObject("ElencoValoriDef_NonDefinito")))
        ' The empty string is a separate choice from DBNull, which means no default defined.
        ElencoValoriDef.Add(New ValueDescriptionItem("", ResourceMgr.GetObject("ElencoValoriDef_StringaVuota")))
        ValoreDefault.Properties.LookUpData.DataSource = ElencoValoriDef
        ValoreDefault.Properties.PopulateColumns()
        ValoreDefault.Properties.LookUpData.DisplayField = "Description"
        ValoreDefault.Properties.LookUpData.KeyField = "StoreValue"
        ' Hides the key column so the dropdown shows only descriptions.
        ValoreDefault.Properties.LookUpData.ListFields("StoreValue").Visible = False

        ' Appends the distinct ValoreDefault values found in the rows after the two fixed items.
        LoadDelimList(prvDef, "ValoreDefault", ElencoValoriDef)

        ' Without expansion the first toolbar button is hidden; with expansion the field type
        ' lookup is shown and filled.
        If Not EspandiTracciato Then
            CmdToolBar.Buttons(0).Visible = False
        Else
            LTipo.Visible = True
            TipoCampoInt.Visible = True
            TipoCampoInt.Properties.LookUpData.DataSource = ElencoTipoCampo
            TipoCampoInt.Properties.PopulateColumns()
            TipoCampoInt.Properties.LookUpData.DisplayField = "Description"
            TipoCampoInt.Properties.LookUpData.KeyField = "StoreValue"
            TipoCampoInt.Properties.LookUpData.ListFields("StoreValue").Visible = False
        End If

        ' For definition 6 the description is chosen from the attribute list, not typed, and the
        ' tabulated type (20) becomes available.
        If CodiceDefinizione = 6 Then
            DescrizioneCombo.Visible = True
            Descrizione.Visible = False

            'Valorizzare ElencoTipoCampo
            ElencoTipoCampo.Add(New ValueDescriptionItem(20S, ResourceMgr.GetObject("ElencoTipoCampo_Tabellato")))

            'Valorizzare ElencoAttributi
            ElencoAttributi = New AppDbBaseClass.Attributi(AppEnv.EnvConnGlobal.Conn, "AttributiValori")
            ' Builds the display text as "(code) description"; COALESCE keeps the text non-null
            ' when Descrizione is null. The column order CodInterno, Descrizione, Tipo must match
            ' the positional values passed to LoadDataRow below.
            ElencoAttributi.FieldsNameList = "CodInterno,('(' + CodInterno + ') ' + COALESCE(Descrizione,'')) AS Descrizione,Tipo"
            ElencoAttributi.GetTable()
            'Aggiungere attributi GLOBALI 
            ElencoAttributi.GetDataTable.LoadDataRow(New Object() {"CodLocDB", "Codice Fondo", 10}, True)
            ElencoAttributi.GetDataTable.LoadDataRow(New Object() {"CodTabella", "Codice Tabella", 10}, True)
            ElencoAttributi.GetDataTable.LoadDataRow(New Object() {"PosRiga", "Identificatore Riga", 10}, True)
            DescrizioneCombo.Properties.LookUpData.DataSource = ElencoAttributi.GetDataTable
            DescrizioneCombo.Properties.PopulateColumns()
            DescrizioneCombo.Properties.LookUpData.DisplayField = "Descrizione"
            DescrizioneCombo.Properties.LookUpData.KeyField = "CodInterno"
            ' Tipo stays in the source but hidden; DescrizioneCombo_CloseUp reads it.
            DescrizioneCombo.Properties.LookUpData.ListFields("Tipo").Visible = False
            DescrizioneCombo.Properties.ReadOnly = True

            BindComponent(DescrizioneCombo, "EditValue", "Descrizione")
            BindComponent(NomeCampoSorgente, "EditValue", "NomeCampoExt")
            BindComponent(ValoreDefault, "EditValue", "ValoreDefault")
            BindComponent(TipoCampoInt, "EditValue", "TipoCampoInt", True)
        Else
            DescrizioneCombo.Visible = False
            Descrizione.Visible = True

            BindComponent(Descrizione, "EditValue", "Descrizione", Not EspandiTracciato)
            BindComponent(NomeCampoSorgente, "EditValue", "NomeCampoExt")
            BindComponent(ValoreDefault, "EditValue", "ValoreDefault")
            BindComponent(TipoCampoInt, "EditValue", "TipoCampoInt")
        End If

        CmdToolBar.Buttons(1).Text = ResourceMgr.GetObject("CmdToolBar_Associa")
        CmdToolBar.Buttons(2).Text = ResourceMgr.GetObject("CmdToolBar_EliminaAssociazione")
        ' Widens every toolbar button to 400 pixels and keeps the current height.
        CmdToolBar.ButtonSize = New Size(400, CmdToolBar.ButtonSize.Height)

        pi = New DorleMex.XtraEditors.Persistent.PersistentPickImage
        pi.TextEditStyle = DorleMex.XtraEditors.Controls.TextEditStyles.Standard
        pi.Items.Add(New DorleMex.XtraEditors.Controls.PickImageItem("", "T", 0))
        pi.SmallImages = ImageList1
        pi.Buttons.Clear()
        pi.ReadOnly = True
        pi.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.Style3D
        pi.BorderSides = DorleMex.XtraEditors.Controls.BorderSide.All
        ' The picker holds one item, "T" with image 0, and is read-only with no buttons.
        ListGrid.ListDataGrid.EditorsRepository.Items.Add(pi.CreateRepositoryItem)
        With ListGrid.GridView2
            .Columns("Necessario").Caption = ""
            .Columns("Necessario").Width = 10
            .Columns("Necessario").ColumnEdit = pi.CreateRepositoryItem
            .Columns("Necessario").VisibleIndex = 0
            ' Clears the sort, group and customization-form option bits on Necessario, leaving its
            ' other options as they were.
            .Columns("Necessario").Options = .Columns("Necessario").Options And Not DevExpress.XtraGrid.Columns.ColumnOptions.CanSorted And Not DevExpress.XtraGrid.Columns.ColumnOptions.ShowInCustomizationForm And Not DevExpress.XtraGrid.Columns.ColumnOptions.CanGrouped
        End With

        Col = ListGrid.GridView2.Columns("tempCodice")
        ' Adds a Greater format condition on the tempCodice column with value "-1".
        Dim Fc As New DevExpress.XtraGrid.StyleFormatCondition(DevExpress.XtraGrid.FormatConditionEnum.Greater, Nothing, "-1", 0, 0, Col, True)
        ListGrid.GridView2.FormatConditions.Add(Fc)
        Me.Width = 850
        ListGrid.Width = 200

        ' Moving focus to -1 and then to 0 registers a focus change even when row 0 was already
        ' focused.
        ListGrid.GridView2.FocusedRowHandle = -1
        ListGrid.GridView2.FocusedRowHandle = 0

        ListGrid.ColumnCaptionList = ResourceMgr.GetObject("ColumnCaptionList")

    End Sub

    ''' <summary>
    ''' In modify mode this only enables the panel. A row with a null Codice gets no preview
    ''' selection. Any other row selects its range in the preview: CampoExtDA=5, CampoExtA=12
    ''' selects 4 to 12.
    ''' </summary>
    Private Sub TracciatiRighe_RowChanged(ByRef sender As Object, ByVal rowtype As AppWindows.SinglePageForm.RowType) Handles MyBase.RowChanged
        If DataEntryStatus = Operation.MODIFY_RECORD Then
            DataEntryPanel.Enabled = True
        ElseIf IsDBNull(prvDef("Codice")) Then
        Else
            Dim Sezione As AppComponents.TextFileViewer.Section

            If Not IsDBNull(prvDef("CampoExtDA")) And Not IsDBNull(prvDef("CampoExtA")) Then
                Sezione.StartPosition = prvDef("CampoExtDA") - 1
                Sezione.EndPosition = prvDef("CampoExtA")
                ImpPreview.SelectSection(Sezione)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Only edit and new-record commands enable the panel, and for flow type 1 also the preview
    ''' cursor and divider buttons; AfterExecDataEntryCommand turns these off again in read mode.
    ''' </summary>
    Private Sub TracciatiRighe_BeforeExecDataEntryCommand() Handles MyBase.BeforeExecDataEntryCommand
        If DataEntryStatus = Operation.MODIFY_RECORD Or DataEntryStatus = Operation.NEW_RECORD Then
            DataEntryPanel.Enabled = True
            If TipoFlusso = 1 Then
                ImpPreview.ShowCursor = True
                InsLimite.Enabled = True
                DelLimite.Enabled = True
            End If
        Else
        End If
    End Sub

    ''' <summary>
    ''' Fills the keys of rows that are not yet linked, so only rows with a null Codice are touched
    ''' and existing rows keep their values.
    ''' </summary>
    Private Sub TracciatiRighe_BeforeUpdate(ByRef Cancel As Boolean) Handles MyBase.BeforeUpdate
        Dim Row As DataRow
        Dim Rows() As DataRow
        Dim I As Integer
        ' Picks rows that are added or modified but not yet saved.
        Rows = prvDef.SelectRowChanged(DataRowState.Added Or DataRowState.Modified)
        If Rows.Length > 0 Then
            For I = 0 To Rows.Length - 1
                If IsDBNull(Rows(I).Item("Codice")) Then
                    Rows(I).Item("Codice") = CodiceTracciato
                    Rows(I).Item("Sequenza") = Sequenza
                    If EspandiTracciato And IsDBNull(Rows(I).Item("NomeCampoExtDef")) Then
                        ' With expansion and no default name, the external name is one above the
                        ' highest used: names "03","07" and a NomeCampoExtDef maximum of 5 give
                        ' TrovaMax 7, hence "8".
                        Rows(I).Item("NomeCampoExt") = CStr(CInt(TrovaMax(prvDef.GetDataTable.Select("NOT NomeCampoExt IS NULL"))) + 1)
                    Else
                        ' Otherwise the default name is padded to two digits, so "3" becomes "03".
                        Rows(I).Item("NomeCampoExt") = CStr(Rows(I).Item("NomeCampoExtDef")).PadLeft(2, "0")
                    End If
                End If
            Next
        End If

        ' The current row is handled again on its own, which covers it even when SelectRowChanged
        ' does not return it.
        If IsDBNull(prvDef("Codice")) Then
            prvDef("Codice") = CodiceTracciato
            prvDef("Sequenza") = Sequenza
            If EspandiTracciato And IsDBNull(prvDef("NomeCampoExtDef")) Then
                prvDef("NomeCampoExt") = CStr(CInt(TrovaMax(prvDef.GetDataTable.Select("NOT NomeCampoExt IS NULL"))) + 1)
            Else
                prvDef("NomeCampoExt") = CStr(prvDef("NomeCampoExtDef")).PadLeft(2, "0")
            End If
        End If
    End Sub

    ''' <summary>
    ''' The delete is cancelled. Clearing Codice and saving detaches the row from this layout
    ''' instead of removing it; then the row-change handler is rerun for the current row.
    ''' </summary>
    Private Sub TracciatiRighe_BeforeDelete(ByRef Cancel As Boolean, ByVal DeleteQueryAnnswer As Boolean) Handles MyBase.BeforeDelete
        prvDef("Codice") = DBNull.Value
        Cancel = True
        prvDef.UpDate()
        TracciatiRighe_RowChanged(Me, RowType.MASTER_UNEXPANDABLE)
    End Sub

    ''' <summary>
    ''' Only warns and sets the flag; closing is never cancelled here.
    ''' </summary>
    Private Sub TracciatiRighe_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        ' Una area che si trova in un tracciato utilizzabile dal punto di vista del connettore CSV
        '   e' costituita esclusivamente da record Root Figli compatibili identificati dal "T" nel campo 
        '   Necessario e dal codice del tracciato e della sequenza.

        ' Un tracciato non e' utilizzabile se presenta una riga con "T" nel campo Necessario
        '   senza codice tracciato e codice sequenza

        Dim Rows() As DataRow
        ' A row marked 'T' in Necessario with a null tempCodice makes the layout unusable.
        Rows = prvDef.SelectRow("tempCodice Is Null And Necessario='T'")
        If Rows.Length > 0 Then
            MsgBox(ResourceMgr.GetObject("ErrorMsg1_1") & Chr(13) & Chr(10) & ResourceMgr.GetObject("ErrorMsg1_2"), MsgBoxStyle.Critical)
            prvTracciatoUtilizzabile = False
        Else
            prvTracciatoUtilizzabile = True
        End If

    End Sub

#End Region

#Region " Gestione Eventi Form  "
    ' ===> Gestione Eventi Form  <===

    ' Aggiunta nuova separazione nel preview file di importazione
    '   questa puo' avere attualmente valore FACOLTATIVA
    Private Sub InsLimite_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles InsLimite.Click
        'Inserisce una nuova separazione
        ImpPreview.SetDivision(ImpPreview.CursorPosition)
    End Sub
    ''' <summary>
    ''' Removes the preview boundary at the cursor position.
    ''' </summary>
    Private Sub DelLimite_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DelLimite.Click
        ImpPreview.RemoveDivision(ImpPreview.CursorPosition)
    End Sub
    Private Sub Associa_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Associa.Click
    End Sub
    'Doppio click nel preview
    Private Sub ImpPreview_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImpPreview.DoubleClick
        ' Only in edit or new-record mode does this copy the current preview section into the
        ' fields, turning the 0-based start into 1-based: a section 4 to 12 gives CampoExtDa 5 and
        ' CampoExtA 12.
        If DataEntryStatus = Operation.MODIFY_RECORD Or DataEntryStatus = Operation.NEW_RECORD Then
            Dim Sezione As AppComponents.TextFileViewer.Section
            'La conferma della sezione non va acquisita sul forzamento automatico 
            'updatedisplay con la  conferma
            Sezione = ImpPreview.GetCurrentSection
            CampoExtDa.EditValue = Sezione.StartPosition + 1
            CampoExtDa.DoValidate()
            ' Commits CampoExtDa to the bound row before CampoExtA is written.
            CampoExtDa.BindingManager.EndCurrentEdit()
            CampoExtA.EditValue = Sezione.EndPosition
            CampoExtA.DoValidate()
        End If
    End Sub

    ''' <summary>
    ''' Back in read mode, flow type 1 hides the preview cursor and disables the divider buttons.
    ''' </summary>
    Private Sub TracciatiRighe_AfterExecDataEntryCommand() Handles MyBase.AfterExecDataEntryCommand
        If DataEntryStatus = Operation.READ_RECORD Then
            If TipoFlusso = 1 Then
                ImpPreview.ShowCursor = False
                InsLimite.Enabled = False
                DelLimite.Enabled = False
            End If
        End If
        ' Rows with a CodiceDef get a read-only description in both editors.
        If Not IsDBNull(prvDef("CodiceDef")) Then
            Descrizione.Properties.ReadOnly = True
            DescrizioneCombo.Properties.ReadOnly = True
        End If
    End Sub

    ''' <summary>
    ''' Only error code 1 shows a message; other codes pass silently.
    ''' </summary>
    Private Sub TracciatiRighe_RowValidatingError(ByVal e As AppDb.AppDbValidatingErrorEventArgs) Handles MyBase.RowValidatingError
        Select Case e.ErrorCode
            Case 1
                MsgBox(ResourceMgr.GetObject("ErrorMsg2"), MsgBoxStyle.Critical)
        End Select
    End Sub
#End Region

#Region " Gestione Eventi Addizionali  "
    ' ===> Gestione Eventi Addizionali  <===

    Private Function TrovaMax(ByRef Dati() As DataRow) As Integer
        ' Returns the larger of the table-wide NomeCampoExtDef maximum and the highest
        ' NomeCampoExt among the given rows; Temp starts at -1, so no rows leaves the table
        ' maximum. CInt throws if a name is not numeric.
        Dim Temp As Integer = -1
        Dim TempMax As Integer
        Dim Row As DataRow

        ' Compute runs over every row in the table, not only over Dati.
        TempMax = prvDef.GetDataTable.Compute("Max(NomeCampoExtDef)", "")

        For Each Row In Dati
            If CInt(Row("NomeCampoExt")) > Temp Then Temp = CInt(Row("NomeCampoExt"))
        Next

        Return Math.Max(TempMax, Temp)
    End Function

    ' Inserimento nuovo nella lista per la scelta dei valori di default disponibili
    Private Sub ValoreDefault_ProcessNewValue(ByVal sender As Object, ByVal e As DorleMex.XtraEditors.Controls.ProcessNewValueEventArgs) Handles ValoreDefault.ProcessNewValue
        ' The typed text becomes both key and description; Handled tells the editor the value was
        ' accepted.
        ElencoValoriDef.Add(New ValueDescriptionItem(e.DisplayValue, e.DisplayValue))
        e.Handled = True
    End Sub

    ' Inserimento nuovo nella lista per la scelta dei valori di default disponibili
    Private Sub LoadDelimList(ByVal Table As DefinizioneCampi, ByVal FieldName As String, ByVal List As ArrayList)
        ' L keeps the raw values already added, so stored values "0","0","X" add only "0" and "X".
        Dim L As New ArrayList
        Dim Row As DataRow
        For Each Row In Table.GetDataTable.Rows
            ' Inserire elemento in elenco se FieldName e' diverso da null
            '   e non e' stato ancora inserito nell'array list L in modo
            '   da non ripetere mai lo stesso elemento
            If Not IsDBNull(Row(FieldName)) Then
                ValueItem = New ValueDescriptionItem(Row(FieldName), Row(FieldName))
                If Not L.Contains(Row(FieldName)) Then
                    List.Add(ValueItem)
                    L.Add(Row(FieldName))
                End If
            End If
            ' Moves the data source cursor along with the loop; MoveToFirst afterwards returns it
            ' to the first row, where Load expects it.
            Table.GetNextRow()
        Next
        Table.MoveToFirst()
    End Sub

    ' Alla chiusura della lista attributi imposta il tipo del campo
    Private Sub DescrizioneCombo_CloseUp(ByVal sender As Object, ByVal e As DorleMex.XtraEditors.Controls.CloseUpEventArgs) Handles DescrizioneCombo.CloseUp
        If Not IsDBNull(e.Value) Then
            ' Copies the Tipo of the chosen attribute into the field type, so any of the three
            ' extra attributes sets 10.
            TipoCampoInt.EditValue = DescrizioneCombo.Properties.GetDataSourceRowByKeyValue(e.Value)("Tipo")
        End If
    End Sub

#End Region

#Region " Implementazione dell'interfaccia estesa  "
    ' ===> Implementazione dell'interfaccia estesa  <===
#End Region

#Region " Gestione Click Bottoni Barra  "
    ' ===> Gestione Click Bottoni Barra  <===
#End Region

#Region " Gestione Comandi ToolBar Secondaria  "
    ' ===> Gestione Comandi ToolBar Secondaria  <===
#End Region

#Region " ToolBar e MenuBar aggiuntivi  "
    ' ===> ToolBar e MenuBar aggiuntivi  <===
#End Region

#Region " Gestione Bottoni Generica  "
    ' ===> Gestione Bottoni Generica  <===
#End Region

End Class
End Namespace
