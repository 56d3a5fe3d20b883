' Edits the rows of CapitoliStandard in a list and detail form. On load it binds the list grid and
' the Capitolo and Descrizione text boxes to that source. Before a new record is entered, it
' proposes the next Capitolo number. It shows a message when a save breaks the index, and raises
' CapitoloChenged when the form closes.
Imports DorleMex.XtraEditors
Imports DevExpress.XtraGrid.Views.Grid
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports AppComponents


Namespace AppBase
Partial Public Class Capitoli

    Inherits AppWindows.SinglePageForm

    ''' <summary>
    ''' Must be assigned before the form loads, because Load sets it as the DataSource.
    ''' </summary>
    Public CapitoliStandard As AppDBBaseClass.NotaCapitoli

    Public Event CapitoloChenged()

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub Capitoli_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ListGrid.Width = 200
        Me.DataSource = CapitoliStandard

        Me.HideListGridColumnList("NotaID")

        Me.BindComponent(Capitolo, "Text", "Capitolo")
        Me.BindComponent(Descrizione, "Text", "Descrizione")

        ListGrid.ColumnCaption("Capitolo") = "Sezione"
        ListGrid.ColumnWidthList = "50,150"

    End Sub

    Private Sub Capitoli_BeforeExecDataEntryCommand() Handles Me.BeforeExecDataEntryCommand
        If (Me.OperationSelected = Operation.NEW_RECORD) Then
            ' For example, if GetMaxCapitolo returns 7, the new record starts with Capitolo 8.
            CapitoliStandard.DefaultValues("Capitolo") = CapitoliStandard.GetMaxCapitolo() + 1
        End If
    End Sub

    Private Sub Capitoli_RowIndexViolatedError() Handles Me.RowIndexViolatedError
        MsgBox("Violazione di indice, valore già utilizzato. Controllare campo [Sezione]. Impossibile salvare.", MsgBoxStyle.Critical)
    End Sub

    Private Sub Capitoli_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' Raised on every close, whether or not anything was edited or saved.
        RaiseEvent CapitoloChenged()
    End Sub
End Class
End Namespace
