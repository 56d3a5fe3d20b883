' Declares part of a multi-page form class for editing a table of cells, and holds the state its
' parts share: the grid views that show the table, the selected row and column, the in-place memo
' editor's status, and the pens and hatch brushes kept for drawing. Public fields such as the
' table header, table code, translation code and AutoCalc flag are exposed for callers to set. The
' constructor first switches the thread's UI culture to the requested language, showing a message
' when that culture cannot be created. Only then does it build the designer controls, so they load
' resources for the culture now in effect. Dispose releases the designer container before
' disposing the base form.
Namespace AppBase
Partial Public Class TabelleCelle
    Inherits AppWindows.MultiplePageForm

#Region " Variabili "

    Private prvCelle As DETabellaCelle
    Protected prvTabelleCelleEtichette As AppDBBaseClass.TabelleCelleEtichette
    Protected prvTesteTab As AppDBBaseClass.TabelleTeste
    Protected prvVistaTab As VistaTabella


    'Gestione della DataGrid che visualizza la tabella 
    Private WithEvents prvVistaTabView As DevExpress.XtraGrid.Views.Grid.GridView
    ''' <summary>
    ''' WithEvents lets Handles clauses bind to whichever GridView is assigned here; assigning a new
    ''' view moves those handlers to it.
    ''' </summary>
    Private WithEvents prvGriglia As DevExpress.XtraGrid.Views.Grid.GridView

    'Gestione della posizione selezionata
    Private SpostaSuVista As Boolean 'permette di evitare doppi aggiornamenti
    Private NuovoDaVistaTab As Boolean 'permette di evitare doppi aggiornamenti

    ''' <summary>
    ''' Both prvRighe and prvCol get the type after As, since VB applies one As clause to every name
    ''' in the list.
    ''' </summary>
    Private prvRighe, prvCol As AppDBBaseClass.TabelleRigheCol
    Private WithEvents prvTabelleRigheCol As TabelleRigheCol


    'Variabili impiegate per gestire il ciclo di editazione 
    Private prvEditorPosCol, prvEditorPosRiga As Integer

    Private DelRiga As Integer
    Private DelCol As Integer

    Protected prvPosRiga As Integer
    Protected prvPosCol As Integer

    Private editortop, editorleft As Integer
    ''' <summary>
    ''' The editor status starts at 0 for each new form instance.
    ''' </summary>
    Private prvEditorStatus As Integer = 0

    Protected prvConn As AppDb.AppDbConnection
    ''' <summary>
    ''' Held WithEvents so handlers on the current MemoEdit follow it when another editor is
    ''' assigned; it is Nothing until one is.
    ''' </summary>
    Private WithEvents prvCurrEditor As DorleMex.XtraEditors.MemoEdit
    Private IsValidating As Boolean
    Private CelleTrad As TabelleCelleTestoTrad

    ''' <summary>
    ''' Declared as a two-dimensional array without bounds, so it stays Nothing until code allocates
    ''' it; indexing it before then throws NullReferenceException.
    ''' </summary>
    Private VistaCellInfo(,) As Integer
    ''' <summary>
    ''' SortedList keeps entries ordered by key and throws ArgumentException if Add is given a key
    ''' already present, so each key can identify only one entry.
    ''' </summary>
    Private CelleUnioneRect As New SortedList

    '-----per impostare il testo in più righe
    Private prvAllineamento As New StringFormat

    ''' <summary>
    ''' Each pen is one pixel wide, the default width for the Pen(Color) constructor.
    ''' </summary>
    Private BlackGrid As New Pen(Color.Black)
    Private GrayGrid As New Pen(Color.LightGray)
    ''' <summary>
    ''' HatchBrush takes the hatch style, then the line color, then the background color, so this
    ''' fills with red backward-diagonal lines on white.
    ''' </summary>
    Private sfondoerrore As New Drawing2D.HatchBrush(Drawing2D.HatchStyle.BackwardDiagonal, Color.Red, Color.White)
    Private prvStili As AppDBBaseClass.Stili


    ''' <summary>
    ''' ArrayList stores items as Object, so code reading these lists must cast each item back to
    ''' its actual type.
    ''' </summary>
    Private ElencoTipoContenuto As New ArrayList
    Private ElencoAllineamento As New ArrayList

    Private ElencoEvidenziaCelle As New ArrayList

    Private WithEvents prvCelleUnione As TabelleCelleUnione

    Private CurrMousePos As New Point
    Private prvTipoContenuto As Integer = 1

    Private prvTabelleCelleFormEsterne As TabelleCelleFormEsterne

    Private TabelleCelleTassonomie As TabelleCelleTassonomie

    Private EvidenziaFormule As Integer = 0
    ''' <summary>
    ''' Same argument order as the red brush: slate-blue and yellow-green forward-diagonal lines on
    ''' white, which differ from each other by color and from the red fill by line direction.
    ''' </summary>
    Private sfondoFormule As New Drawing2D.HatchBrush(Drawing2D.HatchStyle.ForwardDiagonal, Color.MediumSlateBlue, Color.White)
    Private sfondoTassonomie As New Drawing2D.HatchBrush(Drawing2D.HatchStyle.ForwardDiagonal, Color.GreenYellow, Color.White)

    Private DefaultRow As Integer = -1
    Private DefaultCol As Integer = -1

    Protected btnRighe As System.Windows.Forms.ToolBarButton
    Protected btnColonne As System.Windows.Forms.ToolBarButton
    Protected btnValorizza As System.Windows.Forms.ToolBarButton
    Protected btnUnioneCelle As System.Windows.Forms.ToolBarButton
#End Region

