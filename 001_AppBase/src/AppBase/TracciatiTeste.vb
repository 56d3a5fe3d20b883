Imports AppObject
Imports AppDBBaseClass
Imports System.Data.OleDb
Imports System.Resources
Imports System.Threading
Imports System.Globalization
Imports AppDB.AppDB
Imports ImpExpData.Data

Namespace AppBase
Partial Public Class TracciatiTeste
    Inherits AppWindows.SinglePageForm

    Public appenv As AppEnv
    Dim prvTracciatiTeste As TracciatoTeste
    Dim prvTracciatiParam As TracciatoParametri
    Dim prvTraccDefTab As TracciatiDefTabelle
    Dim ElencoDefTab As TracciatiDefTabelle
    Dim prvTraccDefParam As TracciatiDefParam

    Dim ElencoTipoFileExt As New ArrayList
    Dim ElencoTipoFlusso As New ArrayList
    Dim ElencoDelimCampo As New ArrayList
    Dim ElencoDelimRiga As New ArrayList
    Dim ElencoDelimStringa As New ArrayList
    Dim ElencoSepDecimali As New ArrayList
    Dim ElencoSepMigliaia As New ArrayList

    Dim ValueItem As ValueDescriptionItem
    Dim ContTrac As AppDBBaseClass.Contatore

    Dim prvCodTabDef As Integer

    Dim currDettaglioCampi As New TracciatiRighe(Nothing)
    ''' <summary>
    ''' Strings are looked up in the executing assembly, in the UI culture current at the moment of
    ''' each lookup.
    ''' </summary>
    Dim ResourceMgr As New ResourceManager("AppBase._TracciatiTeste", System.Reflection.Assembly.GetExecutingAssembly())
    Dim btnDettaglio As System.Windows.Forms.ToolBarButton


    Public Sub New(ByRef Language As String)
        MyBase.New(Language)
        ' With Nothing, the current thread UI culture stays in effect.
        If Not Language Is Nothing Then
            Try
                ' The UI culture must be set before InitializeComponent so the designer loads
                ' localized text and resources in that culture. This changes the culture of the
                ' whole calling thread, so forms created later on it are affected too.
                Thread.CurrentThread.CurrentUICulture = New CultureInfo(Language)
            Catch
                ' An unknown culture name throws here. The thread then keeps its previous UI
                ' culture and the form still opens.
                MessageBox.Show("The language you have selected is not avaiable!" & vbCrLf & "The application will use the default language", "Application message", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call

    End Sub

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' On the finalizer path only the base class is disposed; designer components are left
        ' alone.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Intestazione As System.Windows.Forms.Label
    Friend WithEvents LDescrizione As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TipoFileExt As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents TipoFlusso As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents NomeTabella As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Descrizione As DorleMex.XtraEditors.TextEdit
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents SeparatoreRiga As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents SeparatoreCampo As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents DelimitStringa As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents NomeFilePredef As DorleMex.XtraEditors.ButtonEdit
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents NonImportareRigaSeErrore As DorleMex.XtraEditors.CheckEdit
    Friend WithEvents SeparatoreMigliaia As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents SeparatoreDecimali As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents Label8 As System.Windows.Forms.Label

End Class
End Namespace
