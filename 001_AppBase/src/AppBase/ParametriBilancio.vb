' The form lists the companies as records of DEParametriBilancio and edits the parameter set of
' the selected one. Its lookups are filled from structures, currencies and a fixed list of
' rounding types. A company with no set yet gets one in BeforeExecDataEntryCommand, with a code
' from the global counter and default values. AfterUpdate then links the saved set to the company
' in Aziende_ParametriBilancio. Validation errors raised by the data object are shown as messages
' by their code, and all reads and writes use the global connection.
Namespace AppBase
    ''' <summary>
    ''' Balance parameters of each company (DEParametriBilancio: one row per company, with its
    ''' ParametriBilancio row when there is one): structure, currencies, rounding and decimals,
    ''' intercompany options. A company's parameters are its default set for new balances
    ''' (Aziende_ParametriBilancio).
    ''' </summary>
    Public Class ParametriBilancio

        Public AppEnv As AppObject.AppEnv

        Private prvParametri As DEParametriBilancio
        Private prvStrutture As AppDBBaseClass.StruttureTeste
        Private prvDivise As AppDBBaseClass.Divise
        Private prvContatore As AppDBBaseClass.Contatore
        Private ElencoArrotonda As New ArrayList

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Private Sub ParametriBilancio_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            prvContatore = New AppDBBaseClass.Contatore(AppEnv.EnvConnGlobal.Conn, "Contatori")
            ' Prepares the counter of parameter sets; GetCounterValue draws a new code from it
            ' when a company gets its first set.
            prvContatore.GetCounter(AppDBBaseClass.Contatore.Contatori.Parametri_Bilancio)

            ' Administrators see every company, the other users only their own.
            If AppEnv.EnvUser.UserGroup = AppObject.UserGroup.Administrators Then
                prvParametri = New DEParametriBilancio(AppEnv.EnvConnGlobal.Conn, "ParametriBilancio")
            Else
                prvParametri = New DEParametriBilancio(AppEnv.EnvConnGlobal.Conn, "ParametriBilancio", AppEnv.EnvUser.UserID.ToString)
            End If
            ' From here the base form's list grid, toolbar and bound editors work on prvParametri.
            DataSource = prvParametri

            ' The rows are the companies: they are neither added nor removed here.
            CmdToolBar.Buttons(0).Visible = False

            ' The list keeps only the columns not named here; the editors below show the parameter
            ' fields.
            HideListGridColumnList("Codice,ParametriBilancioID,AziendaID,Descrizione,StrutturaBilancio,PrimaDivisa,ArrotondaPD,DecimaliContoPD,DecimaliSottocontoPD,SecondaDivisa,ArrotondaSD,DecimaliContoSD,DecimaliSottocontoSD,Intercompany,SommaIntercompany,TabellaGlobale,ThereIsRecord")
            ListGrid.ColumnCaptionList = "CodAzienda;Codice;RagioneSociale;Azienda"

            prvStrutture = New AppDBBaseClass.StruttureTeste(AppEnv.EnvConnGlobal.Conn, "StruttureTeste")
            prvStrutture.FieldsNameList = "Codice,CodStruttura,DescStruttura"
            prvStrutture.GetTable()
            With StrutturaBilancio.Properties
                .LookUpData.DataSource = prvStrutture.GetDataTable
                .PopulateColumns()
                .LookUpData.DisplayField = "DescStruttura"
                .LookUpData.KeyField = "Codice"
                ' The internal key stays hidden, so the drop-down shows the structure code and
                ' description.
                .LookUpData.ListFields("Codice").Visible = False
            End With

            prvDivise = New AppDBBaseClass.Divise(AppEnv.EnvConnGlobal.Conn, "Divise")
            prvDivise.FieldsNameList = "Codice,Descrizione,NumeroDecimali"
            prvDivise.GetTable()
            ' Both currency drop-downs share one table of currencies, so they always offer the
            ' same choices.
            For Each Divisa As DorleMex.XtraEditors.LookUpEdit In New DorleMex.XtraEditors.LookUpEdit() {PrimaDivisa, SecondaDivisa}
                With Divisa.Properties
                    .LookUpData.DataSource = prvDivise.GetDataTable
                    .PopulateColumns()
                    .LookUpData.DisplayField = "Descrizione"
                    .LookUpData.KeyField = "Codice"
                    .LookUpData.ListFields("NumeroDecimali").Caption = "Decimali"
                End With
            Next

            ' The codes are those of AppObject.TipoArrotondamento, stored in ArrotondaPD and ArrotondaSD.
            ElencoArrotonda.Add(New AppObject.ValueDescriptionItem(CType(AppObject.TipoArrotondamento.Nessuno, Short), "Nessuno"))
            ElencoArrotonda.Add(New AppObject.ValueDescriptionItem(CType(AppObject.TipoArrotondamento.Su_Conto, Short), "Su conto"))
            ElencoArrotonda.Add(New AppObject.ValueDescriptionItem(CType(AppObject.TipoArrotondamento.Su_Sottoconto, Short), "Su sottoconto"))
            ' The two rounding drop-downs share the same list; StoreValue is what is written to
            ' the row, and the description is only shown.
            For Each Arrotonda As DorleMex.XtraEditors.LookUpEdit In New DorleMex.XtraEditors.LookUpEdit() {ArrotondaPD, ArrotondaSD}
                With Arrotonda.Properties
                    .LookUpData.DataSource = ElencoArrotonda
                    .PopulateColumns()
                    .LookUpData.DisplayField = "Description"
                    .LookUpData.KeyField = "StoreValue"
                    .LookUpData.ListFields("StoreValue").Visible = False
                End With
            Next

            ' Each editor is bound to the column of the same name in the current record, so
            ' switching company in the list refreshes them all.
            BindComponent(Descrizione, "EditValue", "Descrizione")
            BindComponent(StrutturaBilancio, "EditValue", "StrutturaBilancio")
            BindComponent(PrimaDivisa, "EditValue", "PrimaDivisa")
            BindComponent(ArrotondaPD, "EditValue", "ArrotondaPD")
            BindComponent(DecimaliContoPD, "EditValue", "DecimaliContoPD")
            BindComponent(DecimaliSottocontoPD, "EditValue", "DecimaliSottocontoPD")
            BindComponent(SecondaDivisa, "EditValue", "SecondaDivisa")
            BindComponent(ArrotondaSD, "EditValue", "ArrotondaSD")
            BindComponent(DecimaliContoSD, "EditValue", "DecimaliContoSD")
            BindComponent(DecimaliSottocontoSD, "EditValue", "DecimaliSottocontoSD")
            BindComponent(Intercompany, "EditValue", "Intercompany")
            BindComponent(SommaIntercompany, "EditValue", "SommaIntercompany")
        End Sub

        Private Sub ParametriBilancio_BeforeExecDataEntryCommand() Handles MyBase.BeforeExecDataEntryCommand
            ' A company with no parameters yet gets them on its first change: a new code from the
            ' counter and the defaults of DEParametriBilancio.
            If OperationSelected = AppWindows.SinglePageForm.Operation.MODIFY_RECORD AndAlso prvParametri.Item("ThereIsRecord") Is DBNull.Value AndAlso prvParametri.Item("ParametriBilancioID") Is DBNull.Value Then
                ' ThereIsRecord and ParametriBilancioID both null means the company row has no set
                ' joined to it. Only a Modify command on such a row creates one, so editing an
                ' existing set keeps its code.
                prvParametri.Item("ParametriBilancioID") = prvContatore.GetCounterValue(1)
                ' The set belongs to the company whose key is in Codice.
                prvParametri.Item("AziendaID") = prvParametri.Item("Codice")
                For Each Campo As String In New String() {"ArrotondaPD", "DecimaliContoPD", "DecimaliSottocontoPD", "ArrotondaSD", "DecimaliContoSD", "DecimaliSottocontoSD", "Intercompany", "SommaIntercompany", "TabellaGlobale"}
                    ' Fields already filled are left as they are; only nulls take the
                    ' DEParametriBilancio default.
                    If prvParametri.Item(Campo) Is DBNull.Value Then prvParametri.Item(Campo) = prvParametri.DefaultValues(Campo)
                Next
                ' A set without a description takes the company's RagioneSociale as its name.
                If prvParametri.Item("Descrizione") Is DBNull.Value Then prvParametri.Item("Descrizione") = prvParametri.Item("RagioneSociale")
            End If
        End Sub

        Private Sub ParametriBilancio_AfterUpdate() Handles MyBase.AfterUpdate
            ' The saved set becomes the company's default for new balances.
            Dim Cmd As New AppDb.AppDbCommand(AppEnv.EnvConnGlobal.Conn.ProviderType)
            ' The two parameters fill the ? placeholders by position, AziendaID first, in both the
            ' SELECT and the INSERT that reuses the command.
            Cmd.Connection = AppEnv.EnvConnGlobal.Conn
            Cmd.Parameters.Add(CType(Cmd.CreateParameter("@AziendaID"), AppDb.AppDbDataParameter))
            Cmd.Parameters.Add(CType(Cmd.CreateParameter("@ParametroID"), AppDb.AppDbDataParameter))
            Cmd.Parameters(0).Value = prvParametri.Item("AziendaID")
            Cmd.Parameters(1).Value = prvParametri.Item("ParametriBilancioID")
            Cmd.CommandText = "SELECT COUNT(*) FROM Aziende_ParametriBilancio WHERE AziendaID = ? AND ParametroID = ?"
            ' The link is inserted only when missing, so saving the same set again adds no
            ' duplicate row; a new link is marked Predefinito 'T'.
            If CInt(Cmd.ExecuteScalar()) = 0 Then
                Cmd.CommandText = "INSERT INTO Aziende_ParametriBilancio (AziendaID, ParametroID, Predefinito) VALUES (?, ?, 'T')"
                Cmd.ExecuteNonQuery()
            End If
        End Sub

        Private Sub ParametriBilancio_RowValidatingError(ByVal e As AppDb.AppDbValidatingErrorEventArgs) Handles MyBase.RowValidatingError
            ' Codes 1 and 2 come from the row validation of DEParametriBilancio; any other code
            ' shows no message here.
            Select Case e.ErrorCode
                Case 1
                    MsgBox("La struttura di bilancio e le due divise sono obbligatorie.", MsgBoxStyle.Critical)
                Case 2
                    MsgBox("Il numero di decimali deve essere compreso tra 0 e 5.", MsgBoxStyle.Critical)
            End Select
        End Sub

    End Class
End Namespace
