' Declares the editor, menu, toolbar, image list and grid controls of the TabelleCelle form as
' WithEvents fields, so the form's other partial parts can handle their events through Handles
' clauses.
Namespace AppBase
Partial Public Class TabelleCelle
    Inherits AppWindows.MultiplePageForm

#Region " Windows Form Designer generated code "
    Private WithEvents TipoContenuto As DorleMex.XtraEditors.LookUpEdit
    Private WithEvents Contenuto As DorleMex.XtraEditors.ButtonEdit
    Private WithEvents Stile As DorleMex.XtraEditors.LookUpEdit
    Private WithEvents Allineamento As DorleMex.XtraEditors.LookUpEdit
    Private WithEvents NumeroDecimali As DorleMex.XtraEditors.SpinEdit

#End Region
    ''' <summary>
    ''' These Protected fields are also reachable from forms that inherit TabelleCelle.
    ''' </summary>
    Protected WithEvents Formula As DorleMex.XtraEditors.MemoEdit
    Protected WithEvents FormulaControllo As DorleMex.XtraEditors.MemoEdit
    Protected WithEvents FormulaCambio As DorleMex.XtraEditors.MemoEdit
    Protected WithEvents LocCmdToolBar As System.Windows.Forms.ToolBar
    Protected WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Protected WithEvents ImageList2 As System.Windows.Forms.ImageList
    ''' <summary>
    ''' Unlike the other fields, ContextMenu2 is Public, so code outside the form can reach it.
    ''' </summary>
    Public WithEvents ContextMenu2 As System.Windows.Forms.ContextMenu
    Protected WithEvents VistaTabGrid As AppComponents.AppGrid

End Class
End Namespace
