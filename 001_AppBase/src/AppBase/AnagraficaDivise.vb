' Loads the currency table through the environment's global connection when the form loads, makes
' it the data source of the inherited data-entry form and binds the four editors to its columns.
' Two handlers turn the inherited row-validation and duplicate-key events into error messages.
Namespace AppBase
    ''' <summary>
    ''' Currencies (Divise): code, description, symbol and number of decimals.
    ''' </summary>
    Public Class AnagraficaDivise

        ''' <summary>
        ''' Must be assigned before the form loads, since the load handler reads its global
        ''' connection without checking it.
        ''' </summary>
        Public AppEnv As AppObject.AppEnv

        Private prvTabella As AppDBBaseClass.Divise

        Public Sub New(ByRef Language As String)
            MyBase.New(Language)
            InitializeComponent()
        End Sub

        Private Sub AnagraficaDivise_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            prvTabella = New AppDBBaseClass.Divise(AppEnv.EnvConnGlobal.Conn, "AnagraficaDivise")
            prvTabella.GetTable()
            DataSource = prvTabella
            Me.BindComponent(txtCodice, "EditValue", "Codice")
            Me.BindComponent(txtDescrizione, "EditValue", "Descrizione")
            Me.BindComponent(txtSimbolo, "EditValue", "Simbolo")
            Me.BindComponent(txtNumeroDecimali, "EditValue", "NumeroDecimali")
        End Sub

        Private Sub AnagraficaDivise_RowValidatingError(ByVal e As AppDb.AppDbValidatingErrorEventArgs) Handles MyBase.RowValidatingError
            ' Only ErrorCode 1, too many decimals, gets a message here; any other code is passed
            ' over silently.
            If e.ErrorCode = 1 Then MsgBox("Il numero di decimali non può essere maggiore di 5.", MsgBoxStyle.Critical)
        End Sub

        Private Sub AnagraficaDivise_RowIndexViolatedError() Handles MyBase.RowIndexViolatedError
            MsgBox("Codice divisa già esistente.", MsgBoxStyle.Critical)
        End Sub

    End Class
End Namespace
