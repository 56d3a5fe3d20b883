Namespace AppBase
    ''' <summary>
    ''' Notes (Nota) of one entity CodEntitaColl of the kind TipoNota, e.g. the notes of a balance; a note's text is edited in frmNota.
    ''' BilancioRif lists the balances a note can refer to (ValueDescriptionItem). A new note takes its code from the note counter and
    ''' its RTF file under Strutture Base\Nota\(company); when a standard note of the structure CodiceStruttura is chosen, that note's
    ''' file, chapters and tables are copied to it. Importa and Esporta read and write a note through ImportaEsportaNota,
    ''' a layout or standard note of a structure through its structure variants.
    ''' A structure's print layouts (Layout) and standard notes (Globale) are kept in the global database, their files under
    ''' Strutture Base\Strutture Nota.
    ''' </summary>
    Public Class Nota

        Public AppEnv As AppObject.AppEnv
        Public TipoNota As AppDBBaseClass.Nota.TipoNota
        Public CodEntitaColl As Integer
        Public TipoBilancio As Integer
        Public CodiceStruttura As Integer
        Public TestaBilancioColl As DataRow
        Public BilancioRif As New ArrayList

        Private prvTabella As AppDBBaseClass.Nota
        Private prvNoteStandard As AppDBBaseClass.Nota
        Private prvConn As AppDb.AppDbConnection
        Private ElencoDivise As New ArrayList
        ' Set by BeforeUpdate for a new note, so AfterUpdate writes its file once the row is saved.
        Private prvNuovaNota As Boolean

        Private btnTesto As ToolBarButton
        Private btnImporta As ToolBarButton
        Private btnEsporta As ToolBarButton

        Public Sub New(ByRef Language As String)
            MyBase.New(Language)
            InitializeComponent()
        End Sub

        Private Sub Nota_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            If TipoNota = AppDBBaseClass.Nota.TipoNota.Layout OrElse TipoNota = AppDBBaseClass.Nota.TipoNota.Globale Then prvConn = AppEnv.EnvConnGlobal.Conn Else prvConn = AppEnv.EnvConnLocal.Conn
            prvTabella = New AppDBBaseClass.Nota(prvConn, "Nota", TipoNota, CodEntitaColl)
            ' A new note refers to the first balance offered and takes its tables in the first currency.
            prvTabella.LoadDefaultValue = True
            If BilancioRif.Count > 0 Then prvTabella.DefaultValues("TipoBilRif") = CType(BilancioRif(0), AppObject.ValueDescriptionItem).StoreValue
            prvTabella.DefaultValues("DivisaTabRif") = CShort(AppObject.Analizzatore.TipiImporto.PRIMA_DIVISA)
            DataSource = prvTabella
            HideListGridColumnList("CodEntitaColl,NomeFile,Tipo,TipoBilRif,DivisaTabRif,CodNotaColl")
            ListGrid.ColumnWidthList = "50,200"

            btnTesto = AddToolBarButton(ToolBarButtonStyle.PushButton, "Testo", Nothing)
            AddToolBarButton(ToolBarButtonStyle.Separator, "", Nothing)
            btnImporta = AddToolBarButton(ToolBarButtonStyle.PushButton, "Importa", Nothing)
            btnEsporta = AddToolBarButton(ToolBarButtonStyle.PushButton, "Esporta", Nothing)
            RefreshWindowState()

            ' The standard notes are those of the balance's structure, kept in the global database.
            prvNoteStandard = New AppDBBaseClass.Nota(AppEnv.EnvConnGlobal.Conn, "NoteStandard", AppDBBaseClass.Nota.TipoNota.Globale, CodiceStruttura)
            prvNoteStandard.GetTable()

            ElencoDivise.Add(New AppObject.ValueDescriptionItem(CShort(AppObject.Analizzatore.TipiImporto.PRIMA_DIVISA), "Prima divisa"))
            ElencoDivise.Add(New AppObject.ValueDescriptionItem(CShort(AppObject.Analizzatore.TipiImporto.SECONDA_DIVISA), "Seconda divisa"))

            ImpostaElenco(leTipoBilRif, BilancioRif, "StoreValue", "Description")
            ImpostaElenco(leDivisaTabRif, ElencoDivise, "StoreValue", "Description")
            ImpostaElenco(leNotaStandard, prvNoteStandard.GetDataTable, "Codice", "Descrizione")

            Me.BindComponent(txtDescrizione, "EditValue", "Descrizione")
            Me.BindComponent(leTipoBilRif, "EditValue", "TipoBilRif")
            Me.BindComponent(leDivisaTabRif, "EditValue", "DivisaTabRif")
            Me.BindComponent(leNotaStandard, "EditValue", "CodNotaColl")
        End Sub

        Private Sub ImpostaElenco(ByVal Editor As DorleMex.XtraEditors.LookUpEdit, ByVal Elenco As Object, ByVal Chiave As String, ByVal Descrizione As String)
            Editor.Properties.LookUpData.DataSource = Elenco
            Editor.Properties.PopulateColumns()
            Editor.Properties.LookUpData.DisplayField = Descrizione
            Editor.Properties.LookUpData.KeyField = Chiave
            For Each Campo As DorleMex.XtraEditors.Controls.LookUpColumnInfo In Editor.Properties.LookUpData.ListFields
                Campo.Visible = (Campo.FieldName = Descrizione)
            Next
            Editor.Properties.NullString = "(Nessuno)"
        End Sub

        ''' <summary>
        ''' A new note gets its code, its kind, its entity and the name of its file before it is written.
        ''' </summary>
        Private Sub Nota_BeforeUpdate(ByRef Cancel As Boolean) Handles MyBase.BeforeUpdate
            Dim Contatore As AppDBBaseClass.Contatore
            Dim Codice As Integer

            prvNuovaNota = (DataEntryStatus = Operation.NEW_RECORD)
            If prvNuovaNota Then
                Contatore = New AppDBBaseClass.Contatore(AppEnv.EnvConnGlobal.Conn, "ContatoreNota")
                Contatore.GetCounter(AppDBBaseClass.Contatore.Contatori.Nota)
                Codice = CInt(Contatore.GetCounterValue(1))
                prvTabella("Codice") = Codice
                prvTabella("Tipo") = CInt(TipoNota)
                prvTabella("CodEntitaColl") = CodEntitaColl
                If prvConn Is AppEnv.EnvConnGlobal.Conn Then
                    prvTabella("NomeFile") = "\Strutture Base\Strutture Nota\SN" & Codice.ToString & ".rtf"
                Else
                    prvTabella("NomeFile") = "\Strutture Base\Nota\" & AppEnv.EnvAziende.CodAzienda & "\BN" & Codice.ToString & ".rtf"
                End If
            End If
        End Sub

        Private Sub Nota_AfterUpdate() Handles MyBase.AfterUpdate
            If prvNuovaNota Then
                prvNuovaNota = False
                CreaNota(CInt(prvTabella("Codice")), CStr(prvTabella("NomeFile")), prvTabella("CodNotaColl"))
            End If
        End Sub

        ''' <summary>
        ''' Writes the file of a new note: a copy of the standard note's file, with its chapters and the tables not yet in the entity,
        ''' or an empty document when no standard note was chosen.
        ''' </summary>
        Private Sub CreaNota(ByVal Codice As Integer, ByVal NomeFile As String, ByVal CodNotaStandard As Object)
            Dim Standard() As DataRow
            Dim Documento As AppComponents.EnhRichTextBox

            If Not IsDBNull(CodNotaStandard) Then
                Standard = prvNoteStandard.SelectRow("Codice = " & CInt(CodNotaStandard).ToString)
                If Standard.Length > 0 Then
                    If Not IsDBNull(Standard(0)("NomeFile")) AndAlso System.IO.File.Exists(AppEnv.Path & Standard(0)("NomeFile")) Then
                        System.IO.File.Copy(AppEnv.Path & Standard(0)("NomeFile"), AppEnv.Path & NomeFile, True)
                    End If
                    AppObject.ObjCopy.CopiaTabNota(AppEnv, AppEnv.EnvConnGlobal.Conn, TabellePresenti(), Codice, CodEntitaColl, _
                                                   CInt(CodNotaStandard), CodiceStruttura, AppDBBaseClass.TabelleTeste.TipoTabella.NOTA)
                End If
            End If
            If Not System.IO.File.Exists(AppEnv.Path & NomeFile) Then
                Documento = New AppComponents.EnhRichTextBox
                Documento.SaveFile(AppEnv.Path & NomeFile, RichTextBoxStreamType.RichText)
                Documento.Dispose()
            End If
        End Sub

        ''' <summary>
        ''' The codes of the note tables the entity already has, as the quoted list CopiaTabNota leaves out.
        ''' </summary>
        Private Function TabellePresenti() As String
            Dim Tabelle As New AppDBBaseClass.TabelleTeste(AppEnv.EnvConnLocal.Conn, "TabelleNota")
            Dim Codici As New ArrayList

            Tabelle.WhereString = "CodEntitaColl = ? AND Tipo = ?"
            Tabelle.Param(0) = CodEntitaColl
            Tabelle.Param(1) = CInt(AppDBBaseClass.TabelleTeste.TipoTabella.NOTA)
            Tabelle.GetTable()
            While Not Tabelle.NoMoreRows
                Codici.Add("'" & Replace(Tabelle("CodInterno") & "", "'", "''") & "'")
                Tabelle.GetNextRow()
            End While
            Return Join(Codici.ToArray, ",")
        End Function

        ''' <summary>
        ''' A confirmed deletion also removes the note's chapters and its file.
        ''' </summary>
        Private Sub Nota_BeforeDelete(ByRef Cancel As Boolean, ByVal DeleteQueryAnnswer As Boolean) Handles MyBase.BeforeDelete
            Dim Capitoli As AppDBBaseClass.NotaCapitoli

            If DeleteQueryAnnswer Then
                Capitoli = New AppDBBaseClass.NotaCapitoli(prvConn, "CapitoliNota", CInt(prvTabella("Codice")))
                Capitoli.GetTable()
                For Each Capitolo As DataRow In Capitoli.GetDataTable.Rows
                    Capitolo.Delete()
                Next
                Capitoli.Update()
                If Not IsDBNull(prvTabella("NomeFile")) AndAlso System.IO.File.Exists(AppEnv.Path & prvTabella("NomeFile")) Then
                    System.IO.File.Delete(AppEnv.Path & prvTabella("NomeFile"))
                End If
            End If
        End Sub

        Private Sub Nota_CustomButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles MyBase.CustomButtonClick
            If e.Button.Equals(btnTesto) Then
                ApriTesto()
            ElseIf e.Button.Equals(btnImporta) Then
                Dim Dialogo As New OpenFileDialog
                Dialogo.Filter = "Nota (*.xml)|*.xml"
                If Dialogo.ShowDialog = DialogResult.OK Then
                    Importa(Dialogo.FileName)
                End If
            ElseIf e.Button.Equals(btnEsporta) Then
                Dim Dialogo As New SaveFileDialog
                Dialogo.Filter = "Nota (*.xml)|*.xml"
                Dialogo.FileName = "Nota" & prvTabella("Codice").ToString & ".xml"
                If Dialogo.ShowDialog = DialogResult.OK Then
                    Esporta(Dialogo.FileName)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Opens the text of the current note in the editor; a file that cannot be read leaves the editor closed.
        ''' </summary>
        Public Function ApriTesto() As frmNota
            Dim Editor As New frmNota(AppEnv.Path & prvTabella("NomeFile"))

            If Editor.DocumentError Then
                Editor.Dispose()
                Return Nothing
            End If
            Editor.AppEnv = AppEnv
            Editor.NotaID = CInt(prvTabella("Codice"))
            Editor.TipoNota = TipoNota
            Editor.CodEntitaColl = CodEntitaColl
            Editor.TipoBilancio = TipoBilancio
            If Not IsDBNull(prvTabella("TipoBilRif")) Then Editor.TipoBilRif = prvTabella("TipoBilRif")
            If Not IsDBNull(prvTabella("DivisaTabRif")) Then Editor.DivisaTabRif = prvTabella("DivisaTabRif")
            Editor.TestaBilancioColl = TestaBilancioColl
            Editor.Text = prvTabella("Descrizione") & ""
            Editor.MdiParent = AppEnv.ApplContainer
            Editor.Show()
            Return Editor
        End Function

        Public Sub Importa(ByVal NomeFile As String)
            Dim ImpExp As New ImportaEsportaNota(AppEnv)

            Cursor.Current = Cursors.WaitCursor
            If prvConn Is AppEnv.EnvConnGlobal.Conn Then
                Dim Struttura As New AppDBBaseClass.StruttureTeste(AppEnv.EnvConnGlobal.Conn, "StruttureTeste")
                Struttura.WhereString = "Codice = ?"
                Struttura.Param(0) = CodEntitaColl
                Struttura.GetTable()
                ImpExp.ImportaStrutturaNota(NomeFile, CodEntitaColl, Struttura("CodStruttura"))
            Else
                ImpExp.ImportaNota(NomeFile, CodEntitaColl)
            End If
            prvTabella.GetTable()
            RefreshWindowState()
            Cursor.Current = Cursors.Default
        End Sub

        Public Sub Esporta(ByVal NomeFile As String)
            Dim ImpExp As New ImportaEsportaNota(AppEnv)

            Cursor.Current = Cursors.WaitCursor
            If prvConn Is AppEnv.EnvConnGlobal.Conn Then
                ImpExp.EsportaStrutturaNota(NomeFile, AppEnv.Path & prvTabella("NomeFile"), CInt(prvTabella("Codice")), CodEntitaColl)
            Else
                ImpExp.EsportaNota(NomeFile, AppEnv.Path & prvTabella("NomeFile"), CInt(prvTabella("Codice")), CodEntitaColl)
            End If
            Cursor.Current = Cursors.Default
        End Sub

    End Class
End Namespace