#Region " Costruttori "


    Public AppEnv As AppObject.AppEnv
    Public NotaId As Integer

    Public TestaTabella As AppDBBaseClass.TabelleTeste
    Public CodiceTabella As Integer
    Public CodTraduzione As Integer = 1
    Public CodiceEntitaColl As Integer
    Public TipoTabella As AppDBBaseClass.TabelleTeste.TipoTabella
    ''' <summary>
    ''' Defaults to STANDARD unless the caller assigns another value.
    ''' </summary>
    Public NaturaTabella As AppDBBaseClass.TabelleTeste.NaturaTabella = AppDBBaseClass.TabelleTeste.NaturaTabella.STANDARD
    Public InfoEntitaColl As DataRow

    Public AutoCalc As Boolean = True

    ''' <summary>
    ''' Resolves names from the AppBase._TabelleCelle resources embedded in the executing assembly;
    ''' each lookup that passes no culture uses the thread's CurrentUICulture at that moment, so the
    ''' culture set in the constructor applies to later lookups.
    ''' </summary>
    Private ResourceMgr As System.Resources.ResourceManager = New System.Resources.ResourceManager("AppBase._TabelleCelle", System.Reflection.Assembly.GetExecutingAssembly())

    ''' <summary>
    ''' A Nothing Language leaves the thread culture as it is. An unknown culture name makes the
    ''' CultureInfo constructor throw, and the catch shows a message while the culture also stays
    ''' unchanged. In both cases InitializeComponent runs afterwards, so designer resources load for
    ''' whatever culture is then current.
    ''' </summary>
    Public Sub New(ByRef Language As String)
        MyBase.New()
        If Not Language Is Nothing Then
            Try
                ' Changes the UI culture of the whole calling thread, so other forms on the same
                ' UI thread that load resources later also get this culture.
                System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(Language)
            Catch
                ' Chr(13) and Chr(10) form a carriage return and line feed, splitting the message
                ' onto two lines.
                System.Windows.Forms.MessageBox.Show("The language you have selected is not avaiable!" & Chr(13) & Chr(10) & "The application will use the default language", "Application message", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            End Try
        End If

        InitializeComponent()


    End Sub



#End Region


#Region " Costruttore generato da Windows Form Designer "

    Friend WithEvents chkEvidenziaFormule As DorleMex.XtraEditors.CheckEdit
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Private WithEvents lueEvidenziaCelle As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents lEvidenziaCelle As System.Windows.Forms.Label

    ''' <summary>
    ''' disposing is True on an explicit Dispose call, and only then are the designer components
    ''' released; the base form is disposed in both cases.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Container filled by the designer code; it can be Nothing, which Dispose checks before using
    ''' it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ' Nota: la procedura che segue è richiesta da Windows Form Designer
    ' Può essere modificata utilizzando Windows Form Designer.  
    ' Non modificarla nell'editor del codice.
    Friend WithEvents VistaTabella As AppComponents.EnhPanel
    Friend WithEvents TabellaCelle As AppComponents.EnhPanel
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Intestazione As System.Windows.Forms.Label
    Friend WithEvents LRigaCol As System.Windows.Forms.Label
    Friend WithEvents PosRiga As DorleMex.XtraEditors.TextEdit
    Friend WithEvents PosCol As DorleMex.XtraEditors.TextEdit
    Friend WithEvents LTipoContenuto As System.Windows.Forms.Label
    Friend WithEvents LContenuto As System.Windows.Forms.Label
    Friend WithEvents Valore1 As DorleMex.XtraEditors.TextEdit
    Friend WithEvents Valore2 As DorleMex.XtraEditors.TextEdit
    Friend WithEvents LFormula As System.Windows.Forms.Label
    Friend WithEvents LFormulaControllo As System.Windows.Forms.Label
    Friend WithEvents LFormulaCambio As System.Windows.Forms.Label
    Friend WithEvents LAppCambioRidDec As System.Windows.Forms.Label
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents PropRighe As System.Windows.Forms.ToolBarButton
    Friend WithEvents PropColonne As System.Windows.Forms.ToolBarButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents MemoEdit1 As DorleMex.XtraEditors.MemoEdit
    Friend WithEvents PrimaDivisa As DorleMex.XtraEditors.CheckEdit
    Friend WithEvents SecondaDivisa As DorleMex.XtraEditors.CheckEdit
    Friend WithEvents ToolBarButton3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ValorizzaTabelle As System.Windows.Forms.ToolBarButton
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents DescCol As DorleMex.XtraEditors.TextEdit
    Friend WithEvents AppCambioRidDec As DorleMex.XtraEditors.CheckEdit
    Friend WithEvents LStile As System.Windows.Forms.Label
    Friend WithEvents LAllineamento As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents BordoLatoUp As DorleMex.XtraEditors.CheckEdit
    Friend WithEvents BordoLatoDx As DorleMex.XtraEditors.CheckEdit
    Friend WithEvents BordoLatoDw As DorleMex.XtraEditors.CheckEdit
    Friend WithEvents BordoLatoSx As DorleMex.XtraEditors.CheckEdit
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ToolBarButton4 As System.Windows.Forms.ToolBarButton
    Friend WithEvents CelleUnione As System.Windows.Forms.ToolBarButton
    Friend WithEvents Bordo As DorleMex.XtraEditors.TextEdit
    Friend WithEvents MIInsertRowBelow As System.Windows.Forms.MenuItem
    Friend WithEvents MIInsertRowAbove As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MIInsertColLeft As System.Windows.Forms.MenuItem
    Friend WithEvents MIInsertColRight As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MIDeleteRow As System.Windows.Forms.MenuItem
    Friend WithEvents MIDeleteColumn As System.Windows.Forms.MenuItem
    Friend WithEvents CalcoloAutomatico As DorleMex.XtraEditors.CheckEdit
#End Region
End Class
End Namespace
