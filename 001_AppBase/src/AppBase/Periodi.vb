' Manages accounting periods in a form that binds month, year and end-date editors to a Periodi
' data object loaded for one period ID. A lookup of period letters drives the form: picking a
' letter reloads the data for that letter's ID, adjusts whether the end date can be edited, and
' enables the added toolbar button only for D and E. That button opens a zoom dialog over the
' period list, and the row picked there is stored as the D or E period before the data and the
' form state are refreshed through the same change handler.
Imports AppObject
Imports AppDb
Imports AppDBBaseClass
Imports AppWindows

Namespace AppBase
    Public Class Periodi

        ''' <summary>
        ''' Data source of the form; its first parameter is replaced with the ID of the chosen
        ''' letter before each GetTable call.
        ''' </summary>
        Private prvPeriodi As AppDBBaseClass.Periodi
        ''' <summary>
        ''' Holds the five letter codes A to E, shown in LookUpPeriodi with the letter hidden and
        ''' the description visible.
        ''' </summary>
        Private ElencoPeriodi As New ArrayList()
        ''' <summary>
        ''' Created in Load, so the click handler can recognise it by reference among the custom
        ''' toolbar buttons.
        ''' </summary>
        Private btnPeriodi As ToolBarButton

        ''' <summary>
        ''' Must be assigned before the form loads, because Load and every handler read it without a
        ''' check.
        ''' </summary>
        Public AppEnv As AppObject.AppEnv

        ''' <summary>
        ''' Declared WithEvents so its SelectedRow event reaches currZoom_SelectedRow; a new
        ''' instance is made on each button click.
        ''' </summary>
        Private WithEvents currZoom As ZoomForm

        Public Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

        End Sub

        Private Sub Periodi_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

            'Utilizzo Toolbar secondaria
            CmdToolBar.Buttons(0).Visible = False
            CmdToolBar.Buttons(2).Visible = False

            ' Hides two of the standard toolbar buttons and adds the period-selection button.
            btnPeriodi = Me.AddToolBarButton(ToolBarButtonStyle.PushButton, "Seleziona Periodo", ImageList2.Images(11))

            ' GetPeriodo runs before PeriodoID is read, so the first load uses the current period;
            ' the table is reloaded later once the lookup gets its initial value.
            AppEnv.EnvPeriodi.GetPeriodo()
            prvPeriodi = New AppDBBaseClass.Periodi(AppEnv.EnvConnGlobal.Conn, "Periodi", AppEnv.EnvPeriodi.PeriodoID, 0)

            DataSource = prvPeriodi

            ShowListGrid = False

            Me.BindComponent(Mese, "EditValue", "Mese", True)
            Me.BindComponent(Anno, "EditValue", "Esercizio", True)
            Me.BindComponent(DataFine, "EditValue", "DataFine")

            ' Month names come in the user's language; StoreValue is the stored key and stays
            ' hidden, while Description is shown under the caption "Mese".
            Mese.Properties.LookUpData.DataSource = AppEnv.EnvPeriodi.NomeMesi(AppEnv.EnvLanguage)
            Mese.Properties.PopulateColumns()
            Mese.Properties.LookUpData.DisplayField = "Description"
            Mese.Properties.LookUpData.KeyField = "StoreValue"
            Mese.Properties.LookUpData.ListFields("StoreValue").Visible = False
            Mese.Properties.LookUpData.ListFields("Description").Caption = "Mese"
            Mese.Properties.NullString = ""

            ElencoPeriodi.Add(New ValueDescriptionItem("A", "Periodo A"))
            ElencoPeriodi.Add(New ValueDescriptionItem("B", "Periodo B"))
            ElencoPeriodi.Add(New ValueDescriptionItem("C", "Periodo C"))

            ElencoPeriodi.Add(New ValueDescriptionItem("D", "Periodo D"))
            ElencoPeriodi.Add(New ValueDescriptionItem("E", "Periodo E"))

            LookUpPeriodi.Properties.LookUpData.DataSource = ElencoPeriodi
            LookUpPeriodi.Properties.PopulateColumns()
            LookUpPeriodi.Properties.LookUpData.DisplayField = "Description"
            LookUpPeriodi.Properties.LookUpData.KeyField = "StoreValue"
            LookUpPeriodi.Properties.LookUpData.ListFields("StoreValue").Visible = False
            LookUpPeriodi.Properties.LookUpData.ListFields("Description").Caption = "Periodo"

            ' Setting the value raises EditValueChanged, which reloads the data for period A and
            ' disables btnPeriodi because A is not D or E.
            LookUpPeriodi.EditValue = "A"

        End Sub

        Private Sub LookUpPeriodi_EditValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LookUpPeriodi.EditValueChanged
            Dim i As Integer

            ' A cleared lookup leaves the data and the form state unchanged.
            If Not sender.editvalue = Nothing Then

                prvPeriodi.Param(0) = AppEnv.EnvPeriodi.PeriodoID(sender.editvalue)
                prvPeriodi.GetTable()

                ' With a new record, the end date stays read-only and its buttons disabled until
                ' the grid holds rows; with RowCount 0 ReadOnly is True and every button is off,
                ' with RowCount 3 both are reversed.
                If DataEntryStatus = Operation.NEW_RECORD Then
                    ' DataFine se aperta bloccata per l'immissione fino a che non aggiungo la lista
                    DataFine.Properties.ReadOnly = ListGrid.GridView2.RowCount <= 0
                    With DataFine.Properties.Buttons
                        For i = 0 To .Count - 1
                            .Item(i).Enabled = (ListGrid.GridView2.RowCount > 0)
                        Next
                    End With
                Else
                    RefreshWindowState()            ' Reimposta lo stato delle maschere in funzione dello stato e dei permessi/ruoli utente
                End If

                ' Only D and E can be reassigned through the zoom dialog, so the button is enabled
                ' for those two letters alone.
                Select Case sender.editvalue
                    Case "D", "E"
                        btnPeriodi.Enabled = True
                    Case Else
                        btnPeriodi.Enabled = False
                End Select

            End If

        End Sub

        ''' <summary>
        ''' Overridable so derived forms can extend it; it reacts only to btnPeriodi and ignores
        ''' every other custom button.
        ''' </summary>
        Protected Overridable Sub Periodi_CustomButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles MyBase.CustomButtonClick

            If e.Button.Equals(btnPeriodi) Then

                currZoom = New ZoomForm
                currZoom.Text = "Seleziona Periodo"
                currZoom.ZoomName = "Periodi"
                currZoom.Connection = AppEnv.EnvConnGlobal.Conn
                currZoom.ViewDef = "Periodi"
                currZoom.VisibleColumnList = "Codice,Esercizio,Mese,DataFine"
                ' Codice stays in the zoom's column list but is hidden from view by its negative
                ' index.
                currZoom.ZoomGrid.MasterView.Columns("Codice").VisibleIndex = -1
                currZoom.ZoomGrid.LookUpEdit_Interno.Properties.LookUpData.DataSource = AppEnv.EnvPeriodi.NomeMesi(AppEnv.EnvLanguage)
                currZoom.ZoomGrid.LookUpEdit_Interno.Properties.PopulateColumns()
                currZoom.ZoomGrid.LookUpEdit_Interno.Properties.LookUpData.DisplayField = "Description"
                currZoom.ZoomGrid.LookUpEdit_Interno.Properties.LookUpData.KeyField = "StoreValue"
                currZoom.ZoomGrid.LookUpEdit_Interno.Properties.NullString = "(Nessuno)"

                ' The month column shows names through the lookup editor instead of raw month
                ' values.
                currZoom.ZoomGrid.MasterView.Columns("Mese").ColumnEdit = currZoom.ZoomGrid.LookUpEdit_Interno

                ' A style is created only when the column has none, so the alignment set right
                ' after always has a style object to act on.
                If currZoom.ZoomGrid.MasterView.Columns("Mese").Style Is Nothing Then
                    Dim gridStyle As DorleMex.Utils.ViewStyle
                    gridStyle = currZoom.ZoomGrid.ListDataGrid.Styles.Add("Mese", "")
                    gridStyle.Options = DorleMex.Utils.StyleOptions.UseHorzAlignment
                    currZoom.ZoomGrid.MasterView.Columns("Mese").StyleName = gridStyle.StyleName
                End If

                currZoom.ZoomGrid.MasterView.Columns("Mese").Style.HAlignment = DorleMex.Utils.HorzAlignment.Near

                If currZoom.ZoomGrid.MasterView.Columns("Esercizio").Style Is Nothing Then
                    Dim gridStyle As DorleMex.Utils.ViewStyle
                    gridStyle = currZoom.ZoomGrid.ListDataGrid.Styles.Add("Esercizio", "")
                    gridStyle.Options = DorleMex.Utils.StyleOptions.UseHorzAlignment
                    currZoom.ZoomGrid.MasterView.Columns("Esercizio").StyleName = gridStyle.StyleName
                End If

                currZoom.ZoomGrid.MasterView.Columns("Esercizio").Style.HAlignment = DorleMex.Utils.HorzAlignment.Near

                ' ShowDialog blocks until the zoom closes, and selecting a row raises SelectedRow
                ' while the dialog is still open; the form is disposed once it closes.
                currZoom.ShowDialog()
                currZoom.Dispose()

            End If

        End Sub

        Private Sub currZoom_SelectedRow(ByVal RowSelected As System.Data.DataRow) Handles currZoom.SelectedRow

            If Not LookUpPeriodi.EditValue = Nothing Then
                Select Case LookUpPeriodi.EditValue
                    Case "D"
                        ' Passes the third and fourth fields of the selected row as the new D
                        ' period.
                        AppEnv.EnvPeriodi.SetPeriodo(EnvPeriodo.PeriodoD, RowSelected(2), RowSelected(3))  ' Anno e mese di RowSelected
                        ' User configuration is saved only while the global connection is open and
                        ' the login state is not AppClose.
                        If AppEnv.EnvConnGlobal.EnvConnState = ConnectionState.Open And Not AppEnv.EnvLogin.LoginState = EnvLoginState.AppClose Then
                            AppEnv.EnvUser.SetUserConfig(AppEnv.CodiceApplicazione, AppEnv.EnvLogin.LoginState)
                        End If
                    Case "E"
                        AppEnv.EnvPeriodi.SetPeriodo(EnvPeriodo.PeriodoE, RowSelected(2), RowSelected(3))  ' Anno e mese di RowSelected
                        If AppEnv.EnvConnGlobal.EnvConnState = ConnectionState.Open And Not AppEnv.EnvLogin.LoginState = EnvLoginState.AppClose Then
                            AppEnv.EnvUser.SetUserConfig(AppEnv.CodiceApplicazione, AppEnv.EnvLogin.LoginState)
                        End If
                End Select

                ' After storing the period, the table is reloaded and the change handler is run
                ' again so editability and the button state match the current letter.
                prvPeriodi.GetTable()
                LookUpPeriodi_EditValueChanged(LookUpPeriodi, New System.EventArgs())
            End If

        End Sub
    End Class
End Namespace
