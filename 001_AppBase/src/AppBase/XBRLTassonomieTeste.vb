Namespace AppBase
    ''' <summary>
    ''' XBRL taxonomies (DETassonomieTeste): description, version, kind and default translation of
    ''' the taxonomies loaded in the archives; only their headers are edited here. The Dati
    ''' anagrafici button opens the master data lines of the selected taxonomy
    ''' (XBRLTassonomieDatiAnagrafici), and from there the values of each company.
    ''' </summary>
    Public Class XBRLTassonomieTeste

        Public AppEnv As AppObject.AppEnv

        Private prvTassonomie As DETassonomieTeste
        Private prvTraduzioni As AppDBBaseClass.Traduzioni
        Private btnDatiAnagrafici As System.Windows.Forms.ToolBarButton

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Private Sub XBRLTassonomieTeste_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            prvTassonomie = New DETassonomieTeste(AppEnv.EnvConnGlobal.Conn, "XBRLTassonomieTeste")
            DataSource = prvTassonomie

            ' DETassonomieTeste writes only the changes to existing headers.
            CmdToolBar.Buttons(0).Visible = False
            CmdToolBar.Buttons(2).Visible = False

            HideListGridColumnList("Codice,Tipo,CodTradDef")
            ListGrid.ColumnCaptionList = "DescTassonomia;Tassonomia;Versione;Versione;Descrizione;Lingua"

            prvTraduzioni = New AppDBBaseClass.Traduzioni(AppEnv.EnvConnGlobal.Conn, "Traduzioni")
            prvTraduzioni.GetTable()
            With CodTradDef.Properties
                .LookUpData.DataSource = prvTraduzioni.GetDataTable
                .PopulateColumns()
                .LookUpData.DisplayField = "Descrizione"
                .LookUpData.KeyField = "Codice"
                .LookUpData.ListFields("Codice").Visible = False
                .LookUpData.ListFields("TabellaGlobale").Visible = False
                .LookUpData.ListFields("EntitaLocale").Visible = False
            End With

            BindComponent(DescTassonomia, "EditValue", "DescTassonomia")
            BindComponent(Versione, "EditValue", "Versione")
            BindComponent(Tipo, "EditValue", "Tipo")
            BindComponent(CodTradDef, "EditValue", "CodTradDef")

            AddToolBarButton(ToolBarButtonStyle.Separator, "", Nothing)
            btnDatiAnagrafici = AddToolBarButton(ToolBarButtonStyle.PushButton, "Dati anagrafici", Nothing)
        End Sub

        Private Sub XBRLTassonomieTeste_CustomButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles MyBase.CustomButtonClick
            If e.Button.Equals(btnDatiAnagrafici) Then
                If prvTassonomie.RecordCount = 0 OrElse prvTassonomie.GetCurrentRow Is Nothing Then Exit Sub
                ApriDatiAnagrafici()
            End If
        End Sub

        ''' <summary>
        ''' Opens the master data lines of the current taxonomy, described in its default translation.
        ''' </summary>
        Protected Function ApriDatiAnagrafici() As XBRLTassonomieDatiAnagrafici
            Dim frmDatiAnagrafici As New XBRLTassonomieDatiAnagrafici
            frmDatiAnagrafici.AppEnv = AppEnv
            frmDatiAnagrafici.Codice = prvTassonomie.Item("Codice")
            frmDatiAnagrafici.CodiceTraduzione = IIf(IsDBNull(prvTassonomie.Item("CodTradDef")), 1, prvTassonomie.Item("CodTradDef"))
            frmDatiAnagrafici.Versione = prvTassonomie.Item("Versione") & ""
            frmDatiAnagrafici.Text = "Dati anagrafici - " & prvTassonomie.Item("DescTassonomia") & " " & prvTassonomie.Item("Versione")
            frmDatiAnagrafici.MdiParent = Me.MdiParent
            frmDatiAnagrafici.Show()
            Return frmDatiAnagrafici
        End Function

    End Class
End Namespace
