' Extends the layout-parameters form. It passes the reference value to the base form and also
' keeps its own copy. At load it fills two category descriptions from resources and shows one of
' them in TxtBil.
Imports System.Data.OleDb

Imports AppBase
Imports AppComponents

Public Class ParametriLayoutRend
	Inherits ParametriLayout

	Dim ResourceMgr As Resources.ResourceManager = New Resources.ResourceManager(GetType(LangDesc))
	Dim prvRendicontoRif As Integer

#Region "Form Style"
Public Sub New(ByVal RendicontoRif As Integer)
    MyBase.New(RendicontoRif)

    'This call is required by the Windows Form Designer.
    InitializeComponent()

	Me.LTipoConto.BringToFront()
	prvRendicontoRif = RendicontoRif
	'Add any initialization after the InitializeComponent() call

End Sub
#End Region

Private Sub ParametriLayoutRend_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
	Me.CategBil_Soc.Description = CType(Me.ResourceMgr.GetObject("ParametriLayoutRend_CategBil_Soc"), String)
	Me.CategBil_Ret.Description = CType(Me.ResourceMgr.GetObject("ParametriLayoutRend_CategBil_Ret"), String)
	' Only the value 1 selects the Società description. Any other value, including 0, shows the
	' Ret description.
	If prvRendicontoRif = 1 Then
		Me.TxtBil.Text = Me.CategBil_Soc.Description
	Else
		Me.TxtBil.Text = Me.CategBil_Ret.Description
	End If
End Sub

End Class
