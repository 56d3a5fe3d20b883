' A maintenance form for the user table. On load, the current user's group decides the setup:
' administrators get every user, a group editor and an "Associa" drop-down button, while other
' users get a record source built with their own id and two toolbar buttons hidden. New records
' take their UserID from a counter. Deleting is split across two events: BeforeDeleteQuery saves
' the row's UserID in _UserID and refuses to delete the logged-in user, then AfterDelete uses that
' saved id to clear the user's company links.
Imports AppObject
Imports AppComponents
Imports AppDb
Imports AppDBBaseClass

Imports AppWindows

Namespace AppBase
Public Class Utenti

    Public Sub New()
        MyBase.New()

        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        'Aggiungere il codice di inizializzazione dopo la chiamata a InitializeComponent

    End Sub

    Private prvUtenti As DEUtenti
    Private prvGruppi As Gruppi
    Private UserID As Contatore
    Public AppEnv As AppEnv
    Private _UserID As Integer
    Private btnAssocia As System.Windows.Forms.ToolBarButton

    Private Sub Utenti_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The counter is loaded here, before any new-record command can run, because
        ' BeforeExecDataEntryCommand draws the next code from it.
        UserID = New Contatore(AppEnv.EnvConnGlobal.Conn, "Contatori")
        UserID.GetCounter(12)

        If AppEnv.EnvUser.UserGroup = UserGroup.Administrators Then
            prvUtenti = New DEUtenti(AppEnv.EnvConnGlobal.Conn, "Utenti", AppEnv.CodiceApplicazione)
            DataSource = prvUtenti
            AddToolBarButton(ToolBarButtonStyle.Separator, "", Nothing)
            btnAssocia = AddToolBarButton(ToolBarButtonStyle.DropDownButton, "Associa", ImageList2.Images(0))
            btnAssocia.DropDownMenu = ContextMenu1
        Else
            ' Unlike the administrator branch, the record source also receives the current user's
            ' id.
            prvUtenti = New DEUtenti(AppEnv.EnvConnGlobal.Conn, "Utenti", AppEnv.CodiceApplicazione, AppEnv.EnvUser.UserID)
            DataSource = prvUtenti
            CmdToolBar.Buttons(0).Visible = False
            CmdToolBar.Buttons(2).Visible = False
        End If

        ' Only the stored value "1" turns on hashed passwords; a missing setting defaults to an
        ' empty string and leaves HashPwd unchanged.
        If GetSetting(AppEnv.GetAppName(AppEnv.CodiceApplicazione), "Settings", "EncryptedPwd", "") = "1" Then
            prvUtenti.HashPwd = True
        End If

        ' The keys, password and other columns are hidden, so the list shows just the UserName
        ' column, captioned "Utenti".
        HideListGridColumnList("UserID,Password,GruppoID,Area,EntitaLocale")
        ListGrid.Width = 200
        ListGrid.ColumnCaption("UserName") = "Utenti"

        prvGruppi = New AppDBBaseClass.Gruppi(AppEnv.EnvConnGlobal.Conn, "Gruppi")
        prvGruppi.GetTable()
        ' The lookup shows the group name but stores Codice, which is the value written to the
        ' bound GruppoID field.
        Gruppo.Properties.LookUpData.DataSource = prvGruppi.GetDataTable
        Gruppo.Properties.PopulateColumns()
        Gruppo.Properties.LookUpData.DisplayField = "Gruppo"
        Gruppo.Properties.LookUpData.KeyField = "Codice"

        BindComponent(txtCodice, "EditValue", "UserID", True)
        BindComponent(txtUtente, "Text", "UserName")
        BindComponent(txtPwd, "Text", "Password")
        ' Non-administrators bind the group with the same extra True argument that is used for the
        ' code field.
        If AppEnv.EnvUser.UserGroup = UserGroup.Administrators Then
            BindComponent(Gruppo, "EditValue", "GruppoID")
        Else
            BindComponent(Gruppo, "EditValue", "GruppoID", True)
        End If

    End Sub

    Private Sub Utenti_RowValidatingError(ByVal e As AppDb.AppDbValidatingErrorEventArgs) Handles MyBase.RowValidatingError
        ' Error codes 1 to 3 map to an empty user, password or group field; any other code raises
        ' no message.
        Select Case e.ErrorCode
            Case 1
                MsgBox("Il campo [Utente] non può contenere valori nulli.", MsgBoxStyle.OkOnly)
            Case 2
                MsgBox("Il campo [Password] non può contenere valori nulli.", MsgBoxStyle.OkOnly)
            Case 3
                MsgBox("Il campo [Gruppo] non può contenere valori nulli.", MsgBoxStyle.OkOnly)
        End Select
    End Sub

    Private Sub Utenti_BeforeExecDataEntryCommand() Handles MyBase.BeforeExecDataEntryCommand
        If DataEntryStatus = AppWindows.SinglePageForm.Operation.NEW_RECORD And OperationSelected = AppWindows.SinglePageForm.Operation.NEW_RECORD Then
            ' The code is taken from the counter only on the step from browsing to a new record
            ' (the base form has already entered new-record mode when it raises this event), so
            ' other commands never draw a value from it.
            prvUtenti.DefaultValues("UserID") = UserID.GetCounterValue(1)
        End If
    End Sub

    Private Sub Utenti_BeforeUpdate(ByRef Cancel As Boolean) Handles MyBase.BeforeUpdate

    End Sub

    Private Sub Utenti_BeforeDeleteQuery(ByRef Cancel As Boolean) Handles MyBase.BeforeDeleteQuery
        ' The id is kept in a field because AfterDelete runs after the row is removed and can no
        ' longer read it from prvUtenti.
        _UserID = prvUtenti.Item("UserID")
        ' Setting Cancel stops the delete when the selected row is the logged-in user.
        If AppEnv.EnvUser.UserID = prvUtenti.Item("UserID") Then
            MsgBox("Non è possibile cancellare l'utente corrente.")
            Cancel = True
        End If
    End Sub
    Private Sub Utenti_AfterExecDataEntryCommand() Handles MyBase.AfterExecDataEntryCommand

    End Sub

    Private Sub Utenti_AfterDelete(ByVal Cancel As Boolean) Handles MyBase.AfterDelete
        Dim oCmd As AppDbCommand
        ' The command uses the global connection and its provider type, so the link rows are
        ' removed on the same database as the user table. The Cancel argument is not checked.
        oCmd = New AppDbCommand(AppEnv.EnvConnGlobal.Conn.ProviderType)
        oCmd.Connection = AppEnv.EnvConnGlobal.Conn
        oCmd.CommandText = "DELETE FROM UtentiAziende WHERE UserID = " & _UserID.ToString
        oCmd.ExecuteNonQuery()
    End Sub

    Private Sub Utenti_CustomButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles MyBase.CustomButtonClick
        ' Only the association button is handled; clicks on other custom buttons do nothing here.
        If e.Button.Equals(btnAssocia) Then
            ' The checked state of MenuItem1 decides which dialog opens: structures when it is
            ' checked, companies when it is not.
            If MenuItem1.Checked Then
                ' A GruppoID of 0 stands for the administrators group, according to the message,
                ' so no association dialog is opened for it.
                If prvUtenti.Item("GruppoID") = 0 Then
                    MsgBox("Gli utenti del gruppo Administrators hanno già tutte le strutture associate.", MsgBoxStyle.Information)
                    Exit Sub
                End If
                Dim frmUtentiStrutture As New UtentiStrutture
                frmUtentiStrutture.AppEnv = AppEnv
                frmUtentiStrutture.UserID = prvUtenti.Item("UserID")
                frmUtentiStrutture.UserName = CType(prvUtenti.Item("UserName"), String)
                frmUtentiStrutture.ShowDialog()
            Else
                If prvUtenti.Item("GruppoID") = 0 Then
                    MsgBox("Gli utenti del gruppo Administrators hanno già tutte le aziende associate.", MsgBoxStyle.Information)
                    Exit Sub
                End If
                Dim frmUtentiAziende As New UtentiAziende
                frmUtentiAziende.AppEnv = AppEnv
                frmUtentiAziende.UserID = prvUtenti.Item("UserID")
                frmUtentiAziende.UserName = CType(prvUtenti.Item("UserName"), String)
                frmUtentiAziende.ShowDialog()
            End If
        End If
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        ' DefaultItem follows Checked, so the menu item is highlighted exactly while the
        ' structures mode is active.
        MenuItem1.Checked = Not MenuItem1.Checked
        MenuItem1.DefaultItem = MenuItem1.Checked
    End Sub


End Class
End Namespace
