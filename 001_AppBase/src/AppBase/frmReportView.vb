Namespace AppBase
    ''' <summary>
    ''' Report viewer: loads the report file rptName from rptPath, binds it to rptTable, passes the
    ''' parameters in rptParameters (ValueDescriptionItem: value, parameter name) and shows it.
    ''' </summary>
    Public Class frmReportView

        Public rptPath As String
        Public rptName As String
        Public rptTable As DataTable
        Public rptParameters As ArrayList

        Private prvReport As CrystalDecisions.CrystalReports.Engine.ReportDocument

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Private Sub frmReportView_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Dim NomeFile As String

            ' The callers write the folder with Windows separators.
            NomeFile = System.IO.Path.Combine(rptPath & "", rptName & "").Replace("\"c, System.IO.Path.DirectorySeparatorChar)
            If Not System.IO.File.Exists(NomeFile) Then
                MessageBox.Show("Report non trovato: " & NomeFile, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            Me.Text = "Stampa - " & System.IO.Path.GetFileNameWithoutExtension(rptName)
            prvReport = New CrystalDecisions.CrystalReports.Engine.ReportDocument
            prvReport.Load(NomeFile)
            If Not rptTable Is Nothing Then
                prvReport.SetDataSource(rptTable)
            End If
            If Not rptParameters Is Nothing Then
                For Each Parametro As AppObject.ValueDescriptionItem In rptParameters
                    prvReport.SetParameterValue(Parametro.Description, Parametro.StoreValue)
                Next
            End If
            CrystalReportViewer1.ReportSource = prvReport
        End Sub

    End Class
End Namespace
