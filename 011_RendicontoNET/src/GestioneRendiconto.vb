' Adapts the generic budget management form to the rendiconto. At load it swaps captions and
' messages for localized strings and hides some menu entries. Each menu or toolbar handler builds
' the rendiconto-specific child form and passes it to the matching base-class Open method. Some
' child forms are kept in fields and reused until disposed, while others are rebuilt on every
' click. Clicks this form does not recognise go to the base handler.
Imports System.Data.SqlTypes

Imports AppBase
Imports AppWindows
Imports AppComponents
Imports AppDb

Public Class GestioneRendiconto
	Inherits GestioneBilancioForm

	''' <summary>
	''' Lookups use keys prefixed "GestioneRendiconto_". ResourceManager.GetObject returns Nothing
	''' for a missing key, so a missing key leaves the caption or message empty rather than raising
	''' an error.
	''' </summary>
	Dim ResourceMgr As Resources.ResourceManager = New Resources.ResourceManager(GetType(LangDesc))

#Region "Form Controls"
	''' <summary>
	''' Two separate instances let copy and transcoding selections raise their own SelectedRow
	''' events. WithEvents is required for the Handles clauses on the two SelectedRow handlers.
	''' </summary>
	Private WithEvents SelBilCopia As SelezionaRendiconto
	Private WithEvents SelBilTrascodifica As SelezionaRendiconto
#End Region

#Region "Form Members"
	''' <summary>
	''' These forms are cached between clicks so that a second click re-activates the open window
	''' instead of opening a duplicate.
	''' </summary>
	Dim frmDatiBilancioRend As ImportaDatiExtRend
	Dim frmDettaglioRend As DettaglioRendiconto


#End Region

Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call

	CmdToolBar.ButtonSize = New Size(0, 0)
	' Repaints the toolbar so the new button size takes effect.
	CmdToolBar.Invalidate()

End Sub

#Region "Form Loading"
	Private Sub GestioneRendiconto_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

		'---> Forzo il ridisegno della form
		Me.Height += 1
		Me.Height -= 1

		' These messages fill the inherited Msg fields. GestioneRendiconto_Msg08 is read again as
		' the title of the print zoom window.
		Msg01 = CType(ResourceMgr.GetObject("GestioneRendiconto_Msg01"), String)
		Msg02 = CType(ResourceMgr.GetObject("GestioneRendiconto_Msg02"), String)
		Msg03 = CType(ResourceMgr.GetObject("GestioneRendiconto_Msg03"), String)
		Msg04 = CType(ResourceMgr.GetObject("GestioneRendiconto_Msg04"), String)
		Msg05 = CType(ResourceMgr.GetObject("GestioneRendiconto_Msg05"), String)
		Msg06 = CType(ResourceMgr.GetObject("GestioneRendiconto_Msg06"), String)
		Msg07 = CType(ResourceMgr.GetObject("GestioneRendiconto_Msg07"), String)
		Msg08 = CType(ResourceMgr.GetObject("GestioneRendiconto_Msg08"), String)

		ListGrid.ColumnCaption("DescBilancio") = CType(ResourceMgr.GetObject("GestioneRendiconto_colDescrizione"), String)
		MIFalgBil.Text = CType(ResourceMgr.GetObject("GestioneRendiconto_MIFlagBil"), String)
		MIFalgBilAgg.Text = CType(ResourceMgr.GetObject("GestioneRendiconto_MIFlagBilAgg"), String)
		MIFlagBilRicl.Text = CType(ResourceMgr.GetObject("GestioneRendiconto_MIFlagBilRicl"), String)
		MIImportaBil.Text = CType(ResourceMgr.GetObject("GestioneRendiconto_MIImportaBil"), String)
		btnDatiBilancio.Text = CType(ResourceMgr.GetObject("GestioneRendiconto_btnDatiBilancio"), String)
		btnDettaglio.Text = CType(ResourceMgr.GetObject("GestioneRendiconto_btnDettaglio"), String)

		' Hides the separator and the three listed menu items on this screen only.
		MISep3.Visible = False
		MIRettificheI.Visible = False
		MIRettificheICO.Visible = False
		MIRI.Visible = False
		MICOrdine.Text = "Movimenti Quote"
		Me.miNoteDiBilancio.Text = ""
		Me.Text = "Rendiconto fondi"
		'---> Stampe Base
		Me.miNoteDiBilancio.Text = "Note Rendiconto"

	End Sub

#End Region

#Region "Form Interface"

#Region "Menu Management"
	''' <summary>
	''' The selector is created once and reused while it is alive. It is handed to the base opener
	''' on every click, whether it is new or just re-activated.
	''' </summary>
	Protected Overrides Sub MICopiaBilancio_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		'---> Controlla se la form SelBilCopia è attiva
		If SelBilCopia Is Nothing OrElse SelBilCopia.IsDisposed Then
			SelBilCopia = New SelezionaRendiconto
		Else
			SelBilCopia.Activate()
		End If

		Me.OpenSelezionaBilancio(SelBilCopia)
	End Sub

	Protected Overrides Sub MICopiaTrascodifica_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		If SelBilTrascodifica Is Nothing OrElse SelBilTrascodifica.IsDisposed Then
			SelBilTrascodifica = New SelezionaRendiconto
		Else
			SelBilTrascodifica.Activate()
		End If

		Me.OpenTrascSelezionaBilancio(SelBilTrascodifica)
	End Sub

	''' <summary>
	''' The menu item was renamed "Movimenti Quote" at load. It opens the adjustments of the
	''' group that the base screen keeps for this item (ContiOrdine), while the toolbar
	''' adjustments button uses the Società group.
	''' </summary>
	Protected Overrides Sub MICOrdine_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		' A new RettificheRend is built on each click and is not cached.
		Dim prvRettifiche As New RettificheRend
		Me.OpenFormRettifiche(prvRettifiche, DERettificheTeste.GruppiRettifiche.ContiOrdine)
	End Sub

	Protected Overrides Sub MIB_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		' The window title comes from the same resource as Msg08.
		currZoomStampe = New ZoomForm
		currZoomStampe.Text = CType(ResourceMgr.GetObject("GestioneRendiconto_Msg08"), String)
		Me.OpenFormZoomStampe(currZoomStampe)
	End Sub

	Protected Overrides Function CreateParametriLayoutForm() As ParametriLayout
		' Passing 1 makes ParametriLayoutRend show the Società category description when it loads.
		Return New ParametriLayoutRend(1)
	End Function

	''' <summary>
	''' Relays the event from this class's own selector field to the base handler, passing the row
	''' and connection through ByRef.
	''' </summary>
	Protected Overloads Sub SelBilCopia_SelectedRow(ByRef Row As DataRow, ByRef Conn As AppDb.AppDbConnection) Handles SelBilCopia.SelectedRow
		MyBase.SelBilCopia_SelectedRow(Row, Conn)
	End Sub

	Protected Overloads Sub SelBilTrascodifica_SelectedRow(ByRef Row As DataRow, ByRef Conn As AppDb.AppDbConnection) Handles SelBilTrascodifica.SelectedRow
		MyBase.SelBilTrascodifica_SelectedRow(Row, Conn)
	End Sub
