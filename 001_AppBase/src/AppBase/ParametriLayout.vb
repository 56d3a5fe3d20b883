Imports DorleMex.Utils
Imports DorleMex.XtraEditors.Controls
Imports DorleMex.XtraEditors
Imports AppObject

Namespace AppBase
Public Class ParametriLayout

	''' <summary>
	''' Keeps the caller's UI culture: the screens that print set it when they open.
	''' </summary>
	Public Sub New(ByVal BilancioRif As Int32)
		Me.New(Nothing, BilancioRif)
	End Sub

	Public Sub New(ByRef Language As String, ByVal BilancioRif As Int32)
		MyBase.New()

		'This call is required by the Windows Form Designer.
		If (Not Language Is Nothing) Then
			Try
				' This must run before InitializeComponent, because ApplyResources reads the
				' current UI culture when it loads the layout.
				System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(Language)
			Catch
				' If the culture name is rejected, the thread keeps its current UI culture.
				MessageBox.Show("The language you have selected is not avaiable!" + Chr(13) + Chr(10) + _
							"The application will use the default language", "Application message", MessageBoxButtons.OK, MessageBoxIcon.Stop)
			End Try
		End If
		InitializeComponent()
		'Add any initialization after the InitializeComponent() call

		prvBilancioRif = BilancioRif

	End Sub

#Region " Variabili locali "
	'PUBLIC
	Public CategoriaBilancio As CategoriaBilancio
	Public TipoImporto As Analizzatore.TipiImporto
	Public EscludiCommenti As Char = "F"
	Public EscludiSottoconti As Char = "F"
	Public EscludiSottocontiAZero As Char = "F"
	Public EscludiContiAZero As Char = "F"
	Public EscludiSoloContiConTuttiSottocontiAZero As Char = "F"
	Public VisualizzaGenerazione As Char = "F"
	Public FormatoTabellePredefinito As Char = "T"
	Public OrientamentoOrizzontale As Char = "F"
	Private ElencoInsiemiDati As New ArrayList
	Private ElencoTipoBilancio As New ArrayList
	'PRIVATE
	Private prvBilancioRif As Int32

	Private ResourceMgr As System.Resources.ResourceManager = New System.Resources.ResourceManager("AppBase._ParametriLayout", System.Reflection.Assembly.GetExecutingAssembly())

	'PROTECT
	Protected CategBil_Soc As New ValueDescriptionItem(CategoriaBilancio.Bilancio, ResourceMgr.GetObject("Bilancio"))
	''' <summary>
	''' Field initializers run in declaration order right after MyBase.New, before the culture
	''' switch in the constructor, so ResourceMgr must stay declared above these and their captions
	''' use the thread's UI culture at that point.
	''' </summary>
	Protected CategBil_Ret As New ValueDescriptionItem(CategoriaBilancio.BILANCIO_RETTIFICATO, ResourceMgr.GetObject("BilancioRettificato"))

#End Region

