' The two choices live only in the controls, and the properties read and write them. The
' constructor fills the currency list with the first currency at index 0 and the second at index
' 1.
Namespace AppBase
    ''' <summary>
    ''' Parameters of the percentage calculation of a balance (DettaglioBilancio / DettaglioRettificato):
    ''' number of decimals and the currency the percentages refer to.
    ''' </summary>
    Public Class ParametriPercentuale

        Public Sub New(ByRef Language As String)
            MyBase.New()
            ' The UI culture is changed before InitializeComponent so localized resources load in
            ' that language; a name that is not a valid culture is ignored.
            If (Not Language Is Nothing) Then
                Try
                    System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(Language)
                Catch
                End Try
            End If
            InitializeComponent()
            cmbDivisa.Items.Add(New AppObject.ValueDescriptionItem(AppObject.Analizzatore.TipiImporto.PRIMA_DIVISA, "Prima divisa"))
            cmbDivisa.Items.Add(New AppObject.ValueDescriptionItem(AppObject.Analizzatore.TipiImporto.SECONDA_DIVISA, "Seconda divisa"))
            cmbDivisa.DisplayMember = "Description"
            cmbDivisa.SelectedIndex = 0
        End Sub

        Public Property Decimali() As Integer
            Get
                Return CInt(numDecimali.Value)
            End Get
            Set(ByVal Value As Integer)
                ' Out-of-range values are clamped: with a Maximum of 5, setting 8 gives 5.
                numDecimali.Value = Math.Max(numDecimali.Minimum, Math.Min(numDecimali.Maximum, Value))
            End Set
        End Property

        Public Property TipoImporto() As AppObject.Analizzatore.TipiImporto
            Get
                Return CType(CType(cmbDivisa.SelectedItem, AppObject.ValueDescriptionItem).StoreValue, AppObject.Analizzatore.TipiImporto)
            End Get
            Set(ByVal Value As AppObject.Analizzatore.TipiImporto)
                ' Relies on the order of the items added in the constructor: SECONDA_DIVISA
                ' selects index 1, and any other value selects index 0.
                cmbDivisa.SelectedIndex = IIf(Value = AppObject.Analizzatore.TipiImporto.SECONDA_DIVISA, 1, 0)
            End Set
        End Property

    End Class
End Namespace