#End Region

#End Region

#Region "Toolbar Management"
	Protected Overrides Sub GestioneBilancioForm_CustomButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs)
		' Select Case True picks the first branch whose button matches the one clicked. Buttons
		' not listed fall through to the base implementation.
		Select Case True
			Case e.Button.Equals(btnDatiBilancio)
				'---> Controlla se la form è già stata costruita
				If frmDatiBilancioRend Is Nothing OrElse frmDatiBilancioRend.IsDisposed Then
					frmDatiBilancioRend = New ImportaDatiExtRend
				Else
					frmDatiBilancioRend.Activate()
				End If

				Me.OpenFormImportaDatiBilancio(frmDatiBilancioRend)

			Case e.Button.Equals(btnTrascodifica)
				' Transcoding and aggregation forms are built fresh each time, unlike the cached
				' import and detail forms.
				Dim prvTrascRend As New TrascodificaRend

				Me.OpenFormTrascodifica(prvTrascRend)

			Case e.Button.Equals(btnAggregato)
				Dim prvRegole As New RegoleAggregato

				Me.OpenFormParametriAggregatore(prvRegole)

			Case e.Button.Equals(btnDettaglio)
				'---> Controlla se la form Dettaglio è già costruita
				If frmDettaglioRend Is Nothing OrElse frmDettaglioRend.IsDisposed Then
					frmDettaglioRend = New DettaglioRendiconto
				Else
					frmDettaglioRend.Activate()
				End If

				Me.OpenFormDettaglioBilancio(frmDettaglioRend)

			Case e.Button.Equals(btnRettifiche)
				Dim prvRettifiche As New RettificheRend
				' Uses the Società group, whereas the "Movimenti Quote" menu item uses
				' ContiOrdine.
				Me.OpenFormRettifiche(prvRettifiche, DERettificheTeste.GruppiRettifiche.Società)

			Case Else
				MyBase.GestioneBilancioForm_CustomButtonClick(sender, e)
		End Select
	End Sub

#End Region

End Class
