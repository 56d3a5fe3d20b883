Namespace AppBase
    ''' <summary>
    ''' One schedule (prospetto) of an XBRL note: the table LinkTabella of the note CodNota filled for the schedule ProspettoId / CodProspetto
    ''' of the taxonomy CodTassonomia, from the balance CodBilColl of structure CodStrutturaBil. The grid holds the schedule's values,
    ''' one line per row and column, of which Contenuto and PeriodoRiferimento are edited and saved; HTML shows the schedule as the
    ''' table the note prints, and Aggiungi colonna appends a column to a schedule laid out by lines.
    ''' </summary>
    Public Class frmNotaXBRLProspetto

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Public AppEnv As AppObject.AppEnv
        Public CodNota As Integer
        Public CodTassonomia As Integer
        Public CodTraduzione As Integer
        Public ProspettoId As Integer
        Public CodProspetto As String
        Public LinkTabella As Object
        Public TipoProspetto As String
        Public DescProspetto As String
        Public CodStrutturaBil As Integer
        Public CodBilColl As Integer

        Private prvProspetto As DENotaProspettoXBRL

        Private Sub frmNotaXBRLProspetto_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Dim Vista As DevExpress.XtraGrid.Views.Grid.GridView

            Me.Text = "Prospetto " & CodProspetto & " - " & DescProspetto
            prvProspetto = New DENotaProspettoXBRL(AppEnv.EnvConnGlobal.Conn, AppEnv.EnvConnLocal.Conn, "ProspettoXBRL", CodNota, CodProspetto, CodTassonomia, CodTraduzione)
            prvProspetto.GetTable()
            AppGrid1.DataSource = prvProspetto.GetDataTable

            Vista = AppGrid1.GridView2
            Vista.BehaviorOptions = Vista.BehaviorOptions Or DevExpress.XtraGrid.Views.Grid.BehaviorOptionsFlags.AllowEnterEditor
            For Each Colonna As String In Split("ColID,ColTassonomiaID,NotaID,CodTassonomia,ID,Colonna", ",")
                AppGrid1.ColumnVisible(Colonna) = False
            Next
            For Each Colonna As DevExpress.XtraGrid.Columns.GridColumn In Vista.Columns
                If Colonna.FieldName <> "Contenuto" And Colonna.FieldName <> "PeriodoRiferimento" Then Colonna.ColumnEdit = AppGrid1.TextEditLocked
            Next
            AppGrid1.ColumnCaption("ColDescrizione") = "Colonna"
            AppGrid1.ColumnCaption("TassonomiaID") = "Tassonomia"
            AppGrid1.ColumnCaption("PeriodoRiferimento") = "Periodo"
            Vista.Columns("ColDescrizione").GroupIndex = 0
            Vista.ExpandAllGroups()
        End Sub

        ''' <summary>
        ''' Writes the edited values of the schedule and reads them again.
        ''' </summary>
        Public Sub Salva()
            AppGrid1.GridView2.CloseEditor()
            prvProspetto.Update()
            prvProspetto.GetTable()
            AppGrid1.GridView2.ExpandAllGroups()
        End Sub

        ''' <summary>
        ''' The schedule as the HTML table of the note, with the values of its cells; empty when the balance has no such table.
        ''' </summary>
        Public Function TabellaHTML() As String
            Return DENotaRigheXBRL.StampaTabellaHTML(AppEnv, CodNota, CodTassonomia, CodStrutturaBil, ProspettoId, CodProspetto, LinkTabella & "", CodBilColl, "T")
        End Function

        Private Sub btnSalva_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSalva.Click
            Salva()
        End Sub

        Private Sub btnHTML_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHTML.Click
            Dim Testo As String

            Cursor.Current = Cursors.WaitCursor
            Testo = TabellaHTML()
            Cursor.Current = Cursors.Default
            If Testo = "" Then
                MessageBox.Show("Nessuna tabella " & LinkTabella & " collegata al prospetto.", "Avviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            webProspetto.DocumentText = Testo
            Panel1.Visible = True
        End Sub

        Private Sub btnColonna_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnColonna.Click
            If AppDBBaseClass.XBRLNotaRighe.AggiungiColonnaTLine(AppEnv.EnvConnLocal.Conn, CodNota, CodTassonomia, CodProspetto, LinkTabella & "") Then
                prvProspetto.GetTable()
                AppGrid1.GridView2.ExpandAllGroups()
            Else
                MessageBox.Show("Il prospetto non ammette colonne aggiuntive.", "Avviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End Sub

        Private Sub btnChiudi_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChiudi.Click
            Me.Close()
        End Sub

    End Class
End Namespace
