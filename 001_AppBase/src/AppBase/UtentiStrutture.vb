' Lets a user move structures between two grids, each filled by its own data object with the same
' UserID and the "Strutture" argument. AppEnv and UserID must be set before the form is shown,
' because the Load handler opens both objects on AppEnv's global connection. The add and remove
' buttons change the link through prvUtentiStrutture, then reload both tables so the grids show
' the new state.
Option Strict Off
Option Explicit On
Imports AppDb

Namespace AppBase
Public Class UtentiStrutture
    Inherits System.Windows.Forms.Form

    Public AppEnv As AppObject.AppEnv
    ''' <summary>
    ''' Passed to both data objects as the user key; UserName only adds a suffix to the caption.
    ''' </summary>
    Public UserID As Integer
    Public UserName As String = ""

    Private prvUtentiStrutture As DEUtentiStrutture
    Private prvStruttureUtente As DEStruttureUtente


#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

    Private Sub Utenti_Aziende_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Text = "Utenti Strutture" & IIf(UserName = "", "", " - " & UserName)

        prvStruttureUtente = New DEStruttureUtente(AppEnv.EnvConnGlobal.Conn, "Strutture", UserID)
        prvStruttureUtente.FieldsNameList = "Codice,CodStruttura,DescStruttura"
        prvStruttureUtente.GetTable()
        GridControl1.DataSource = prvStruttureUtente.GetDataTable
        GridControl1.MainView.PopulateColumns()
        ' Column 0 is Codice, the first name in FieldsNameList; hiding it keeps the key in each
        ' row for the buttons without showing it.
        GridView1.Columns(0).VisibleIndex = -1

        prvUtentiStrutture = New DEUtentiStrutture(AppEnv.EnvConnGlobal.Conn, "Strutture", UserID)
        prvUtentiStrutture.FieldsNameList = "Codice,CodStruttura,DescStruttura"
        prvUtentiStrutture.GetTable()
        GridControl2.DataSource = prvUtentiStrutture.GetDataTable
        GridControl2.MainView.PopulateColumns()
        GridView2.Columns(0).VisibleIndex = -1

        GridView1.Columns("CodStruttura").Width = 60
        GridView1.Columns("CodStruttura").Caption = "Codice"
        GridView1.Columns("DescStruttura").Caption = "Struttura"

        GridView2.Columns("CodStruttura").Width = 60
        GridView2.Columns("CodStruttura").Caption = "Codice"
        GridView2.Columns("DescStruttura").Caption = "Struttura"

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' With no rows there is no focused row to read, so the click does nothing.
        If GridView1.RowCount <= 0 Then Return
        prvUtentiStrutture.AddStruttura(GridView1.GetDataRow(GridView1.FocusedRowHandle)("Codice"))
        ' PopulateColumns rebuilds the columns, which brings Codice back, so it is hidden again
        ' after each reload.
        prvStruttureUtente.GetTable()
        GridControl1.MainView.PopulateColumns()
        GridView1.Columns(0).VisibleIndex = -1
        prvUtentiStrutture.GetTable()
        GridControl2.MainView.PopulateColumns()
        GridView2.Columns(0).VisibleIndex = -1
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If GridView2.RowCount <= 0 Then Return
        ' Uses the hidden Codice of the focused row in the second grid, as Button4 does with the
        ' first.
        prvUtentiStrutture.RemoveStruttura(GridView2.GetDataRow(GridView2.FocusedRowHandle)("Codice"))
        prvStruttureUtente.GetTable()
        GridControl1.MainView.PopulateColumns()
        GridView1.Columns(0).VisibleIndex = -1
        prvUtentiStrutture.GetTable()
        GridControl2.MainView.PopulateColumns()
        GridView2.Columns(0).VisibleIndex = -1
    End Sub


End Class
End Namespace
