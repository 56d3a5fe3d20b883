' Sets up the import-parameters form when it loads: it hides two toolbar buttons, opens the
' parameter table and fills two lookups, one from the structures table and one from balance types
' copied into a list. Only then does it set the form's connection and data source and bind each
' lookup's EditValue to a parameter field, before sizing the list grid.
#Region "Imports"

#End Region

Namespace AppBase
Public Class ParametriImportazione
    Inherits AppWindows.SinglePageForm

    Private prvStrutture As AppDBBaseClass.StruttureTeste
    Private prvTipoBilancio As AppDBBaseClass.TipoBilancio
    Private ElencoTipoBilancio As New ArrayList
    Private prvParametriImportazione As AppDBBaseClass.ParametriImportazione


    Public AppEnv As AppObject.AppEnv




    Private Sub ImportazioneTab_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' AppEnv is a public field that the code creating the form must set, so in the designer
        ' the lines below would dereference an unset AppEnv.
        If DesignMode Then Exit Sub

        CmdToolBar.Buttons(0).Visible = False
        CmdToolBar.Buttons(2).Visible = False


        prvParametriImportazione = New AppDBBaseClass.ParametriImportazione(AppEnv.EnvConnGlobal.Conn, "ParametriImportazione")
        prvParametriImportazione.GetTable()


        'carico le strutture visibili               

        prvStrutture = New AppDBBaseClass.StruttureTeste(AppEnv.EnvConnGlobal.Conn)
        prvStrutture.GetTable()

        LookUpStrBilancio.Properties.LookUpData.DataSource = prvStrutture.GetDataTable
        ' The following lines address list fields by column name, so they depend on the columns
        ' created here.
        LookUpStrBilancio.Properties.PopulateColumns()

        LookUpStrBilancio.Properties.LookUpData.DisplayField = "DescStruttura"
        LookUpStrBilancio.Properties.LookUpData.KeyField = "Codice"

        LookUpStrBilancio.Properties.LookUpData.ListFields("Codice").Visible = False
        LookUpStrBilancio.Properties.LookUpData.ListFields("CodTradDef").Visible = False
        LookUpStrBilancio.Properties.LookUpData.ListFields("StruttCompatibile").Visible = False
        LookUpStrBilancio.Properties.LookUpData.ListFields("DescStruttura").Caption = "Struttura"


        'carico i tipi bilancio
        prvTipoBilancio = New AppDBBaseClass.TipoBilancio(AppEnv.EnvConnGlobal.Conn, "TipoBilancio")
        prvTipoBilancio.GetTable()
        Do While Not prvTipoBilancio.NoMoreRows
            ' Codice goes through CShort, so a code outside the Short range makes the cast fail
            ' and stops the load.
            ElencoTipoBilancio.Add(New AppObject.ValueDescriptionItem(CShort(prvTipoBilancio("Codice")), CStr(prvTipoBilancio("Descrizione"))))
            prvTipoBilancio.GetNextRow()
        Loop

        LookUpTipoBilancio.Properties.LookUpData.DataSource = ElencoTipoBilancio
        LookUpTipoBilancio.Properties.PopulateColumns()


        LookUpTipoBilancio.Properties.LookUpData.DisplayField = "Description"
        ' The Short code is the key, so the Tipo field bound below stores the code rather than the
        ' description.
        LookUpTipoBilancio.Properties.LookUpData.KeyField = "StoreValue"

        LookUpTipoBilancio.Properties.LookUpData.ListFields("StoreValue").Visible = False
        LookUpTipoBilancio.Properties.LookUpData.ListFields("Description").Caption = "Tipo"


        Connection = AppEnv.EnvConnGlobal.Conn
        DataSource = prvParametriImportazione

        BindComponent(LookUpStrBilancio, "EditValue", "StrutturaID")    'field corrisponde nome campo da associare, bind relazione key-value
        BindComponent(LookUpTipoBilancio, "EditValue", "Tipo")

        HideListGridColumnList("Codice,StrutturaID,Tipo")
        ListGrid.Width = 250

        ' These two widths, 70 and 180, add up to the 250 set on the grid above.
        ListGrid.ColumnWidthList = "70,180"

        ListGrid.ColumnCaption("RagioneSociale") = "Descrizione"


    End Sub


End Class
End Namespace
