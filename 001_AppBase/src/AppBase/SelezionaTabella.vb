Namespace AppBase
    ''' <summary>
    ''' Zoom that picks a table to insert into a note; the options ask for the table in landscape print (CheckBox1), fitted to the page
    ''' (CheckBox2) or as HTML (CheckBox3). The chosen row comes with the options in SelectedTab.
    ''' </summary>
    Public Class SelezionaTabella

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Public Event SelectedTab(ByVal RowSelected As DataRow, ByVal OrientamentoStampa As Boolean, ByVal AutoFitWindow As Boolean, ByVal html As Boolean)

        Private Sub SelezionaTabella_SelectedRow(ByVal RowSelected As DataRow) Handles MyBase.SelectedRow
            RaiseEvent SelectedTab(RowSelected, CheckBox1.Checked, CheckBox2.Checked, CheckBox3.Checked)
        End Sub

    End Class
End Namespace
