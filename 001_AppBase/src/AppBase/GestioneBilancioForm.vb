' Holds the state of a form derived from AppWindows.SinglePageForm. It keeps data-access objects
' from AppDBBaseClass, untyped lists, child windows, ids and flags, toolbar buttons, menus and
' editor controls as fields, and declares no methods. Fields marked WithEvents let handlers bind
' to their objects' events through Handles clauses, and their Protected members can be reached
' from derived forms.
Imports DorleMex.Utils
Imports DorleMex.XtraBars
Imports DorleMex.XtraEditors
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports AppDBBaseClass

Namespace AppBase
    Partial Public Class GestioneBilancioForm
        Inherits AppWindows.SinglePageForm

        Protected frmDatiBilancio As ImportaDatiExt
        Private prvAziende As AppDBBaseClass.Aziende
        Protected prvParametriBilancio As AppDBBaseClass.ParametriBilancio
        Private prvContatore As AppDBBaseClass.Contatore
        ''' <summary>
        ''' Because the field is WithEvents, any Handles clause on its events follows whatever
        ''' instance it holds: assigning a new object detaches the old one's handlers and attaches
        ''' the new one's, and assigning Nothing detaches them all.
        ''' </summary>
        Protected WithEvents prvTesteBilancio As AppDBBaseClass.BilanciTeste
        Private prvTipoBilancio As AppDBBaseClass.TipoBilancio
        ''' <summary>
        ''' These ArrayList fields are untyped, so every element comes back as Object and needs a
        ''' cast when read; each one is Nothing until it is assigned.
        ''' </summary>
        Private ElencoArrotonda As ArrayList
        Private ElencoTipoBilancio As ArrayList
        Private ElencoDivisa As ArrayList
        Private prvDivise As AppDBBaseClass.Divise
        Protected prvStrutture As AppDBBaseClass.StruttureTeste
        Protected prvRiclassifiche As AppDBBaseClass.StruttureRiclassificheTeste
        Private prvTraduzioni As AppDBBaseClass.Traduzioni
        Private prvMenu As AppDBBaseClass.Menu
        ''' <summary>
        ''' Three ZoomForm fields are each declared WithEvents, so each can have its own Handles
        ''' handlers even though they share a type. The two Protected ones can also be reassigned by
        ''' derived forms.
        ''' </summary>
        Private WithEvents currZoom As AppWindows.ZoomForm
        Protected WithEvents currZoomStampe As AppWindows.ZoomForm
        Protected WithEvents currZoomRiclassifiche As AppWindows.ZoomForm
        ''' <summary>
        ''' Two fields of the same type are kept apart, so a Handles clause names one field and its
        ''' events never reach the other field's handlers.
        ''' </summary>
        Private WithEvents SelBilTrascodifica As SelezionaBilancio
        Private WithEvents SelBilCopia As SelezionaBilancio
        Private prvTrascodifica As TrascodificaValorizzata
        Private frmDettaglioBilancio As DettaglioBilancio

        Private EnvLocalTmp As AppObject.EnvConn

        ''' <summary>
        ''' Both flags are False until something sets them.
        ''' </summary>
        Private Predefinito As Boolean
        Private BilancioXBRL As Boolean

        Private WithEvents wView As GridView
        Protected BilAggregato As AggregatoreBilanci
        Protected BilRiclassificato As BilancioRiclassificato
        Protected CurrOrigine As Origine
        ''' <summary>
        ''' Like the other Int32 fields below, this is zero until assigned, so zero is what code
        ''' reads before any value is stored.
        ''' </summary>
        Protected CurrAmbito As Int32
        Protected CurrTipoGenerazione As TipoGenerazione
        Protected VediInConsolidato As Boolean

        Private _PeriodoId As Int32
        Private _BilancioId As Int32
        Private wBilancioId As Int32
        Private wCodStruttura As Int32
        Private BilanciImportatiTemp As ArrayList
        Private WithEvents ImpBilancio As ImportaEsportaBilanci
        ''' <summary>
        ''' As a Public field, any code holding the form can read or replace AppEnv directly, with
        ''' no property to check the value.
        ''' </summary>
        Public AppEnv As AppObject.AppEnv

        Private ResourceMgr As Resources.ResourceManager

        'Msg locali
        Protected Msg01 As String
        ''' <summary>
        ''' Protected strings are Nothing until assigned, and derived forms can read or overwrite
        ''' them.
        ''' </summary>
        Protected Msg02 As String
        Protected Msg03 As String
        Protected Msg04 As String
        Protected Msg05 As String
        Protected Msg06 As String
        Protected Msg07 As String
        Protected Msg08 As String
        Protected Msg10 As String
        Protected Msg11 As String

        ''' <summary>
        ''' None of these buttons is WithEvents. A Windows Forms ToolBarButton raises no Click event
        ''' of its own, since clicks arrive through the ToolBar's ButtonClick event with the pressed
        ''' button in its arguments. These fields therefore serve to compare against that button.
        ''' </summary>
        Protected btnNuovo As System.Windows.Forms.ToolBarButton
        Protected btnModifica As System.Windows.Forms.ToolBarButton
        Protected btnElimina As System.Windows.Forms.ToolBarButton
        Protected btnDatiBilancio As System.Windows.Forms.ToolBarButton
        Protected btnTrascodifica As System.Windows.Forms.ToolBarButton
        Protected btnGenera As System.Windows.Forms.ToolBarButton
        Protected btnRettifiche As System.Windows.Forms.ToolBarButton
        Protected btnDettaglio As System.Windows.Forms.ToolBarButton
        Protected btnAggregato As System.Windows.Forms.ToolBarButton
        Protected btnRiclassifica As System.Windows.Forms.ToolBarButton
        Protected btnStampe As System.Windows.Forms.ToolBarButton

        ''' <summary>
        ''' Public and Friend WithEvents controls can be reached from outside the class, by any code
        ''' or by code in the same assembly, and keep their Handles bindings when they are
        ''' reassigned.
        ''' </summary>
        Public WithEvents cmRiclassifica As System.Windows.Forms.ContextMenu
        Friend WithEvents miAggiornaRiclassifica As System.Windows.Forms.MenuItem
        Public WithEvents lblRiclassifica As System.Windows.Forms.Label
        Friend WithEvents LookUpStrRiclassifica As DorleMex.XtraEditors.LookUpEdit
        Public WithEvents MIRiclassifica As System.Windows.Forms.MenuItem
        Public WithEvents cmAppunti As System.Windows.Forms.ContextMenu
        Public WithEvents miNoteDiBilancio As System.Windows.Forms.MenuItem
        Public WithEvents MIBilancioXBRL As System.Windows.Forms.MenuItem

        Private components As ComponentModel.IContainer
        Friend WithEvents Label7 As System.Windows.Forms.Label
        Friend WithEvents LookUpSecondaDivisa As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents LookUpStrBilancio As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
        Friend WithEvents LookUpPrimaDivisa As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents Genera As System.Windows.Forms.ToolBarButton
        Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
        Friend WithEvents ToolBarButton3 As System.Windows.Forms.ToolBarButton
        Friend WithEvents CMTrascodifica As System.Windows.Forms.ContextMenu
        Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
        Friend WithEvents MIAggiornaStruttura As System.Windows.Forms.MenuItem
        Friend WithEvents MICopiaTrascodifica As System.Windows.Forms.MenuItem
        Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
        Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
        ''' <summary>
        ''' The PD and SD groups each hold the same three controls: one LookUpEdit and two
        ''' SpinEdits.
        ''' </summary>
        Friend WithEvents LookUpArrotondaPD As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents SpinDecSottocontoPD As DorleMex.XtraEditors.SpinEdit
        Friend WithEvents SpinDecContoPD As DorleMex.XtraEditors.SpinEdit
        Friend WithEvents LookUpArrotondaSD As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents SpinDecSottocontoSD As DorleMex.XtraEditors.SpinEdit
        Friend WithEvents SpinDecContoSD As DorleMex.XtraEditors.SpinEdit
        Friend WithEvents MISep2 As System.Windows.Forms.MenuItem
        Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
        Friend WithEvents LookUpEdit1 As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents SpinEdit1 As DorleMex.XtraEditors.SpinEdit
        Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
        Friend WithEvents Label5 As System.Windows.Forms.Label
        Friend WithEvents Label9 As System.Windows.Forms.Label
        ''' <summary>
        ''' These MenuItem fields are WithEvents, so their Click events can be handled with Handles
        ''' clauses on these names.
        ''' </summary>
        Friend WithEvents MIR As System.Windows.Forms.MenuItem
        Friend WithEvents MIRC As System.Windows.Forms.MenuItem
        Friend WithEvents MICancellaTrascodifica As System.Windows.Forms.MenuItem
        Friend WithEvents CMRettifiche As System.Windows.Forms.ContextMenu
        Friend WithEvents MIDBCE As System.Windows.Forms.MenuItem

    End Class
End Namespace
