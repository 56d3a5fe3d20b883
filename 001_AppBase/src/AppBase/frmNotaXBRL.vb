Namespace AppBase
    ''' <summary>
    ''' XBRL notes of a balance: the notes of kind TipoNota of the balance CodEntitaColl (TestaBilancioColl), for the taxonomy
    ''' CodTassonomia and translation CodTraduzione. Nuova creates a note with its rows and tables taken from the taxonomy, linked to
    ''' the note of the reclassified source balance CodBilSrcRicl; Righe opens the rows of a note (frmNotaXBRLRighe).
    ''' </summary>
    Public Class frmNotaXBRL

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Public AppEnv As AppObject.AppEnv
        Public CodTassonomia As Integer
        Public CodTraduzione As Integer
        Public CodBilSrcRicl As Integer
        Public TipoNota As AppDBBaseClass.Nota.TipoNota
        Public CodEntitaColl As Integer
        Public TipoBilancio As Integer
        Public TestaBilancioColl As DataRow

        Private prvNote As AppDBBaseClass.Nota
        Private VistaDati As AppDb.AppBindingManager
        Private WithEvents wview As DevExpress.XtraGrid.Views.Grid.GridView

        Private Sub frmNotaXBRL_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            prvNote = New AppDBBaseClass.Nota(AppEnv.EnvConnLocal.Conn, "NoteXBRL", TipoNota, CodEntitaColl)
            prvNote.GetTable()
            VistaDati = New AppDb.AppBindingManager(Me.BindingContext, prvNote)
            VistaDati.BindToComponent(AppGrid1)
            wview = AppGrid1.GridView2
            For Each Colonna As String In Split("CodEntitaColl,NomeFile,Tipo,TipoBilRif,DivisaTabRif,CodNotaColl", ",")
                AppGrid1.ColumnVisible(Colonna) = False
            Next
            AppGrid1.ColumnWidthList = "60,400"
            If Not TestaBilancioColl Is Nothing Then Me.Text = "Nota XBRL - " & TestaBilancioColl("DescBilancio").ToString
        End Sub

        ''' <summary>
        ''' Adds a note of this balance described as Descrizione, with the rows of the taxonomy and the tables of the balance's
        ''' structure linked to it; its texts come from the latest note of the source balance. Returns the new note's code.
        ''' </summary>
        Public Function NuovaNota(ByVal Descrizione As String) As Integer
            Dim Contatore As New AppDBBaseClass.Contatore(AppEnv.EnvConnGlobal.Conn, "ContatoreNota")
            Dim NoteBilancio As New AppDBBaseClass.Nota(AppEnv.EnvConnLocal.Conn, "NoteBilancio", AppDBBaseClass.Nota.TipoNota.Locale, CodBilSrcRicl)
            Dim Codice As Integer
            Dim Riga As DataRow

            Contatore.GetCounter(AppDBBaseClass.Contatore.Contatori.Nota)
            Codice = CInt(Contatore.GetCounterValue(1))
            NoteBilancio.OrderFieldsList = "Codice"
            NoteBilancio.GetTable()

            Riga = prvNote.GetDataTable.NewRow
            Riga("Codice") = Codice
            Riga("Descrizione") = Descrizione
            Riga("CodEntitaColl") = CodEntitaColl
            Riga("Tipo") = CInt(TipoNota)
            Riga("DivisaTabRif") = CShort(AppObject.Analizzatore.TipiImporto.PRIMA_DIVISA)
            If NoteBilancio.RecordCount > 0 Then
                Riga("CodNotaColl") = NoteBilancio.GetDataTable.Rows(NoteBilancio.RecordCount - 1)("Codice")
            End If
            prvNote.GetDataTable.Rows.Add(Riga)
            prvNote.Update()

            AppObject.ObjCopy.CopiaNotaXBRL_DaStrutture(AppEnv, CodTassonomia, Codice)
            AppObject.ObjCopy.CopiaTabXBRL_DaStrutture(AppEnv, CodTassonomia, Codice, CodEntitaColl, True, CInt(TestaBilancioColl("CodStruttura")))
            Return Codice
        End Function

        ''' <summary>
        ''' Opens the rows of the note on the focused line; Nothing when no note is focused.
        ''' </summary>
        Public Function ApriRighe() As frmNotaXBRLRighe
            Dim Riga As DataRow = wview.GetDataRow(wview.FocusedRowHandle)
            Dim frm As frmNotaXBRLRighe

            If Riga Is Nothing Then Return Nothing
            frm = New frmNotaXBRLRighe
            frm.AppEnv = AppEnv
            frm.CodNota = CInt(Riga("Codice"))
            frm.CodEntitaColl = CodEntitaColl
            frm.CodTassonomia = CodTassonomia
            frm.CodTraduzione = CodTraduzione
            If Not IsDBNull(Riga("CodNotaColl")) Then frm.CodNotaColl = CInt(Riga("CodNotaColl"))
            frm.CodStrutturaBil = CInt(TestaBilancioColl("CodStruttura"))
            frm.UsaTabXBRLNotaColl = False
            If Not IsDBNull(Riga("DivisaTabRif")) Then frm.DivisaTabRif = CType(CInt(Riga("DivisaTabRif")), AppObject.Analizzatore.TipiImporto)
            frm.TitoloNota = Riga("Descrizione") & ""
            frm.MdiParent = AppEnv.ApplContainer
            frm.Show()
            Return frm
        End Function

        ''' <summary>
        ''' Removes the note on the focused line with its rows and its cell links.
        ''' </summary>
        Public Sub EliminaNota()
            Dim Riga As DataRow = wview.GetDataRow(wview.FocusedRowHandle)
            Dim Cmd As AppDb.AppDbCommand

            If Riga Is Nothing Then Exit Sub
            Cmd = New AppDb.AppDbCommand(AppEnv.EnvConnLocal.Conn.ProviderType)
            Cmd.Connection = AppEnv.EnvConnLocal.Conn
            Cmd.Parameters.Add(CType(Cmd.CreateParameter("@NotaID"), AppDb.AppDbDataParameter))
            Cmd.Parameters(0).Value = Riga("Codice")
            Cmd.CommandText = "DELETE FROM XBRLTabelleCelle WHERE NotaID = ?"
            Cmd.ExecuteNonQuery()
            Cmd.CommandText = "DELETE FROM XBRLNotaRighe WHERE NotaID = ?"
            Cmd.ExecuteNonQuery()
            Riga.Delete()
            prvNote.Update()
        End Sub

        Private Sub btnNuova_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNuova.Click
            Dim Descrizione As String = InputBox("Descrizione della nota XBRL:", Me.Text, "Nota XBRL")
            If Descrizione = "" Then Exit Sub
            Cursor.Current = Cursors.WaitCursor
            NuovaNota(Descrizione)
            Cursor.Current = Cursors.Default
        End Sub

        Private Sub btnRighe_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRighe.Click
            ApriRighe()
        End Sub

        Private Sub wview_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles wview.DoubleClick
            ApriRighe()
        End Sub

        Private Sub btnElimina_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnElimina.Click
            If wview.GetDataRow(wview.FocusedRowHandle) Is Nothing Then Exit Sub
            If MessageBox.Show("Eliminare la nota XBRL selezionata con tutti i suoi contenuti?", "Avviso", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                EliminaNota()
            End If
        End Sub

        Private Sub btnChiudi_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChiudi.Click
            Me.Close()
        End Sub

    End Class
End Namespace
