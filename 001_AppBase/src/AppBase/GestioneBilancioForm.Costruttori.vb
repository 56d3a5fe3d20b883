' Builds and tears down the balance-sheet management form. The parameterless constructor passes
' Nothing to the language constructor. That constructor fills the lists and default state, reads
' localized message strings from the embedded resources, may switch the thread's UI culture, and
' only then builds the controls through InitializeComponent. Dispose releases the designer
' component container before handing off to the base form. The control fields at the end are
' declared WithEvents so handlers elsewhere in the class can bind to them with Handles clauses.
Option Strict Off
Option Explicit On 

Imports AppComponents.MenuXPBasic
Imports AppWindows
Imports Microsoft.Office.Interop.Word
Imports HtmlAgilityPack
Imports AppComponents
Imports System.Data.SqlClient
Imports AppDb
Imports System.Collections
Imports System.Globalization
Imports System.Runtime.InteropServices.Marshal
Imports AppComponents.XBRL
Imports System.Threading
Imports System.Web
Imports Ionic.Zip

Namespace AppBase

    Partial Public Class GestioneBilancioForm
        Inherits SinglePageForm

        Public Sub New()
            ' Passing Nothing skips the culture switch in the other constructor, so the form keeps
            ' the thread's current UI culture.
            Me.New(Nothing)
        End Sub

        Public Sub New(ByRef Language As String)

            ' The base form gets the language first, and the fields below are set only after it
            ' has finished constructing.
            MyBase.New(Language)

            ' The lists start empty rather than Nothing, so other members of the class can add to
            ' them without a null check.
            ElencoArrotonda = New ArrayList
            ElencoTipoBilancio = New ArrayList
            ElencoDivisa = New ArrayList
            Predefinito = True
            BilancioXBRL = False
            CurrOrigine = Origine.Bilancio
            CurrAmbito = 0
            CurrTipoGenerazione = TipoGenerazione.Bilancio
            VediInConsolidato = False
            BilanciImportatiTemp = New ArrayList
            ' Lookups use the resource base name "AppBase._GestioneBilancioForm" in the executing
            ' assembly. A missing entry makes GetObject return Nothing, which CStr passes on as
            ' Nothing.
            ResourceMgr = New System.Resources.ResourceManager("AppBase._GestioneBilancioForm", System.Reflection.Assembly.GetExecutingAssembly())
            ' These strings are read before the culture change below, so they resolve against the
            ' UI culture already current on the thread, not the requested Language.
            Msg01 = CStr(ResourceMgr.GetObject("Msg01"))
            Msg02 = CStr(ResourceMgr.GetObject("Msg02"))
            Msg03 = CStr(ResourceMgr.GetObject("Msg03"))
            Msg04 = CStr(ResourceMgr.GetObject("Msg04"))
            Msg05 = CStr(ResourceMgr.GetObject("Msg05"))
            Msg06 = CStr(ResourceMgr.GetObject("Msg06"))
            Msg07 = CStr(ResourceMgr.GetObject("Msg07"))
            Msg08 = CStr(ResourceMgr.GetObject("Msg08"))
            Msg10 = CStr(ResourceMgr.GetObject("Msg10"))
            Msg11 = CStr(ResourceMgr.GetObject("Msg11"))
            If Not Language Is Nothing Then
                Try
                    ' An unknown culture name throws here. The catch shows a notice, leaves the
                    ' previous UI culture in place, and lets construction continue to
                    ' InitializeComponent.
                    System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(Language)
                Catch e As Exception
                    MessageBox.Show("The language you have selected is not avaiable!" & vbCrLf & "The application will use the default language", "Application message", MessageBoxButtons.OK, MessageBoxIcon.Hand)
                End Try
            End If
            InitializeComponent()
        End Sub

        ''' <summary>
        ''' Managed components are released only when disposing is True, while the base Dispose
        ''' always runs so the form's own handles are freed on both paths.
        ''' </summary>
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>
        ''' Each WithEvents field is assigned by InitializeComponent, which runs last in the
        ''' constructor, so none of them should be read before construction finishes.
        ''' </summary>
        Public WithEvents Label8 As System.Windows.Forms.Label
        Public WithEvents Label20 As System.Windows.Forms.Label
        Public WithEvents Label21 As System.Windows.Forms.Label
        Public WithEvents chkPredefinito As DorleMex.XtraEditors.CheckEdit
        Public WithEvents LookUpTraduzione As DorleMex.XtraEditors.LookUpEdit
        Public WithEvents MIModifica As System.Windows.Forms.MenuItem
        Public WithEvents MITrascodifica As System.Windows.Forms.MenuItem
        Public WithEvents MIRettifiche As System.Windows.Forms.MenuItem
        Public WithEvents Label16 As System.Windows.Forms.Label
        Public WithEvents Label17 As System.Windows.Forms.Label
        Public WithEvents Label18 As System.Windows.Forms.Label
        Public WithEvents Label2 As System.Windows.Forms.Label
        Public WithEvents CMBilancio As System.Windows.Forms.ContextMenu
        Public WithEvents CMStampe As System.Windows.Forms.ContextMenu
        Public WithEvents MICopiaBilancio As System.Windows.Forms.MenuItem
        Public WithEvents MIElimina As System.Windows.Forms.MenuItem
        Public WithEvents MITDB As System.Windows.Forms.MenuItem
        Public WithEvents MIBT As System.Windows.Forms.MenuItem
        Public WithEvents MIBilancio As System.Windows.Forms.MenuItem
        Public WithEvents ToolBar1 As System.Windows.Forms.ToolBar
        Public WithEvents Dettaglio As System.Windows.Forms.ToolBarButton
        Public WithEvents DatiBilancio As System.Windows.Forms.ToolBarButton
        Public WithEvents Nuovo As System.Windows.Forms.ToolBarButton
        Public WithEvents Stampe As System.Windows.Forms.ToolBarButton
        Public WithEvents Label6 As System.Windows.Forms.Label
        Public WithEvents Trascodifica As System.Windows.Forms.ToolBarButton
        Public WithEvents Rettifiche As System.Windows.Forms.ToolBarButton
        Public WithEvents MenuItem5 As System.Windows.Forms.MenuItem
        Public WithEvents MIEsporta As System.Windows.Forms.MenuItem
        Public WithEvents Aggregato As System.Windows.Forms.ToolBarButton

    End Class

End Namespace
