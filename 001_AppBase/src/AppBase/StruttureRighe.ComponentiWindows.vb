' Declares one public menu item and two protected button editors as WithEvents fields of the form,
' so Handles clauses can attach to their events.
Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Imports AppDbClass.Database
Imports AppDbClass.RegRow
Imports DorleMex.XtraEditors.Controls
Imports AppComponents.VisualControls
Imports AppWindows
Imports System.Windows.Forms
Imports AppObject

Namespace AppBase
Partial Public Class StruttureRighe
    Inherits MultiplePageForm

#Region " Componenti Windows "
    Public WithEvents ContoOrdine As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Protected access lets forms deriving from StruttureRighe reach these editors and handle
    ''' their events.
    ''' </summary>
    Protected WithEvents SDescrizione As DorleMex.XtraEditors.ButtonEdit
    Protected WithEvents Descrizione As DorleMex.XtraEditors.ButtonEdit
#End Region

End Class
End Namespace
