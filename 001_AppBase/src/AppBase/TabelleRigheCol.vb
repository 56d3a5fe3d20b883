' Edits the row or column property records of one table, filtered by table code and ordered by
' position. Load picks the database by table kind, binds the editors, fills the lookups and moves
' to the record at PosizioneCorrente. BeforeUpdate stamps the key fields on a new record. The
' update and delete handlers then raise DataChanged, with the saved row or with the position kept
' by BeforeDelete. AppEnv, CodiceTabella, Tipo, TipoTabella and PosizioneCorrente must be set
' before the form loads, because Load reads them all.
Namespace AppBase
    ''' <summary>
    ''' Properties of the rows or the columns (Tipo) of the table CodiceTabella (TabelleRigheCol): style, size, decimals, visibility, content, alignment;
    ''' the record at PosizioneCorrente is shown first. DataChanged tells TabelleCelle about a saved row.
    ''' </summary>
    Public Class TabelleRigheCol

        Public AppEnv As AppObject.AppEnv
        Public CodiceTabella As Integer
        Public Tipo As AppDBBaseClass.TabelleRigheCol.Tipo
        Public TipoTabella As AppDBBaseClass.TabelleTeste.TipoTabella
        ''' <summary>
        ''' Used as the default position of a new record and as the key of the record shown first.
        ''' </summary>
        Public PosizioneCorrente As Integer

        ''' <summary>
        ''' Row is Nothing when the event follows a delete.
        ''' </summary>
        Public Event DataChanged(ByRef Row As DataRow, ByVal Tipo As AppDBBaseClass.TabelleRigheCol.Tipo, ByVal Posizione As Integer)

        Private prvTabella As DETabelleRigheCol
        Private prvStili As AppDBBaseClass.Stili
        Private ElencoVisibilita As New ArrayList
        Private ElencoTipoContenuto As New ArrayList
        Private ElencoAllineamento As New ArrayList
        ''' <summary>
        ''' Written only in BeforeDelete and read only in AfterDelete.
        ''' </summary>
        Private prvPosizioneEliminata As Integer

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Public Sub New(ByRef Language As String)
            MyBase.New(Language)
            InitializeComponent()
        End Sub

        ''' <summary>
        ''' "R" or "C", the value of the Tipo field for this kind of record.
        ''' </summary>
        Private ReadOnly Property TipoRecord() As String
            Get
                ' Any Tipo other than Riga gives "C".
                Return IIf(Tipo = AppDBBaseClass.TabelleRigheCol.Tipo.Riga, "R", "C")
            End Get
        End Property

        Private Sub TabelleRigheCol_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' Structure tables (negative kinds) are kept in the global database.
            If TipoTabella < 0 Then
                prvTabella = New DETabelleRigheCol(AppEnv.EnvConnGlobal.Conn, "TabelleRigheCol", Tipo)
            Else
                prvTabella = New DETabelleRigheCol(AppEnv.EnvConnLocal.Conn, "TabelleRigheCol", Tipo)
            End If
            ' The filter has a single placeholder, filled with CodiceTabella. The R/C kind is not
            ' part of this filter.
            prvTabella.WhereString = "Codice = ?"
            prvTabella.Param(0) = CodiceTabella
            prvTabella.OrderFieldsList = "Posizione"
            ' A record added from this form starts at the position the caller opened it on.
            prvTabella.DefaultValues("Posizione") = PosizioneCorrente
            ' The data source is assigned before the BindComponent calls below, which bind to its
            ' fields.
            DataSource = prvTabella
            If Tipo = AppDBBaseClass.TabelleRigheCol.Tipo.Riga Then
                Text = "Proprietà righe"
                lblDimensione.Text = "Altezza"
            Else
                Text = "Proprietà colonne"
                lblDimensione.Text = "Larghezza"
            End If

            BindComponent(txtPosizione, "EditValue", "Posizione")
            BindComponent(lueCodStile, "EditValue", "CodStile")
            BindComponent(txtDimensione, "EditValue", "Dimensione")
            BindComponent(txtNumeroDecimali, "EditValue", "NumeroDecimali")
            BindComponent(lueTipoVisibilita, "EditValue", "TipoVisibilita")
            BindComponent(lueTipoContenuto, "EditValue", "TipoContenuto")
            BindComponent(lueAllineamento, "EditValue", "Allineamento")
            BindComponent(txtBordo, "EditValue", "Bordo")
            BindComponent(chkAppCambioRidDec, "EditValue", "AppCambioRidDec")

            ' Styles always come from the global database, whatever the table kind. The filter
            ' leaves out codes of zero and below.
            prvStili = New AppDBBaseClass.Stili(AppEnv.EnvConnGlobal.Conn, "TabelleRigheCol_Stili")
            prvStili.FieldsNameList = "Codice,Nome"
            prvStili.WhereString = "Codice>0"
            prvStili.GetTable()
            ImpostaElenco(lueCodStile, prvStili.GetDataTable, "Codice", "Nome")
            ElencoVisibilita.Add(New AppObject.ValueDescriptionItem(CInt(DETabelleRigheCol.TipoVisibilita.Sempre), "Sempre"))
            ElencoVisibilita.Add(New AppObject.ValueDescriptionItem(CInt(DETabelleRigheCol.TipoVisibilita.NonInStampa), "Non in stampa"))
            ElencoVisibilita.Add(New AppObject.ValueDescriptionItem(CInt(DETabelleRigheCol.TipoVisibilita.NonInStampaSeZero), "Non in stampa se zero"))
            ImpostaElenco(lueTipoVisibilita, ElencoVisibilita, "StoreValue", "Description")
            ' The content types and alignments are those of the cells.
            ElencoTipoContenuto.Add(New AppObject.ValueDescriptionItem(1S, "Testo"))
            ElencoTipoContenuto.Add(New AppObject.ValueDescriptionItem(2S, "Numerico"))
            ElencoTipoContenuto.Add(New AppObject.ValueDescriptionItem(3S, "Valuta"))
            ImpostaElenco(lueTipoContenuto, ElencoTipoContenuto, "StoreValue", "Description")
            ElencoAllineamento.Add(New AppObject.ValueDescriptionItem(1S, "Sinistra"))
            ' Stored values are 1 left, 2 right and 3 centre, but the list shows them in the order
            ' left, centre, right.
            ElencoAllineamento.Add(New AppObject.ValueDescriptionItem(3S, "Centro"))
            ElencoAllineamento.Add(New AppObject.ValueDescriptionItem(2S, "Destra"))
            ImpostaElenco(lueAllineamento, ElencoAllineamento, "StoreValue", "Description")

            ' Key and property fields are hidden from the list. Row records also hide DescCol,
            ' because only columns carry that description.
            HideListGridColumnList("Codice,Tipo,CodStile,Dimensione,NumeroDecimali,Sezione,TipoVisibilita,TipoContenuto,IndiceOrdinamento,AppCambioRidDec,Bordo,Allineamento")
            If Tipo = AppDBBaseClass.TabelleRigheCol.Tipo.Riga Then HideListGridColumnList("DescCol")
            ListGrid.Width = 150
            ListGrid.ColumnCaptionList = "Posizione;Posizione;DescCol;Colonna"

            ' The record at the current position is shown first.
            Dim Chiave() As Object = New Object() {CodiceTabella, TipoRecord, PosizioneCorrente}
            ' The key is code, R/C letter and position, for example {12, "C", 3}. The form seeks
            ' only when SeekRow found a matching record.
            prvTabella.SeekRow(Chiave)
            If Not prvTabella.GetCurrentRow Is Nothing Then Seek(Chiave)
        End Sub

        ''' <summary>
        ''' Binds Dati to the lookup and regenerates its columns. KeyField stores Chiave while only
        ''' the Descrizione column stays visible in the drop-down.
        ''' </summary>
        Private Sub ImpostaElenco(ByVal Elenco As DorleMex.XtraEditors.LookUpEdit, ByVal Dati As Object, ByVal Chiave As String, ByVal Descrizione As String)
            Elenco.Properties.LookUpData.DataSource = Dati
            Elenco.Properties.PopulateColumns()
            Elenco.Properties.LookUpData.DisplayField = Descrizione
            Elenco.Properties.LookUpData.KeyField = Chiave
            For Each Campo As DorleMex.XtraEditors.Controls.LookUpColumnInfo In Elenco.Properties.LookUpData.ListFields
                Campo.Visible = Campo.FieldName = Descrizione
            Next
        End Sub

        Private Sub TabelleRigheCol_BeforeUpdate(ByRef Cancel As Boolean) Handles MyBase.BeforeUpdate
            ' A null Codice marks a record never saved. No editor is bound to Codice or Tipo, so
            ' both are filled here from the form's own values.
            If IsDBNull(prvTabella("Codice")) Then
                prvTabella("Codice") = CodiceTabella
                prvTabella("Tipo") = TipoRecord
            End If
        End Sub

        Private Sub TabelleRigheCol_AfterUpdate() Handles MyBase.AfterUpdate
            ' Passes the saved row together with its Posizione.
            RaiseEvent DataChanged(prvTabella.GetCurrentRow, Tipo, prvTabella("Posizione"))
        End Sub

        ''' <summary>
        ''' The position is kept before the record goes, so AfterDelete can still report it.
        ''' </summary>
        Private Sub TabelleRigheCol_BeforeDelete(ByRef Cancel As Boolean, ByVal DeleteQueryAnnswer As Boolean) Handles MyBase.BeforeDelete
            prvPosizioneEliminata = prvTabella("Posizione")
        End Sub

        Private Sub TabelleRigheCol_AfterDelete(ByVal Cancel As Boolean) Handles MyBase.AfterDelete
            ' A Nothing row tells listeners that the record at that position was deleted. The
            ' event is skipped when the delete was cancelled.
            If Not Cancel Then RaiseEvent DataChanged(Nothing, Tipo, prvPosizioneEliminata)
        End Sub

    End Class
End Namespace
