Imports System.Data.OleDb

Imports AppBase
Imports AppObject
Imports AppComponents

Public Class QuadraturaLayoutRend
    Inherits QuadraturaLayout

#Region "Form Style"
Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()


	' These labels are shown and raised above the base controls in z-order, so they are not hidden
	' behind them.
	Me.Label1.Visible = True
	Me.Label1.BringToFront()
	Me.Label10.BringToFront()

	Me.Label4.BringToFront()
	Me.Label5.BringToFront()
	Me.Label7.BringToFront()
	Me.Label8.BringToFront()

    'Add any initialization after the InitializeComponent() call

End Sub
#End Region

End Class
