' Provides the data-entry form for taxonomy rows of the Dati_Anagrafici type that belong to one
' taxonomy code. Load builds the DETassonomieRighe data source, binds the detail panel fields and
' sets up the content-type lookup for both the grid and the panel. The data-entry command handlers
' unlock the grid for new records, lock it again on return to reading, and seed defaults for new
' rows. A toolbar button opens a single companion detail window for the same code. The public
' fields must be set before the form loads, because Load reads them.
Imports DorleMex.XtraEditors.Repository
Imports DevExpress.XtraGrid.Views
Imports DorleMex.XtraEditors
Imports DorleMex.Utils

Imports AppWindows

Namespace AppBase

    Public Class XBRLTassonomieDatiAnagrafici

#Region "Form Public Variables"

        ''' <summary>
        ''' Must be assigned before Load, which takes the database connection from it; it is also
        ''' handed on to the detail window.
        ''' </summary>
        Public AppEnv As AppObject.AppEnv
        ''' <summary>
        ''' Taxonomy code used in three places: to filter the loaded rows, as the default for new
        ''' rows and as the code passed to the detail window.
        ''' </summary>
        Public Codice As Integer
        ''' <summary>
        ''' Only passed to the DETassonomieRighe constructor in Load.
        ''' </summary>
        Public CodiceTraduzione As Integer
        Public Versione As String

#End Region

#Region "Form Private Variables"

        ''' <summary>
        ''' Created in Load, so the command handlers that set its defaults depend on Load having
        ''' already run.
        ''' </summary>
        Private TassonomieRighe As DETassonomieRighe
        ''' <summary>
        ''' One list shared by the grid editor and the panel lookup, so both show the same S/M/B
        ''' choices.
        ''' </summary>
        Private ElencoTipoContenuto As New ArrayList
        Private TipoContenuto As RepositoryItemLookUpEdit

#End Region

#Region " Form Events "

        Private Sub XBRLTassonomieDatiAnagrafici_AfterExecDataEntryCommand() Handles Me.AfterExecDataEntryCommand
            ' Relocks the grid once a command leaves the form back in reading state, undoing the
            ' unlock done for new records.
            If DataEntryStatus = AppWindows.MultiplePageForm.Operation.READ_RECORD Then LockGrid()
        End Sub

        Private Sub XBRLTassonomieDatiAnagrafici_BeforeExecDataEntryCommand() Handles Me.BeforeExecDataEntryCommand
            If DataEntryStatus = AppWindows.MultiplePageForm.Operation.NEW_RECORD Then
                UnlockGrid()
            End If

            ' New rows inherit this form's Codice and the Dati_Anagrafici type, and start with
            ' Ordine 0.
            If OperationSelected = AppWindows.MultiplePageForm.Operation.NEW_RECORD Then
                TassonomieRighe.DefaultValues("Codice") = Codice
                TassonomieRighe.DefaultValues("TipoDati") = AppDBBaseClass.XBRLTassonomieTeste.TipoDati.Dati_Anagrafici
                TassonomieRighe.DefaultValues("Ordine") = 0
            End If
        End Sub

#Region "Tool Bar - Dettaglio"

        Private btnSeparator1 As System.Windows.Forms.ToolBarButton
        Private btnDettaglio As System.Windows.Forms.ToolBarButton
        ''' <summary>
        ''' Holds at most one detail window, which is reused while it is still open.
        ''' </summary>
        Private frmXBLDatiAnagraficiAziende As TassonomieDatiAnagraficiAziende

        Private Sub XBRLTassonomieDatiAnagrafici_CustomButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles Me.CustomButtonClick

            If e.Button.Equals(btnDettaglio) Then
                ' A window that is missing or was closed (disposed) is recreated; an open one is
                ' only activated, and its Codice is not updated.
                If frmXBLDatiAnagraficiAziende Is Nothing OrElse frmXBLDatiAnagraficiAziende.IsDisposed Then
                    frmXBLDatiAnagraficiAziende = New TassonomieDatiAnagraficiAziende()
                    frmXBLDatiAnagraficiAziende.AppEnv = Me.AppEnv
                    frmXBLDatiAnagraficiAziende.Codice = Me.Codice
                    frmXBLDatiAnagraficiAziende.MdiParent = Me.MdiParent
                    frmXBLDatiAnagraficiAziende.Show()
                Else
                    frmXBLDatiAnagraficiAziende.Activate()
                End If
            End If

        End Sub

