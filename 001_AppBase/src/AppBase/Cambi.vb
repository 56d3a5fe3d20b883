Namespace AppBase
    ''' <summary>
    ''' Exchange rates between two currencies for a period (Cambi): opening, average, closing and other rate.
    ''' </summary>
    Public Class Cambi

        Public AppEnv As AppObject.AppEnv

        Private prvTabella As AppDBBaseClass.Cambi

        Public Sub New(ByRef Language As String)
            MyBase.New(Language)
            InitializeComponent()
        End Sub

        Private Sub Cambi_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            prvTabella = New AppDBBaseClass.Cambi(AppEnv.EnvConnGlobal.Conn, "Cambi")
            prvTabella.GetTable()
            DataSource = prvTabella
            Me.BindComponent(txtPeriodoID, "EditValue", "PeriodoID")
            Me.BindComponent(txtDivisaID1, "EditValue", "DivisaID1")
            Me.BindComponent(txtDivisaID2, "EditValue", "DivisaID2")
            Me.BindComponent(txtOperatore, "EditValue", "Operatore")
            Me.BindComponent(txtCambioAP, "EditValue", "CambioAP")
            Me.BindComponent(txtCambioN, "EditValue", "CambioN")
            Me.BindComponent(txtCambioE, "EditValue", "CambioE")
            Me.BindComponent(txtCambioO, "EditValue", "CambioO")
        End Sub

    End Class
End Namespace
