' Maintains attribute records (Codice, CodInterno, Descrizione, Tipo) through a bound data-entry
' form over an AppDBBaseClass.Attributi source. Load builds the type list, binds the controls and
' prepares a counter. BeforeUpdate then uses that counter to give new rows a Codice. Rows with
' Tipo 20 enable a toolbar button that opens an AttributiValori window for the current attribute.
' When opened through ShowForSelection, a grid double-click hands the focused row to listeners
' through SelectedRow. Closing only hides the form, so one instance can be reused.
Namespace AppBase
Public Class Attributi

    Private intAttributi As AppDBBaseClass.Attributi
    Private ElencoTipiAttributo As New ArrayList()
    Private intContatore As AppDBBaseClass.Contatore
    Private btnDettaglio As System.Windows.Forms.ToolBarButton
    ''' <summary>
    ''' Read both in Load and on double-click; set only by ShowForSelection, which raises it before
    ''' Show so Load sees it on a first display.
    ''' </summary>
    Private ActivateSelectionMode As Boolean = False
    Private WithEvents internalGrid As DevExpress.XtraGrid.Views.Grid.GridView
    Private ResourceMgr As New System.Resources.ResourceManager("AppBase._Attributi", System.Reflection.Assembly.GetExecutingAssembly())
    Public MyEnv As AppObject.AppEnv

    ''' <summary>
    ''' The focused grid row is passed ByRef, so a handler could replace the reference it receives.
    ''' </summary>
    Public Event SelectedRow(ByRef RowSelected As System.Data.DataRow)

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Public Sub ShowForSelection()
        ActivateSelectionMode = True
        Me.Show()
    End Sub

    Private Sub Attributi_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Prepara i pulsanti sulla barra degli strumenti
        btnDettaglio = AddToolBarButton(ToolBarButtonStyle.PushButton, CStr(ResourceMgr.GetObject("btnDettaglio")), ImageList1.Images(0))

        intAttributi = New AppDBBaseClass.Attributi(MyEnv.EnvConnGlobal.Conn, "Attributi")
        ' The StoreValue kept in Tipo is 10, 1 or 20; only 20 enables the detail button in
        ' RowChanged.
        ElencoTipiAttributo.Add(New AppObject.ValueDescriptionItem(10S, CStr(ResourceMgr.GetObject("ElencoTipiAttributoTesto"))))
        ElencoTipiAttributo.Add(New AppObject.ValueDescriptionItem(1S, CStr(ResourceMgr.GetObject("ElencoTipiAttributoNumerico"))))
        ElencoTipiAttributo.Add(New AppObject.ValueDescriptionItem(20S, CStr(ResourceMgr.GetObject("ElencoTipiAttributoTabellare"))))

        DataSource = intAttributi
        internalGrid = ListGrid.GridView2

        ' Inizializza contatore
        intContatore = New AppDBBaseClass.Contatore(MyEnv.EnvConnGlobal.Conn, "Contatori")
        ' Must be prepared here because BeforeUpdate draws new codes from intContatore before any
        ' save.
        intContatore.GetCounter(17)

        Tipo.Properties.LookUpData.DataSource = ElencoTipiAttributo
        Tipo.Properties.PopulateColumns()
        Tipo.Properties.LookUpData.DisplayField = "Description"
        Tipo.Properties.LookUpData.KeyField = "StoreValue"
        ' Hiding the key column leaves the dropdown showing only the localized description.
        Tipo.Properties.LookUpData.ListFields("StoreValue").Visible = False
        Tipo.Properties.LookUpData.ListFields("Description").Caption = CStr(ResourceMgr.GetObject("TipoCaption"))

        ' Collega campi
        BindComponent(CodInterno, "Text", "CodInterno")
        BindComponent(Descrizione, "Text", "Descrizione")
        BindComponent(Tipo, "EditValue", "Tipo")

        ' Codice and Tipo are hidden in the list, which shows the remaining columns in a
        ' 300-pixel-wide grid.
        HideListGridColumnList("Codice,Tipo")
        ListGrid.Width = 300

        ' In selection mode the command toolbar buttons are disabled, leaving the list for picking
        ' a row.
        If ActivateSelectionMode Then SetCmdToolBarButtonState(False)
    End Sub

    Private Sub Attributi_BeforeUpdate(ByRef Cancel As Boolean) Handles MyBase.BeforeUpdate
        ' Only rows still lacking a Codice get one, so edited rows keep their existing code.
        If IsDBNull(intAttributi("Codice")) Then
            If IsDBNull(intAttributi("Codice")) Then intAttributi("Codice") = intContatore.GetCounterValue(1)
        End If
    End Sub

    Private Sub Attributi_CustomButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles MyBase.CustomButtonClick
        If e.Button Is btnDettaglio Then
            ' Static keeps the last values window across clicks; a new one is built only if none
            ' exists, the previous one was disposed or it shows another attribute.
            Static AddrForm As AttributiValori
            If AddrForm Is Nothing OrElse AddrForm.IsDisposed OrElse AddrForm.CodiceAttributo <> CInt(intAttributi("Codice")) Then
                ' La finestra non è presente
                AddrForm = New AttributiValori()
                AddrForm.MdiParent = Me.ParentForm
                AddrForm.MyEnv = MyEnv
                AddrForm.CodiceAttributo = CInt(intAttributi("Codice"))
                AddrForm.Show()
            Else
                ' La finestra è già aperta
                AddrForm.Activate()
            End If
        End If
    End Sub

    Private Sub Attributi_RowChanged(ByRef sender As Object, ByVal rowtype As AppWindows.SinglePageForm.RowType) Handles MyBase.RowChanged
        ' Guards against RowChanged firing before Load has assigned intAttributi. A null Tipo or
        ' any value other than 20 disables the detail button.
        If Not intAttributi Is Nothing AndAlso Not IsDBNull(intAttributi("Tipo")) AndAlso intAttributi("Tipo") = 20 Then
            btnDettaglio.Enabled = True
        Else
            btnDettaglio.Enabled = False
        End If
    End Sub

    Private Sub internalGrid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles internalGrid.DoubleClick
        If ActivateSelectionMode Then
            ' The event is raised before hiding, so handlers still run against a visible form.
            ' Outside selection mode a double-click does nothing here.
            RaiseEvent SelectedRow(internalGrid.GetDataRow(internalGrid.FocusedRowHandle))
            Me.Hide()
        End If
    End Sub

    Private Sub frmDestinazioniConsegne_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Cancelling the close keeps the instance and its loaded data alive for the next Show or
        ' ShowForSelection.
        Me.Hide()
        e.Cancel = True
    End Sub

    Private Sub Attributi_RowValidatingError(ByVal e As AppDb.AppDbValidatingErrorEventArgs) Handles MyBase.RowValidatingError
        ' Codes 1, 2 and 3 report a missing description, type or code. Any other code shows no
        ' message.
        If e.ErrorCode = 1 Then
            MsgBox("E' necessario specificare una descrizione per l'attributo!", MsgBoxStyle.Critical)
        ElseIf e.ErrorCode = 2 Then
            MsgBox("E' necessario specificare un tipo per l'attributo!", MsgBoxStyle.Critical)
        ElseIf e.ErrorCode = 3 Then
            MsgBox("E' necessario specificare un codice per l'attributo!", MsgBoxStyle.Critical)
        End If
    End Sub

    Private Sub Attributi_RowIndexViolatedError() Handles MyBase.RowIndexViolatedError
        ' Raised when a save breaks a unique index, i.e. the attribute already exists.
        MsgBox("Atributo già esistente!", MsgBoxStyle.Critical)
    End Sub

End Class
End Namespace