#End Region

        Private Sub XBRLTassonomieDatiAnagrafici_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

            'Aggiunta delle voci sulla barra standard degli strumenti
            Me.btnSeparator1 = Me.AddToolBarButton(ToolBarButtonStyle.Separator, "", Nothing)
            Me.btnDettaglio = Me.AddToolBarButton(ToolBarButtonStyle.PushButton, "Dettaglio", ImageList2.Images(3))

            'aggiunta della gestione allineamento stato
            Me.DatiTassonomia.Width = Me.RicercaPanel.Width
            Me.DatiTassonomia.Top = Me.RicercaPanel.Top
            Me.DatiTassonomia.Height = Me.RicercaPanel.Height
            Me.DatiTassonomia.Left = Me.RicercaPanel.Left

            Me.TassonomieRighe = New DETassonomieRighe(Me.AppEnv.EnvConnGlobal.Conn, "TassonomieRighe", Me.Codice, 2, Me.CodiceTraduzione)
            Me.DataSource = Me.TassonomieRighe

            HideListGridColumnList("Codice,TipoDati,TipoConto,TipoPeriodo,ThereIsTrad,ID")

            ' Alternates field and caption, so TassonomiaID is shown as "ID Tassonomia" and
            ' TipoContenuto as "Tipo Contenuto".
            ListGrid.ColumnCaptionList = "TassonomiaID;ID Tassonomia;TipoConto;Tipo Conto;TipoContenuto;Tipo Contenuto"

            BindPanel("Dati Tassonomia", Me.DatiTassonomia, 0)
            BindComponent(Me.txtTassonomia, "Text", "TassonomiaID")
            BindComponent(Me.txtDescrizione, "Text", "Descrizione")
            BindComponent(Me.SEOrdine, "EditValue", "Ordine")
            BindComponent(Me.LETipoContenuto, "EditValue", "TipoContenuto")
            ElencoTipoContenuto.Add(New AppObject.ValueDescriptionItem("S", "String"))
            ElencoTipoContenuto.Add(New AppObject.ValueDescriptionItem("M", "Monetary"))
            ElencoTipoContenuto.Add(New AppObject.ValueDescriptionItem("B", "Boolean"))

            'Definizione della UI per la griglia
            TipoContenuto = New RepositoryItemLookUpEdit
            TipoContenuto.Properties.LookUpData.DataSource = ElencoTipoContenuto
            TipoContenuto.Properties.PopulateColumns()
            TipoContenuto.Properties.BorderSides = DorleMex.XtraEditors.Controls.BorderSide.None
            TipoContenuto.Properties.LookUpData.DisplayField = "Description"
            TipoContenuto.Properties.LookUpData.KeyField = "StoreValue"
            TipoContenuto.Properties.LookUpData.ListFields("StoreValue").Visible = False
            TipoContenuto.Properties.LookUpData.ListFields("Description").Caption = "Tipo Contenuto"
            TipoContenuto.Properties.NullString = "(Non Definito)"
            ' Removes the editor's first button, so the grid cell shows only the text.
            TipoContenuto.Properties.Buttons.RemoveAt(0)

            Me.ListGrid.GridView2.Columns("TipoContenuto").ColumnEdit = TipoContenuto

            'Definizione della UI per i pannelli di inserimento
            LETipoContenuto.Properties.LookUpData.DataSource = ElencoTipoContenuto
            LETipoContenuto.Properties.PopulateColumns()
            LETipoContenuto.Properties.LookUpData.DisplayField = "Description"
            LETipoContenuto.Properties.LookUpData.KeyField = "StoreValue"
            LETipoContenuto.Properties.LookUpData.ListFields("StoreValue").Visible = False
            LETipoContenuto.Properties.LookUpData.ListFields("Description").Caption = "Tipo Contenuto"
            LETipoContenuto.Properties.NullString = "(Non Definito)"

            Me.ListGrid.ListDataGrid.Styles.AddReplace("FocusedCell", New ViewStyle("FocusedCell"))

            Me.ListGrid.GridView2.BestFitColumns()

            'Fa selezionare il dataset in edit non solo sul browse ma su tutto il singolo record.
            'Per caricarci dentro le exp, le formule i raggruppamenti senza gestire ogni volta gli eventi Browse, New ed Edit
            SetDetailLevelForInsert(0)

            Me.RefreshWindowState()

            'Implementazine del PanelAccessStatus
            If Me.TassonomieRighe.GetDataTable.Rows.Count > 0 Then
                Me.PanelAccessStatus(Me.DatiTassonomia, True)
            Else
                Me.PanelAccessStatus(Me.DatiTassonomia, False)
            End If

            'dichiarazione di responsività
            Me.Height += 1
            Me.Height -= 1

        End Sub

#End Region

    End Class

End Namespace
