' Edits the taxonomy rows that belong to one Codice and one result taxonomy ID: on load it filters
' a row source by those two values and binds TassonomiaID and Peso to the editors.
Imports AppDb
Imports AppObject

Namespace AppBase
Public Class XBRLTassonomieForm
    Inherits AppWindows.SinglePageForm
    Public AppEnv As AppEnv
    Public Codice As Integer
    Public TassonomiaIDRisultato As String
    Dim TassonomieFormule As AppDBBaseClass.XBRLTassonomieRigheForm

    Protected ElencoPeso As New ArrayList

    Private Sub TassonomieForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        'Costruisco il DataSource
        TassonomieFormule = New AppDBBaseClass.XBRLTassonomieRigheForm(AppEnv.EnvConnGlobal.Conn, "XBRLTassonomieRigheForm")

        ' The two placeholders are filled by position, so Codice and TassonomiaIDRisultato must be
        ' set before the form loads.
        TassonomieFormule.WhereString = "Codice = ? And TassonomiaIDRisultato = ?"
        TassonomieFormule.Param(0) = Codice
        TassonomieFormule.Param(1) = TassonomiaIDRisultato
        Me.DataSource = TassonomieFormule
        ' The filter gives every row the same Codice and TassonomiaIDRisultato, so the grid hides
        ' them.
        Me.HideListGridColumnList("Codice,TassonomiaIDRisultato,Peso")
        Me.ListGrid.ColumnCaptionList = "TassonomiaID;ID Tassonomia"
        ' Peso is stored as 1 or -1, and the lookup shows only the description.
        ElencoPeso.Add(New ValueDescriptionItem(1, "Positivo"))
        ElencoPeso.Add(New ValueDescriptionItem(-1, "Negativo"))
        LEPeso.Properties.LookUpData.DataSource = ElencoPeso
        LEPeso.Properties.PopulateColumns()
        LEPeso.Properties.LookUpData.DisplayField = "Description"
        LEPeso.Properties.LookUpData.KeyField = "StoreValue"
        LEPeso.Properties.LookUpData.ListFields("StoreValue").Visible = False
        LEPeso.Properties.LookUpData.ListFields("Description").Caption = "Peso"
        LEPeso.Properties.NullString = "(Non Definito)"
        BindComponent(txtTassonomia, "Text", "TassonomiaID")
        BindComponent(LEPeso, "EditValue", "Peso")

        Me.ListGrid.Width = 450

    End Sub

End Class
End Namespace
