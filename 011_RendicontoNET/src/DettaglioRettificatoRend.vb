Imports System.Windows.Forms.VisualInheritanceAttribute

Imports System.Data.OleDb
Imports System.Data.SqlTypes
Imports System.Data.OleDb.OleDbType

Imports AppBase
Imports AppObject
Imports AppWindows
Imports AppComponents

Public Class DettaglioRettificatoRend
	Inherits DettaglioRettificato

#Region "Form Style"
Public Sub New()
    MyBase.New(Nothing)

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call

End Sub
#End Region

	''' <summary>
	''' Overriding this factory makes the fund version of the squaring layout the one that gets
	''' created.
	''' </summary>
	Protected Overrides Function CreateFormQuadraturaLayout() As QuadraturaLayout
		Return New QuadraturaLayoutRend
	End Function

End Class
