' Partial Windows Form that shows balance reconciliation figures in paired text boxes, one set
' suffixed PD and one suffixed SD, with matching private Decimal totals and caller-set currency
' codes and decimal-digit counts. The constructor may switch the thread's UI culture before the
' designer builds the controls, so localized resources load in that language. Dispose releases the
' designer's component container before the base form.
Option Strict Off
Option Explicit On 
Imports AppObject
Imports AppDB.DbEnginer
Imports AppBase.Utils
Imports DorleMex.Utils
Imports DorleMex.Utils.Drawing
Imports DorleMex.XtraEditors.Controls
Imports System.Globalization
Imports System.Threading
Imports System.Resources

Namespace AppBase
Partial Public Class QuadraturaLayout
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    ''' <summary>
    ''' Each figure has a PD box and an SD box, for example txtRedditoNettoPD and txtRedditoNettoSD.
    ''' </summary>
    Friend WithEvents txtDifferenzaSPPD As DorleMex.XtraEditors.TextEdit
    Friend WithEvents txtRedditoNettoPD As DorleMex.XtraEditors.TextEdit
    Friend WithEvents txtUtilePerditaPD As DorleMex.XtraEditors.TextEdit
    Friend WithEvents txtDifferenzaCEPD As DorleMex.XtraEditors.TextEdit
    Friend WithEvents txtRedditoNettoSD As DorleMex.XtraEditors.TextEdit
    Friend WithEvents txtUtilePerditaSD As DorleMex.XtraEditors.TextEdit
    Friend WithEvents txtDifferenzaCESD As DorleMex.XtraEditors.TextEdit
    Friend WithEvents txtDifferenzaSPSD As DorleMex.XtraEditors.TextEdit
    Friend WithEvents txtCongrCESD As DorleMex.XtraEditors.TextEdit
    Friend WithEvents txtCongrCEPD As DorleMex.XtraEditors.TextEdit
    Friend WithEvents txtCongrSPSD As DorleMex.XtraEditors.TextEdit
    Friend WithEvents txtCongrSPPD As DorleMex.XtraEditors.TextEdit
    Friend WithEvents txtTotalePassivitàSD As DorleMex.XtraEditors.TextEdit
    Friend WithEvents txtTotaleAttivitàSD As DorleMex.XtraEditors.TextEdit
    Friend WithEvents txtTotalePassivitàPD As DorleMex.XtraEditors.TextEdit
    Friend WithEvents txtTotaleAttivitàPD As DorleMex.XtraEditors.TextEdit
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label

    ''' <summary>
    ''' Public fields the caller sets after construction; RigheConti and RigheSottoConti are typed
    ''' Object, so under Option Strict Off their members are resolved late, at run time.
    ''' </summary>
    Public ParametriRigheBilancio As ParametriRigheBilancio
    Public RigheConti As Object
    Public RigheSottoConti As Object
    ''' <summary>
    ''' Decimal keeps exact base-10 amounts, so sums of currency values carry no binary rounding
    ''' error.
    ''' </summary>
    Private AttivitaPD As Decimal
    Private PassivitaPD As Decimal
    Private UtilePerditaPD As Decimal
    Private RedditiPD As Decimal
    Private AttivitaSD As Decimal
    Private PassivitaSD As Decimal
    Private UtilePerditaSD As Decimal
    Private RedditiSD As Decimal
    Public CodPrimaDivisa As String
    ''' <summary>
    ''' Digit counts stay 0 until the caller assigns them.
    ''' </summary>
    Public CifreDecimaliCPD As Integer = 0
    Public CodSecondaDivisa As String
    Public CifreDecimaliCSD As Integer = 0

    ''' <summary>
    ''' Defaults to BILANCIO when the caller does not set it.
    ''' </summary>
    Public CategoriaBilancio As AppObject.CategoriaBilancio = AppObject.CategoriaBilancio.BILANCIO

    ''' <summary>
    ''' Lookups through this manager follow the thread's CurrentUICulture, so the culture chosen in
    ''' the constructor decides which localized strings it returns.
    ''' </summary>
    Private ResourceMgr As New Resources.ResourceManager("AppBase._QuadraturaLayout", System.Reflection.Assembly.GetExecutingAssembly())

    Public Sub New()
        ' Passing Nothing skips the culture change and keeps the thread's current UI culture.
        Me.New(Nothing)
    End Sub

    Public Sub New(ByRef Language As String)
        MyBase.New()
        ' The culture must be set before InitializeComponent, or the controls load resources in
        ' the previous language.
        If Not Language Is Nothing Then
            Try
                Thread.CurrentThread.CurrentUICulture = New CultureInfo(Language)
            Catch
                ' The bare Catch handles any failure, such as an unknown culture name; the culture
                ' stays unchanged and the form still initializes.
                MessageBox.Show("The language you have selected is not avaiable!" & vbCrLf & "The application will use the default language", "Application message", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ' The container is released only on an explicit Dispose, not during finalization.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base form is always disposed, whatever the value of disposing.
        MyBase.Dispose(disposing)
    End Sub

End Class
End Namespace
