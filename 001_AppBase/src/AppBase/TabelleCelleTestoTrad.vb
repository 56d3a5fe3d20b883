' Edits the translated texts of one table cell, identified by CodiceTabella, Riga and Col, for
' every language except CodTradPredef. The caller must set AppEnv and these public fields before
' the form loads, because Load reads them to build the query filter. Load binds the editors to the
' translation rows and fills the language lookup. BeforeUpdate stamps the cell key onto new rows,
' and LeggiTraduzione reads a loaded text by language code.
Imports AppDBBaseClass
Imports AppDB
Imports AppObject
Imports AppWindows
Imports System.Resources
Imports System.Globalization
Imports System.Threading
Imports System.Data.SqlClient
Imports DorleMex.XtraEditors.Controls
Namespace AppBase
Partial Public Class TabelleCelleTestoTrad
    Inherits AppWindows.SinglePageForm
    Dim prvTrad As DETabelleCelleTestoTrad
    Dim prvElencoTrad As Traduzioni
    Dim WithEvents currzoom As ZoomForm
    Public AppEnv As AppEnv
    Public CodiceTabella As Integer
    Public TipoTabella As TabelleTeste.TipoTabella
    Public Riga As Integer
    Public Col As Integer
    Public CodTradPredef As Integer
    Dim ResourceMgr As ResourceManager

    ''' <summary>
    ''' The UI culture is set before InitializeComponent so the designer's localized resources load
    ''' in that culture. An unknown culture name shows a message and leaves the current culture
    ''' unchanged.
    ''' </summary>
    Public Sub New(ByRef Language As String)
        MyBase.New(Language)
        ResourceMgr = New ResourceManager("AppBase._TabelleCelleTestoTrad", System.Reflection.Assembly.GetExecutingAssembly)
        If Not Language Is Nothing Then
            Try
                Thread.CurrentThread.CurrentUICulture = New CultureInfo(Language)
            Catch
                MessageBox.Show("The language you have selected is not avaiable!" & vbCrLf & _
                "The application will use the default language", "Application message", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
        'This call is required by the Win Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub TabelleCelleTestoTrad_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Model lists and free tables read their translations through the global connection. Every
        ' other table type uses the local one, with the company's copy of the languages brought up
        ' to date first (the global kinds need no company open).
        If TipoTabella = TabelleTeste.TipoTabella.STRUTTURA_BILANCIO Or _
            TipoTabella = TabelleTeste.TipoTabella.STRUTTURA_NOTA Then
            prvTrad = New DETabelleCelleTestoTrad(AppEnv.EnvConnGlobal.Conn, "Tabelle_Traduzioni")
        Else
            prvTrad = New DETabelleCelleTestoTrad(AppEnv.EnvConnLocal.Conn, "Tabelle_Traduzioni")
            If AppEnv.EnvTabManager.chkLoadTab(5) Then
                AppEnv.EnvTabManager.CopyTab(5)
            End If
        End If

        ' The four placeholders are filled by position from Param(0) to Param(3), so their order
        ' must match. Rows in the default language are left out of this list.
        prvTrad.WhereString = "TTT.Codice=? AND TTT.PosRiga=? AND TTT.PosCol=? AND TTT.CodTraduzione<>?"
        prvTrad.Param(0) = CodiceTabella
        prvTrad.Param(1) = Riga
        prvTrad.Param(2) = Col
        prvTrad.Param(3) = CodTradPredef

        ' The data source must be assigned before the BindComponent calls below bind fields to it.
        DataSource = prvTrad

        prvElencoTrad = New Traduzioni(AppEnv.EnvConnGlobal.Conn, "ElencoTraduzioni")
        ' The lookup offers every language except the default, so that language cannot be added
        ' here.
        prvElencoTrad.WhereString = "Codice<>?"
        prvElencoTrad.Param(0) = CodTradPredef
        prvElencoTrad.GetTable()

        ' The key columns are always the same for this form, so only the remaining columns are
        ' shown in the grid.
        HideListGridColumnList("Codice,PosRiga,PosCol,CodTraduzione,Contenuto")

        BindComponent(CodTraduzione, "EditValue", "CodTraduzione")
        BindComponent(Descrizione, "EditValue", "Contenuto")
        ListGrid.ColumnCaptionList = CStr(ResourceMgr.GetObject("ColumnCaptionList"))

        CodTraduzione.Properties.LookUpData.DataSource = prvElencoTrad.GetDataTable
        ' PopulateColumns runs after DataSource is set, so ListFields holds the table's columns.
        ' The Item calls below rely on the names Codice, TabellaGlobale, Sigla and Descrizione
        ' being present.
        CodTraduzione.Properties.PopulateColumns()

        CodTraduzione.Properties.LookUpData.DisplayField = "Descrizione"
        CodTraduzione.Properties.LookUpData.KeyField = "Codice"

        CodTraduzione.Properties.LookUpData.ListFields.Item("Codice").Visible = False
        CodTraduzione.Properties.LookUpData.ListFields.Item("TabellaGlobale").Visible = False
        CodTraduzione.Properties.LookUpData.ListFields.Item("Sigla").Caption = CStr(ResourceMgr.GetObject("CodTraduzione_Sigla"))
        CodTraduzione.Properties.LookUpData.ListFields.Item("Descrizione").Caption = CStr(ResourceMgr.GetObject("CodTraduzione_Desc"))
        ListGrid.Width = 150


    End Sub

    Private Sub StruttureRigheTrad_BeforeUpdate(ByRef Cancel As Boolean) Handles Me.BeforeUpdate
        ' A null Codice marks a row not yet saved; it takes the form's cell key, and LangDesc
        ' takes the lookup's displayed text.
        If IsDBNull(prvTrad.Item("Codice")) Then
            prvTrad.Item("Codice") = CodiceTabella
            prvTrad.Item("PosRiga") = Riga
            prvTrad.Item("PosCol") = Col
            prvTrad.Item("LangDesc") = CodTraduzione.Text
        End If
    End Sub

    ''' <summary>
    ''' Searches only the rows Load fetched. For example, CodTraduzione 3 gives the filter
    ''' "CodTraduzione=3", and the first match's Contenuto is returned. No match returns "", which
    ''' is also the result for CodTradPredef.
    ''' </summary>
    Public Function LeggiTraduzione(ByVal CodTraduzione As Integer) As String
        Dim SearchRows() As DataRow
        Dim SearchRowsStr As String
        With prvTrad
            SearchRowsStr = "CodTraduzione=" + CodTraduzione.ToString
            SearchRows = .SelectRow(SearchRowsStr)
            If SearchRows.Length > 0 Then
                Return CStr(SearchRows(0)("Contenuto"))
            Else
                Return ""
            End If
        End With
    End Function

    ''' <summary>
    ''' The base form raises this when a row breaks a unique index; the localized ErrorMsg_1 text is
    ''' shown.
    ''' </summary>
    Private Sub StruttureRigheTrad_RowIndexViolatedError() Handles Me.RowIndexViolatedError
        MsgBox(CStr(ResourceMgr.GetObject("ErrorMsg_1")), MsgBoxStyle.Critical)
    End Sub

End Class
End Namespace
