' Edits the columns of one template for one account line, read from and written to
' "StampaTemplateColonne" through the SinglePageForm base, which shows a list grid and binds
' editors to the current row. The caller sets TemplateID, Conto, Sottoconto, DescConto and AppEnv
' before the form loads, since Load uses them to filter rows, give new rows their keys and open
' connections. Load fills the lookups from fixed lists and from the TipoBilancio and Stili tables,
' then binds the editors. The Bordo field packs four sides into bits. ImpostaBordo reads it into
' four check boxes when the row changes or after a data-entry command, and each box's Validated
' handler writes its side back through ScriviBordo.
#Region " Imports "

Imports AppObject
Imports AppDB
Imports AppDBBaseClass
Imports AppComponents
Imports AppWindows
Imports DorleMex.Utils
Imports DorleMex.XtraEditors
Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Threading

#End Region

Namespace AppBase
Partial Public Class TemplateColonne
    Inherits AppWindows.SinglePageForm

#Region " Form Designer "

    ''' <summary>
    ''' Set by the caller before the form is shown; Load uses it both as the Codice filter and as
    ''' the Codice default for new rows.
    ''' </summary>
    Public TemplateID As Integer
    ''' <summary>
    ''' Left at "_@" unless the caller assigns an account, in which case Load also builds the
    ''' caption from Conto, Sottoconto and DescConto.
    ''' </summary>
    Public Conto As String = "_@"
    Public Sottoconto As String = "_@"
    Public DescConto As String = ""
    Public AppEnv As AppObject.AppEnv

    Private prvTemplateColonne As AppDBBaseClass.LayoutColonne
    ''' <summary>
    ''' ElencoTipoContenuto, ElencoDivisa, ElencoPeriodo and ElencoAllineamento are filled in Load
    ''' with ValueDescriptionItem entries and passed to SetLookUp, which shows Description and
    ''' stores StoreValue.
    ''' </summary>
    Private ElencoTipoContenuto As New ArrayList
    Private ElencoDivisa As New ArrayList
    Private ElencoPeriodo As New ArrayList
    Private ElencoTipoBilancio As New ArrayList
    Private ElencoAllineamento As New ArrayList


    ''' <summary>
    ''' Builds the resource manager and sets the UI culture before InitializeComponent, so the
    ''' culture is in place when resources are read from here on.
    ''' </summary>
    Public Sub New(ByRef Language As String)
        MyBase.New(Language)

        ' Installazione della lingua.
        ResourceMgr = New System.Resources.ResourceManager( _
            "AppBase._TemplateColonne", _
            System.Reflection.Assembly.GetExecutingAssembly())
        ' With Nothing the thread keeps its current UI culture.
        If Not Language Is Nothing Then
            ' A culture name that CultureInfo rejects throws here; the message is shown and the
            ' thread keeps its previous culture.
            Try
                System.Threading.Thread.CurrentThread.CurrentUICulture = _
                    New System.Globalization.CultureInfo(Language)
            Catch
                MessageBox.Show("The language you have selected is not avaiable!" & _
                                vbCrLf & "The application will use the default language", _
                                "Application message", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
    End Sub

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    Protected Overrides Overloads Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub



    Private Sub TemplateColonne_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The columns of one template for one line of the structure; "_@" in Conto and Sottoconto
        ' stands for the template's default columns.
        prvTemplateColonne = New AppDBBaseClass.LayoutColonne(AppEnv.EnvConnGlobal.Conn, "StampaTemplateColonne")
        ' The three "?" placeholders are filled in order by Param(0), Param(1) and Param(2).
        prvTemplateColonne.WhereString = "Codice = ? AND Conto = ? AND Sottoconto = ?"
        prvTemplateColonne.Param(0) = TemplateID
        prvTemplateColonne.Param(1) = Conto
        prvTemplateColonne.Param(2) = Sottoconto
        ' Rows come back sorted by Posizione, which is the order of the columns.
        prvTemplateColonne.OrderFieldsList = "Posizione"
        ' New rows get the same Codice, Conto and Sottoconto, so they stay inside the filter set
        ' above.
        prvTemplateColonne.DefaultValues("Codice") = TemplateID
        prvTemplateColonne.DefaultValues("Conto") = Conto
        prvTemplateColonne.DefaultValues("Sottoconto") = Sottoconto
        ' The list shows each column as its caption followed by its position.
        prvTemplateColonne.GetTableSchema()
        prvTemplateColonne.AddColumns(ResourceMgr.GetObject("DescColonna"))
        DataSource = prvTemplateColonne
        ' These fields stay out of the grid; Posizione, TipoContenuto and the other edited fields
        ' are shown through the bound editors below.
        HideListGridColumnList("Codice,Conto,Sottoconto,Posizione,TipoContenuto,NoContenuto,TipoBilancio,Divisa,Periodo,Bordo,Stile,Allineamento")
        ListGrid.ColumnCaption("Descrizione") = ResourceMgr.GetObject("ColDescrizione")

        If Conto = "_@" Then
            LSDescConto.Text = ResourceMgr.GetObject("ColonnePredefinite")
        Else
            LSDescConto.Text = Conto & " " & Sottoconto & " - " & DescConto
        End If

        ' Entries show in the dropdown in the order they are added.
        ElencoTipoContenuto.Add(New ValueDescriptionItem(CInt(TemplateTipoContenuto.Null), ResourceMgr.GetObject("TipoContenutoNull")))
        ElencoTipoContenuto.Add(New ValueDescriptionItem(CInt(TemplateTipoContenuto.Importo), ResourceMgr.GetObject("TipoContenutoImporto")))
        ElencoTipoContenuto.Add(New ValueDescriptionItem(CInt(TemplateTipoContenuto.Descrizione), ResourceMgr.GetObject("TipoContenutoDescrizione")))
        ElencoTipoContenuto.Add(New ValueDescriptionItem(CInt(TemplateTipoContenuto.Percentuale), ResourceMgr.GetObject("TipoContenutoPercentuale")))
        ElencoTipoContenuto.Add(New ValueDescriptionItem(CInt(TemplateTipoContenuto.Conto), ResourceMgr.GetObject("TipoContenutoConto")))
        ElencoTipoContenuto.Add(New ValueDescriptionItem(CInt(TemplateTipoContenuto.Sottoconto), ResourceMgr.GetObject("TipoContenutoSottoconto")))
        ' 1 is the first currency of the balance, 2 the second one.
        ElencoDivisa.Add(New ValueDescriptionItem(1, ResourceMgr.GetObject("DivisaPrima")))
        ElencoDivisa.Add(New ValueDescriptionItem(2, ResourceMgr.GetObject("DivisaSeconda")))
        ' A, B and C are the three working periods of the user.
        ElencoPeriodo.Add(New ValueDescriptionItem("A", ResourceMgr.GetObject("PeriodoA")))
        ElencoPeriodo.Add(New ValueDescriptionItem("B", ResourceMgr.GetObject("PeriodoB")))
        ElencoPeriodo.Add(New ValueDescriptionItem("C", ResourceMgr.GetObject("PeriodoC")))
        ' The same alignment codes as the cells of the tables.
        ElencoAllineamento.Add(New ValueDescriptionItem(DBNull.Value, ResourceMgr.GetObject("NonDefinito")))
        ' Codes are listed in visual order left, centre, right, so the stored values run 1, 3, 2.
        ElencoAllineamento.Add(New ValueDescriptionItem(1S, ResourceMgr.GetObject("AllineamentoSinistra")))
        ElencoAllineamento.Add(New ValueDescriptionItem(3S, ResourceMgr.GetObject("AllineamentoCentro")))
        ElencoAllineamento.Add(New ValueDescriptionItem(2S, ResourceMgr.GetObject("AllineamentoDestra")))

        SetLookUp(TipoContenuto, ElencoTipoContenuto, "Description", "StoreValue")
        SetLookUp(Divisa, ElencoDivisa, "Description", "StoreValue")
        SetLookUp(Periodo, ElencoPeriodo, "Description", "StoreValue")
        SetLookUp(Allineamento, ElencoAllineamento, "Description", "StoreValue")
        Allineamento.Properties.NullString = ResourceMgr.GetObject("NonDefinito")

        ' The lookup shows Descrizione and stores Codice; the TabellaGlobale field is hidden from
        ' the dropdown.
        prvTipoBilancio = New AppDBBaseClass.TipoBilancio(AppEnv.EnvConnGlobal.Conn, "TipoBilancio")
        prvTipoBilancio.GetTable()
        SetLookUp(TipoBilancio, prvTipoBilancio.GetDataTable, "Descrizione", "Codice")
        TipoBilancio.Properties.LookUpData.ListFields("TabellaGlobale").Visible = False

        prvStili = New AppDBBaseClass.Stili(AppEnv.EnvConnGlobal.Conn, "Stili")
        ' Only Codice and Nome are read, which is all the Stile lookup needs.
        prvStili.FieldsNameList = "Codice,Nome"
        prvStili.GetTable()
        SetLookUp(Stile, prvStili.GetDataTable, "Nome", "Codice")

        BindComponent(Posizione, "EditValue", "Posizione")
        BindComponent(TipoContenuto, "EditValue", "TipoContenuto")
        BindComponent(NoContenuto, "EditValue", "NoContenuto")
        BindComponent(TipoBilancio, "EditValue", "TipoBilancio")
        BindComponent(Periodo, "EditValue", "Periodo")
        BindComponent(Divisa, "EditValue", "Divisa")
        BindComponent(Stile, "EditValue", "Stile")
        BindComponent(Allineamento, "EditValue", "Allineamento")
        ' The four sides are kept together in Bordo: the check boxes show it and write it back
        ' while a column is edited.
        ImpostaBordo(False)
    End Sub

    ''' <summary>
    ''' PopulateColumns builds the dropdown columns from the fields of Elenco, so KeyField must be
    ''' one of them before it can be hidden on the last line.
    ''' </summary>
    Private Sub SetLookUp(ByVal Edit As DorleMex.XtraEditors.LookUpEdit, ByVal Elenco As Object, ByVal DisplayField As String, ByVal KeyField As String)
        With Edit.Properties
            .LookUpData.DataSource = Elenco
            .PopulateColumns()
            .LookUpData.DisplayField = DisplayField
            .LookUpData.KeyField = KeyField
            .LookUpData.ListFields(KeyField).Visible = False
        End With
    End Sub

    ''' <summary>
    ''' Navigating to another row reloads the four boxes and makes them read-only again.
    ''' </summary>
    Private Sub TemplateColonne_RowChanged(ByRef sender As Object, ByVal rowtype As AppWindows.SinglePageForm.RowType) Handles MyBase.RowChanged
        ImpostaBordo(False)
    End Sub

    Private Sub TemplateColonne_RowIndexViolatedError() Handles MyBase.RowIndexViolatedError
        MsgBox("Esiste già una colonna in questa posizione.", MsgBoxStyle.Critical)
    End Sub

    ''' <summary>
    ''' The boxes become editable only while a record is being added or modified; after any other
    ''' command they are read-only.
    ''' </summary>
    Private Sub TemplateColonne_AfterExecDataEntryCommand() Handles MyBase.AfterExecDataEntryCommand
        ImpostaBordo(DataEntryStatus = AppWindows.SinglePageForm.Operation.NEW_RECORD Or DataEntryStatus = AppWindows.SinglePageForm.Operation.MODIFY_RECORD)
    End Sub

    ''' <summary>
    ''' Each side of Bordo uses two bits: the high one (4096, 8192, 16384, 32768 for top, left,
    ''' bottom, right) says the side is set, the low one (1, 2, 4, 8) that it is drawn. An unset
    ''' side shows grayed.
    ''' </summary>
    Private Sub ImpostaBordo(ByVal Modifica As Boolean)
        Dim Bordo As Integer = 0
        Dim Lato As DorleMex.XtraEditors.CheckEdit
        ' Read-only is set before the early exits, so the boxes are locked even when there is no
        ' row to show.
        For Each Lato In New DorleMex.XtraEditors.CheckEdit() {BordoLatoUp, BordoLatoDw, BordoLatoSx, BordoLatoDx}
            Lato.Properties.ReadOnly = Not Modifica
        Next
        ' No table or no current row leaves the boxes as they were.
        If prvTemplateColonne Is Nothing OrElse prvTemplateColonne.GetCurrentRow Is Nothing Then Exit Sub
        ' A deleted row's values can't be read as current, so the boxes are left unchanged.
        If prvTemplateColonne.GetCurrentRow.RowState = DataRowState.Deleted Then Exit Sub
        ' A null Bordo counts as 0, so every side shows grayed.
        If Not IsDBNull(prvTemplateColonne.Item("Bordo")) Then Bordo = prvTemplateColonne.Item("Bordo")
        ' For Bordo = 12289 (4096 + 8192 + 1): top is set and drawn, giving "T"; left is set with
        ' bit 2 clear, giving "F"; bottom and right are unset, giving DBNull.
        BordoLatoUp.EditValue = LatoBordo(Bordo, 1, 4096)
        BordoLatoSx.EditValue = LatoBordo(Bordo, 2, 8192)
        BordoLatoDw.EditValue = LatoBordo(Bordo, 4, 16384)
        BordoLatoDx.EditValue = LatoBordo(Bordo, 8, 32768)
    End Sub

    ''' <summary>
    ''' Returns one of three states: DBNull when the set bit is clear, whatever the drawn bit;
    ''' otherwise "T" or "F" from the drawn bit.
    ''' </summary>
    Private Function LatoBordo(ByVal Bordo As Integer, ByVal Disegnato As Integer, ByVal Impostato As Integer) As Object
        If (Bordo And Impostato) = 0 Then Return DBNull.Value
        If (Bordo And Disegnato) <> 0 Then Return "T"
        Return "F"
    End Function

    ''' <summary>
    ''' Empty clears both bits of the side, "T" sets both, "F" sets only the high one.
    ''' </summary>
    Private Sub ScriviBordo(ByVal Lato As DorleMex.XtraEditors.CheckEdit, ByVal Disegnato As Integer, ByVal Impostato As Integer)
        Dim Bordo As Integer
        ' A read-only box is skipped, so Validated outside editing leaves the row untouched.
        If Lato.Properties.ReadOnly Then Exit Sub
        If IsDBNull(prvTemplateColonne.Item("Bordo")) Then
            Bordo = 0
        Else
            Bordo = prvTemplateColonne.Item("Bordo")
        End If
        ' Nothing is handled like DBNull, clearing the side.
        If IsDBNull(Lato.EditValue) OrElse Lato.EditValue Is Nothing Then
            ' With Bordo = 12289, clearing the top gives 12289 And Not 4097 = 8192.
            prvTemplateColonne.Item("Bordo") = Bordo And Not (Disegnato Or Impostato)
        ElseIf Lato.EditValue = "T" Then
            prvTemplateColonne.Item("Bordo") = Bordo Or Disegnato Or Impostato
        Else
            ' With Bordo = 12289, setting the top to "F" gives (12289 Or 4096) And Not 1 = 12288:
            ' the side stays set but not drawn.
            prvTemplateColonne.Item("Bordo") = (Bordo Or Impostato) And Not Disegnato
        End If
    End Sub

    'La checkbox deve reagire all'evento validate anzichè checkchange
    Private Sub BordoLatoUp_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles BordoLatoUp.Validated
        ' Each bit pair must match the one ImpostaBordo uses for the same box, or a side would be
        ' read from one pair and written to another.
        ScriviBordo(BordoLatoUp, 1, 4096)
    End Sub

    Private Sub BordoLatoSx_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles BordoLatoSx.Validated
        ScriviBordo(BordoLatoSx, 2, 8192)
    End Sub

    Private Sub BordoLatoDw_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles BordoLatoDw.Validated
        ScriviBordo(BordoLatoDw, 4, 16384)
    End Sub

    Private Sub BordoLatoDx_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles BordoLatoDx.Validated
        ScriviBordo(BordoLatoDx, 8, 32768)
    End Sub

    Private prvStili As AppDBBaseClass.Stili
    Private prvTipoBilancio As AppDBBaseClass.TipoBilancio
    ''' <summary>
    ''' Created in the constructor and used in Load for every caption and lookup text.
    ''' </summary>
    Private ResourceMgr As System.Resources.ResourceManager
    Private components As System.ComponentModel.IContainer
    Public WithEvents Label6 As System.Windows.Forms.Label
#End Region

End Class
End Namespace
