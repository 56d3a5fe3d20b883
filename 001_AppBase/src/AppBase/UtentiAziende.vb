Imports AppDb

Namespace AppBase
''' <summary>
''' Lets one user's companies be assigned (UtentiAziende), as UtentiStrutture does for the structures: the left grid
''' lists the companies not assigned (DEAziendeUtente), the right those assigned (DEUtentiAziende). AppEnv and UserID
''' must be set before the form is shown, because Load reads them.
''' </summary>
Public Class UtentiAziende
    Inherits System.Windows.Forms.Form

    Public AppEnv As AppObject.AppEnv
    Public UserID As Integer
    Public UserName As String = ""

    Private prvUtentiAziende As DEUtentiAziende
    Private prvAziendeUtente As DEAziendeUtente

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub UtentiAziende_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Text = "Utenti Aziende" & IIf(UserName = "", "", " - " & UserName)

        prvAziendeUtente = New DEAziendeUtente(AppEnv.EnvConnGlobal.Conn, "Aziende", UserID)
        prvAziendeUtente.FieldsNameList = "Codice,CodAzienda,RagioneSociale"
        prvAziendeUtente.GetTable()
        GridControl1.DataSource = prvAziendeUtente.GetDataTable

        prvUtentiAziende = New DEUtentiAziende(AppEnv.EnvConnGlobal.Conn, "Aziende", UserID)
        prvUtentiAziende.FieldsNameList = "Codice,CodAzienda,RagioneSociale"
        prvUtentiAziende.GetTable()
        GridControl2.DataSource = prvUtentiAziende.GetDataTable

        Colonne()

    End Sub

    ''' <summary>
    ''' Column 0 is Codice, the first name in FieldsNameList: hidden, but the move buttons read it as the key.
    ''' </summary>
    Private Sub Colonne()
        For Each Vista As DevExpress.XtraGrid.Views.Grid.GridView In New DevExpress.XtraGrid.Views.Grid.GridView() {GridView1, GridView2}
            Vista.GridControl.MainView.PopulateColumns()
            Vista.Columns(0).VisibleIndex = -1
            Vista.Columns("CodAzienda").Width = 60
            Vista.Columns("CodAzienda").Caption = "Codice"
            Vista.Columns("RagioneSociale").Caption = "Azienda"
        Next
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If GridView1.RowCount <= 0 Then Return
        prvUtentiAziende.AddAzienda(GridView1.GetDataRow(GridView1.FocusedRowHandle)("Codice"))
        prvAziendeUtente.GetTable()
        prvUtentiAziende.GetTable()
        Colonne()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If GridView2.RowCount <= 0 Then Return
        prvUtentiAziende.RemoveAzienda(GridView2.GetDataRow(GridView2.FocusedRowHandle)("Codice"))
        prvAziendeUtente.GetTable()
        prvUtentiAziende.GetTable()
        Colonne()
    End Sub

End Class
End Namespace
