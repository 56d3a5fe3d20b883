' The options have no state besides the two check boxes; each read-only property returns whether
' its box is checked at the moment it is read.
Namespace AppBase
    ''' <summary>
    ''' Options of the transcoded balance report (GestioneBilancioForm, Stampe > Bilancio Trascodificato).
    ''' </summary>
    Public Class ParametriReportTrascodifica

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Public ReadOnly Property EscludiSottocontiNonCollegati() As Boolean
            Get
                Return chkNonCollegati.Checked
            End Get
        End Property

        Public ReadOnly Property EscludiSottocontiCollegatiAZero() As Boolean
            Get
                Return chkCollegatiAZero.Checked
            End Get
        End Property

    End Class
End Namespace
