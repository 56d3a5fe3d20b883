' Declares the menu items, toolbar button, context menu, editors, check boxes and labels of
' GestioneBilancioForm as fields shared by every part of the partial class; WithEvents lets
' Handles clauses in any part bind to them.
Namespace AppBase
Partial Public Class GestioneBilancioForm
    Inherits AppWindows.SinglePageForm

    ''' <summary>
    ''' Because each field is WithEvents, assigning a new control instance moves Handles-bound
    ''' handlers to it, and setting the field to Nothing detaches them.
    ''' </summary>
    Public WithEvents MIFalgBilAgg As System.Windows.Forms.MenuItem
    Public WithEvents MIFalgBil As System.Windows.Forms.MenuItem
    Public WithEvents ButtonEditDesc As DorleMex.XtraEditors.ButtonEdit
    Public WithEvents chkSommaIntercompany As DorleMex.XtraEditors.CheckEdit
    Public WithEvents chkIntercompany As DorleMex.XtraEditors.CheckEdit
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents MIImportaBil As System.Windows.Forms.MenuItem
    Public WithEvents MISep1 As System.Windows.Forms.MenuItem
    Public WithEvents LookUpTipoBilancio As DorleMex.XtraEditors.LookUpEdit
    Public WithEvents MIFlagBilRicl As System.Windows.Forms.MenuItem
    Public WithEvents Riclassifica As System.Windows.Forms.ToolBarButton
    Public WithEvents CMGenera As System.Windows.Forms.ContextMenu
    ''' <summary>
    ''' Protected items like this one are reachable from derived forms but, unlike the Public
    ''' fields, not from outside code.
    ''' </summary>
    Protected WithEvents MIRettificheI As System.Windows.Forms.MenuItem
    Public WithEvents MIRI As System.Windows.Forms.MenuItem
    Protected WithEvents MIRettificheICO As System.Windows.Forms.MenuItem
    Protected WithEvents MICOrdine As System.Windows.Forms.MenuItem
    Protected WithEvents MISep3 As System.Windows.Forms.MenuItem
    Public WithEvents chkBloccaBilancio As DorleMex.XtraEditors.CheckEdit
    Public WithEvents LookUpEditHolding As DorleMex.XtraEditors.LookUpEdit
    Public WithEvents Label1 As System.Windows.Forms.Label
End Class
End Namespace
