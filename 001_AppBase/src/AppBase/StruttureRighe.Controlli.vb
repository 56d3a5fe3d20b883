' Declares the form's editors, labels, panels and menu items as WithEvents fields, so the Handles
' clauses in the other partial files of StruttureRighe attach to them. Editors with an S prefix
' serve sub-account rows of StruttSottoConti, while their unprefixed twins serve account rows of
' StruttConti. The panel fields drive when the balancing lists are reloaded.
Namespace AppBase
Partial Class StruttureRighe
    Inherits AppWindows.MultiplePageForm

    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    ''' <summary>
    ''' Closing this lookup requeries ElencoSQuadratura for the chosen category and rebuilds the
    ''' SQuadratura columns.
    ''' </summary>
    Friend WithEvents SCategoria As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents Somma As DorleMex.XtraEditors.LookUpEdit
    ''' <summary>
    ''' Escludi and LEscludi are shown only while STipoConto holds "N".
    ''' </summary>
    Friend WithEvents Escludi As DorleMex.XtraEditors.CheckEdit
    Friend WithEvents Rettifiche As DorleMex.XtraEditors.CheckEdit
    Friend WithEvents SColonnaStampa As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents SDecimali As DorleMex.XtraEditors.SpinEdit
    Friend WithEvents SContoEsterno As DorleMex.XtraEditors.TextEdit
    Friend WithEvents SQuadratura As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents STipoConto As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents SSottoConto As DorleMex.XtraEditors.TextEdit
    Friend WithEvents SConto As DorleMex.XtraEditors.TextEdit
    ''' <summary>
    ''' Each time this panel becomes visible, it reloads the Quadratura list for the current
    ''' Categoria and sets which description buttons are enabled.
    ''' </summary>
    Friend WithEvents DatiConto As AppComponents.EnhPanel
    Friend WithEvents CodStile As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents LFormulaPer As System.Windows.Forms.Label
    Friend WithEvents FormulaPer As DorleMex.XtraEditors.MemoEdit
    Friend WithEvents LFormula As System.Windows.Forms.Label
    Friend WithEvents LColonnaStampa As System.Windows.Forms.Label
    Friend WithEvents LDecimali As System.Windows.Forms.Label
    Friend WithEvents LStile As System.Windows.Forms.Label
    Friend WithEvents LCategoria As System.Windows.Forms.Label
    Friend WithEvents LTipoConto As System.Windows.Forms.Label
    Friend WithEvents LDescrizione As System.Windows.Forms.Label
    Friend WithEvents LConto As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Intestazione As System.Windows.Forms.Label
    Friend WithEvents Categoria As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents Formula As DorleMex.XtraEditors.MemoEdit
    Friend WithEvents ColonnaStampa As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents Quadratura As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents TipoConto As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents SottoConto As DorleMex.XtraEditors.TextEdit
    Friend WithEvents Conto As DorleMex.XtraEditors.TextEdit
    Friend WithEvents SDecimaliSD As DorleMex.XtraEditors.SpinEdit
    Friend WithEvents Label11 As System.Windows.Forms.Label
    ''' <summary>
    ''' Decimali and DecimaliSD share the IsValidating flag. A negative value becomes null, and so
    ''' does a zero entered into an editor that was empty when validation began.
    ''' </summary>
    Friend WithEvents DecimaliSD As DorleMex.XtraEditors.SpinEdit
    Friend WithEvents LEscludi As System.Windows.Forms.Label
    Friend WithEvents LNaturaConto As System.Windows.Forms.Label
    Friend WithEvents NaturaConto As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Each click flips the check mark and shows or hides the grid search bar to match.
    ''' </summary>
    Friend WithEvents AttivaFiltroRighe As System.Windows.Forms.MenuItem
    Friend WithEvents AnnullaFiltroColona As System.Windows.Forms.MenuItem
    Friend WithEvents AnnullaTuttiIFiltri As System.Windows.Forms.MenuItem
    Friend WithEvents Decimali As DorleMex.XtraEditors.SpinEdit
    ''' <summary>
    ''' Attivo, Passivo, Costo and Ricavo each apply one TipoConto letter as a filter on GridView2.
    ''' </summary>
    Friend WithEvents Attivo As System.Windows.Forms.MenuItem
    Friend WithEvents Passivo As System.Windows.Forms.MenuItem
    Friend WithEvents Costo As System.Windows.Forms.MenuItem
    Friend WithEvents Ricavo As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Removes only the TipoConto filter.
    ''' </summary>
    Friend WithEvents Tutti As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Filters for both R and C through a pattern that carries its own quote.
    ''' </summary>
    Friend WithEvents ContoEconomico As System.Windows.Forms.MenuItem
    Public WithEvents Label5 As System.Windows.Forms.Label
    ''' <summary>
    ''' Setting this to "F" on a sub-account also marks its account "F".
    ''' </summary>
    Public WithEvents SVediInConsolid As DorleMex.XtraEditors.CheckEdit
    Public WithEvents Label4 As System.Windows.Forms.Label
    ''' <summary>
    ''' A change here is copied to every sub-account row with the same Conto.
    ''' </summary>
    Public WithEvents VediInConsolid As DorleMex.XtraEditors.CheckEdit
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    ''' <summary>
    ''' Its items are all unchecked before the chosen one is checked.
    ''' </summary>
    Friend WithEvents SelezionaTipoConto As System.Windows.Forms.MenuItem
    Public WithEvents CapitaleNetto As System.Windows.Forms.MenuItem
End Class
End Namespace