#Region " Methods "
	Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles Button1.Click
		' The balance category comes from the constructor argument, not from the form.
		CategoriaBilancio = prvBilancioRif
		' CheckEdit2 is never read: an unchecked CheckEdit1 selects the second currency.
		TipoImporto = IIf(CheckEdit1.EditValue, Analizzatore.TipiImporto.PRIMA_DIVISA, Analizzatore.TipiImporto.SECONDA_DIVISA)
		EscludiCommenti = IIf(CheckEdit5.EditValue, "T", "F")
		' Flags are only ever set to "T" here and otherwise keep their field values; case 4
		' changes none of them.
		Select Case LookUpDati.EditValue
			Case 1 ' Non sviluppare i sottoconti
				EscludiSottoconti = "T"
			Case 2 ' Non sviluppare i sottoconti e visualizza solo i conti a saldo non zero
				EscludiSottoconti = "T"
				EscludiContiAZero = "T"
			Case 3 ' Non sviluppare i sottoconti e visualizza solo i conti a saldo non zero e non visualizzare i conti nei quali sono presenti sottoconti a saldo zero (anche se gli stessi hanno un saldo non zero)
				EscludiSottoconti = "T"
				EscludiContiAZero = "T"
				EscludiSoloContiConTuttiSottocontiAZero = "T"
			Case 4 ' Visualizza tutti i sottoconti e tutti i conti
			Case 5 ' Visualizza tutti i sottoconti a saldo non zero
				EscludiSottocontiAZero = "T"
			Case 6 ' Visualizza tutti i sottoconti e visualizza solo i conti a saldo non zero non visualizzare i conti senza sottoconti che hanno saldo zero e non visualizzare i conti nei quali sono presenti sottoconti a saldo zero (anche se gli stessi hanno un saldo diverso da zero)
				EscludiSottocontiAZero = "T"
				EscludiContiAZero = "T"
				EscludiSoloContiConTuttiSottocontiAZero = "T"
		End Select
		VisualizzaGenerazione = IIf(CheckEdit7.EditValue, "T", "F")
		FormatoTabellePredefinito = IIf(CheckEdit8.EditValue, "T", "F")
		OrientamentoOrizzontale = IIf(CEOrientamento.EditValue, "T", "F")
	End Sub

	Private Sub ParametriNota_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

		' Setup runs only at run time.
		If Me.DesignMode = True Then
		Else
			ElencoTipoBilancio.Add(CategBil_Soc)
			ElencoTipoBilancio.Add(CategBil_Ret)
			' Any value other than Bilancio shows the adjusted balance caption.
			If prvBilancioRif = CategoriaBilancio.Bilancio Then
				TxtBil.Text = CategBil_Soc.Description
			Else
				TxtBil.Text = CategBil_Ret.Description
			End If
			TxtBil.Properties.ReadOnly = True
			' Values 1 to 6 must match the cases in Button1_Click.
			ElencoInsiemiDati.Add(New ValueDescriptionItem(1, ResourceMgr.GetObject("ElencoInsiemiDati_1")))
			ElencoInsiemiDati.Add(New ValueDescriptionItem(2, ResourceMgr.GetObject("ElencoInsiemiDati_2")))
			ElencoInsiemiDati.Add(New ValueDescriptionItem(3, ResourceMgr.GetObject("ElencoInsiemiDati_3")))
			ElencoInsiemiDati.Add(New ValueDescriptionItem(4, ResourceMgr.GetObject("ElencoInsiemiDati_4")))
			ElencoInsiemiDati.Add(New ValueDescriptionItem(5, ResourceMgr.GetObject("ElencoInsiemiDati_5")))
			ElencoInsiemiDati.Add(New ValueDescriptionItem(6, ResourceMgr.GetObject("ElencoInsiemiDati_6")))
			LookUpDati.Properties.LookUpData.DataSource = ElencoInsiemiDati
			' Columns are rebuilt from ValueDescriptionItem, replacing the designer's
			' "Descrizione" column, so ListFields can be indexed by StoreValue and Description.
			LookUpDati.Properties.PopulateColumns()
			LookUpDati.Properties.LookUpData.DisplayField = "Description"
			LookUpDati.Properties.LookUpData.KeyField = "StoreValue"
			LookUpDati.Properties.LookUpData.ListFields("StoreValue").Visible = False
			LookUpDati.Properties.LookUpData.ListFields("Description").Caption = ResourceMgr.GetObject("LookUpDati_Description")
			LookUpDati.EditValue = 1
			CheckEdit1.Properties.Caption() = ResourceMgr.GetObject("CheckEdit1_Text")
			CheckEdit2.Properties.Caption() = ResourceMgr.GetObject("CheckEdit2_Text")
			CheckEdit5.Properties.Caption() = ResourceMgr.GetObject("CheckEdit5_Text")
			CheckEdit7.Properties.Caption() = ResourceMgr.GetObject("CheckEdit7_Text")
			CheckEdit8.Properties.Caption() = ResourceMgr.GetObject("CheckEdit8_Text")
		End If

	End Sub
#End Region

End Class
End Namespace
