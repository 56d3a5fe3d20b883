#Region " Imports "

Imports AppObject
Imports AppDB
Imports AppDBBaseClass
Imports AppComponents
Imports AppWindows
Imports DorleMex.Utils
Imports DorleMex.XtraEditors
Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Threading

#End Region

Namespace AppBase
Partial Public Class TemplateColonne
    Inherits AppWindows.SinglePageForm

#Region " Form Designer "

    Public TemplateID As Integer
    Public Conto As String = "_@"
    Public Sottoconto As String = "_@"
    Public DescConto As String = ""
    Public AppEnv As AppObject.AppEnv

    Private prvTemplateColonne As AppDBBaseClass.LayoutColonne
    Private ElencoTipoContenuto As New ArrayList
    Private ElencoDivisa As New ArrayList
    Private ElencoPeriodo As New ArrayList
    Private ElencoTipoBilancio As New ArrayList
    Private ElencoAllineamento As New ArrayList


    ''' <summary>
    ''' The UI culture must be set before InitializeComponent so that controls pick up resources for
    ''' the chosen language. The Language argument is not modified here.
    ''' </summary>
    Public Sub New(ByRef Language As String)
        MyBase.New(Language)

        ' Installazione della lingua.
        ResourceMgr = New System.Resources.ResourceManager( _
            "AppBase._TemplateColonne", _
            System.Reflection.Assembly.GetExecutingAssembly())
        ' When no language is given, the thread keeps its current UI culture and no warning is
        ' shown.
        If Not Language Is Nothing Then
            Try
                ' CultureInfo throws for an unknown name, so CurrentUICulture is left unchanged
                ' and the default language is kept. The new culture applies to the whole current
                ' thread, not only to this form.
                System.Threading.Thread.CurrentThread.CurrentUICulture = _
                    New System.Globalization.CultureInfo(Language)
            Catch
                MessageBox.Show("The language you have selected is not avaiable!" & _
                                vbCrLf & "The application will use the default language", _
                                "Application message", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
    End Sub

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    Protected Overrides Overloads Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit Dispose, never from the finalizer
        ' path.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base form is always disposed, whatever the value of disposing.
        MyBase.Dispose(disposing)
    End Sub



    Private prvStili As AppDBBaseClass.Stili
    Private prvTipoBilancio As AppDBBaseClass.TipoBilancio
    Private ResourceMgr As System.Resources.ResourceManager
    Private components As System.ComponentModel.IContainer
    Public WithEvents Label6 As System.Windows.Forms.Label
#End Region

End Class
End Namespace
