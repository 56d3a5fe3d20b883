' Form for editing row structures, built on the multi-page form base. The constructor applies the
' requested UI culture and falls back to the default culture with a message, then builds the
' designer controls. Dispose releases the designer component container before the base cleanup.
' The fields hold the structure and style data objects, the lookup lists, the print and zoom
' helpers, and the localized account-type items.
Imports AppDBBaseClass
Imports System.ComponentModel
Imports DorleMex.XtraBars
Imports DorleMex.XtraEditors
Imports DorleMex.XtraEditors.Repository
Imports AppWindows
Imports DevExpress.XtraGrid.Views.Grid
Imports DorleMex.XtraEditors.Controls

Namespace AppBase
Partial Public Class StruttureRighe
    Inherits MultiplePageForm

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Language goes to the base constructor first. Setting the thread's UI culture comes before
    ''' InitializeComponent, so the controls are built with the chosen culture already in place.
    ''' </summary>
    Public Sub New(ByRef Language As String)
        MyBase.New(Language)
        ' When Language is Nothing the culture is left unchanged and no message appears.
        If Not (Language Is Nothing) Then
            Try
                Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo(Language)
            Catch
                MessageBox.Show("The language you have selected is not avaiable!" + ControlChars.CrLf + _
                                "The application will use the default language", "Application message", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        '-------  INIZIO CODICE DA AGGIUNGERE CON IL CONVERTITORE --------
        '--------- FINE CODICE DA AGGIUNGERE CON IL CONVERTITORE ---------
    End Sub

    ''' <summary>
    ''' The components container is disposed only when disposing is True. The base Dispose is always
    ''' called.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As IContainer

#End Region

    Private StruttConti As DEStruttureRighe
    Private StruttSottoConti As DEStruttureRighe
    Private h As AppDBBaseClass.StruttureRighe
    Private Stili As AppDBBaseClass.Stili
    Private ParamVociConto As AppDBBaseClass.ParametriVociConto
    Private ParamVociSottoConto As AppDBBaseClass.ParametriVociConto
    Private ElencoQuadratura As AppDBBaseClass.ParametriVociConto
    Private ElencoSQuadratura As AppDBBaseClass.ParametriVociConto
    Protected ElencoTipoConto As New ArrayList
    Private ElencoColStampa As New ArrayList
    Private ElencoSomma As New ArrayList
    Private ElencoNatura As New ArrayList
    Private righeTrad As StruttureRigheTrad
    Private WithEvents prvWStili As Stili
    Private WithEvents prvWStiliSC As Stili

    Private BtnTemplate As ToolBarButton
    Private btnStampe As ToolBarButton
    Private WithEvents currZoom As ZoomForm

    Private IsValidating As Boolean = False

    ''' <summary>
    ''' Field initializers run in textual order after the base constructor, so this manager must be
    ''' declared before TipoContoN and TipoContoO, which read from it.
    ''' </summary>
    Private ResourceMgr As Resources.ResourceManager = New Resources.ResourceManager("AppBase._StruttureRighe", System.Reflection.Assembly.GetExecutingAssembly())
    ''' <summary>
    ''' Pairs value "N" with the description under resource key "TipoContoN"; GetObject gives
    ''' Nothing if that key is absent.
    ''' </summary>
    Protected TipoContoN As AppObject.ValueDescriptionItem = New AppObject.ValueDescriptionItem("N", ResourceMgr.GetObject("TipoContoN"))
    Protected TipoContoO As AppObject.ValueDescriptionItem = New AppObject.ValueDescriptionItem("O", ResourceMgr.GetObject("TipoContoO"))
    Public AppEnv As AppObject.AppEnv
    Public CodiceStruttura As Integer
    Public TipoCE As Integer
    Public CodTraduzione As Integer
    Public TipoStruttura As Integer
    Public WithEvents CMStampe As System.Windows.Forms.ContextMenu
    Public EntitaLocale As Boolean = True
    Private flXBRL As Boolean = False
    Private Conto_TipoConto As String

#Region " Codice generato dalla Creazione Guidata Maschere "
#End Region
End Class
End Namespace
