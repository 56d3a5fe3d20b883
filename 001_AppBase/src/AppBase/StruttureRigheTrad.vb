' Edits the translated descriptions attached to one structure row, identified by CodiceStruttura,
' Conto and SottoConto. The caller must set these, together with AppEnv, CodTradPredef and
' Eccezioni, before the form loads. On load, Eccezioni decides whether every translation is shown
' or every translation except the default one, and the same choice filters the language lookup.
' New rows get their key fields and language text filled just before saving, and a duplicate
' language shows an error message.
Imports AppWindows
Imports AppDb
Imports System.Data.SqlClient
Imports AppObject
Imports AppDBBaseClass
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports AppComponents
Namespace AppBase
Public Class StruttureRigheTrad
    Inherits AppWindows.SinglePageForm

    Dim prvTrad As DEStruttureRigheTrad
    Private prvElencoTrad As Traduzioni
    Private WithEvents currzoom As AppWindows.ZoomForm
    Public AppEnv As AppEnv
    Public CodiceStruttura As Integer
    Public Conto As String
    Public SottoConto As String
    Public CodTradPredef As Integer
    Public Eccezioni As Boolean

    Private Sub StruttureRigheTrad_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Eccezioni is handed to the data object as well as steering the branch below.
        prvTrad = New DEStruttureRigheTrad(AppEnv.EnvConnGlobal.Conn, "Traduzioni", Eccezioni)
        If Eccezioni Then
            prvTrad.WhereString = "SRT.Codice=? AND SRT.Conto=? AND SRT.SottoConto=?"
            prvTrad.Param(0) = CodiceStruttura
            prvTrad.Param(1) = Conto
            prvTrad.Param(2) = SottoConto
            Me.DataSource = prvTrad
            Me.Intestazione.Text = "Descrizioni sostitutive per consolidato"
            Me.Text = "Descrizioni sostitutive per consolidato"
            prvElencoTrad = New Traduzioni(AppEnv.EnvConnGlobal.Conn, "ElencoTraduzioni")
            prvElencoTrad.GetTable()
        Else
            ' Outside exception mode, CodTradPredef is left out of the rows here and of the lookup
            ' list below, so only languages other than the default can be edited or added.
            prvTrad.WhereString = "SRT.Codice=? AND SRT.Conto=? AND SRT.SottoConto=? AND SRT.CodTraduzione<>?"
            prvTrad.Param(0) = CodiceStruttura
            prvTrad.Param(1) = Conto
            prvTrad.Param(2) = SottoConto
            prvTrad.Param(3) = CodTradPredef
            Me.DataSource = prvTrad
            Me.Text = "Definizione traduzioni"
            prvElencoTrad = New Traduzioni(AppEnv.EnvConnGlobal.Conn, "ElencoTraduzioni")
            prvElencoTrad.WhereString = "Codice<>?"
            prvElencoTrad.Param(0) = CodTradPredef
            prvElencoTrad.GetTable()
        End If

        HideListGridColumnList("Codice,Conto,Sottoconto,CodTraduzione,Descrizione")
        BindComponent(CodTraduzione, "EditValue", "CodTraduzione")
        BindComponent(Descrizione, "EditValue", "Descrizione")
        ' The lookup stores Codice but shows Descrizione, and the Codice and TabellaGlobale
        ' columns are hidden from its drop-down.
        CodTraduzione.Properties.LookUpData.DataSource = prvElencoTrad.GetDataTable()
        CodTraduzione.Properties.PopulateColumns()
        CodTraduzione.Properties.LookUpData.DisplayField = "Descrizione"
        CodTraduzione.Properties.LookUpData.KeyField = "Codice"
        CodTraduzione.Properties.LookUpData.ListFields("Codice").Visible = False
        CodTraduzione.Properties.LookUpData.ListFields("TabellaGlobale").Visible = False
        ListGrid.Width = 150
    End Sub

    Private Sub StruttureRigheTrad_BeforeUpdate(ByRef Cancel As Boolean) Handles Me.BeforeUpdate
        ' A null Codice marks a row not yet saved, and only then are the key fields copied from
        ' the form's public fields. LangDesc takes the lookup's displayed text, which is the
        ' chosen language's description.
        If prvTrad.Item("Codice") Is DBNull.Value Then
            prvTrad.Item("Codice") = CodiceStruttura
            prvTrad.Item("Conto") = Conto
            prvTrad.Item("SottoConto") = SottoConto
            prvTrad.Item("LangDesc") = CodTraduzione.Text
        End If
    End Sub

    Function LeggiTraduzione(ByVal CodTraduzione As Int32) As String
        ' Builds a filter such as "CodTraduzione=3" over the loaded rows. It returns the first
        ' match's Descrizione, or "" when that language has no row.
        Dim rw() As DataRow = prvTrad.SelectRow("CodTraduzione=" & CodTraduzione.ToString())
        If rw.Length > 0 Then
            Return CStr(rw(0)("Descrizione"))
        Else
            Return ""
        End If
    End Function

    Private Sub StruttureRigheTrad_RowIndexViolatedError() Handles Me.RowIndexViolatedError
        MsgBox("Traduzione già inserita! Impossibile continuare", MsgBoxStyle.Critical)
    End Sub
End Class
End Namespace
