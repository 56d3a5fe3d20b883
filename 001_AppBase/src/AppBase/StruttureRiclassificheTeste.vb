' Maintains reclassification headers in a single-page data-entry form, each linking a source and a
' destination balance structure. Load opens the Riclassifiche counter, the header table and the
' structure list. The structure list feeds both dropdowns and is read again by
' TraduzioneStruttura. New codes come from the counter just before a new record is saved. Once
' both structures are set on the current row, the Regole button opens the rules window with both
' structure codes and their default translations.
Namespace AppBase
    ''' <summary>
    ''' Reclassifications between two balance structures (StruttureRiclassificheTeste): source and
    ''' destination structure; the Regole button opens Riclassifica on the rules of the structure.
    ''' </summary>
    Public Class StruttureRiclassificheTeste

        Public MyEnv As AppObject.AppEnv

        Private prvTabella As AppDBBaseClass.StruttureRiclassificheTeste
        Private prvStrutture As AppDBBaseClass.StruttureTeste
        Private prvContatore As AppDBBaseClass.Contatore
        Private btnRegole As System.Windows.Forms.ToolBarButton

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Private Sub StruttureRiclassificheTeste_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            prvContatore = New AppDBBaseClass.Contatore(MyEnv.EnvConnGlobal.Conn, "Contatori")
            ' The counter is chosen here once, so BeforeExecDataEntryCommand only has to draw the
            ' next value from it.
            prvContatore.GetCounter(AppDBBaseClass.Contatore.Contatori.Riclassifiche)

            prvTabella = New AppDBBaseClass.StruttureRiclassificheTeste(MyEnv.EnvConnGlobal.Conn, "StruttureRiclassificheTeste")
            prvTabella.LoadDefaultValue = True
            ' Codice joins these defaults later, in BeforeExecDataEntryCommand, when a new record
            ' starts.
            prvTabella.DefaultValues("UsaSecondaDivisa") = "F"
            DataSource = prvTabella
            HideListGridColumnList("Codice,StrutturaSrc,StrutturaDest,UsaSecondaDivisa")

            prvStrutture = New AppDBBaseClass.StruttureTeste(MyEnv.EnvConnGlobal.Conn, "StruttureTeste")
            ' CodTradDef must stay in this list because TraduzioneStruttura reads it to find each
            ' structure's default translation.
            prvStrutture.FieldsNameList = "Codice,CodStruttura,DescStruttura,CodTradDef"
            prvStrutture.GetTable()
            ' Both dropdowns share the same structure table and store Codice while showing
            ' DescStruttura, so StrutturaSrc and StrutturaDest hold structure codes.
            For Each Struttura As DorleMex.XtraEditors.LookUpEdit In New DorleMex.XtraEditors.LookUpEdit() {StrutturaSrc, StrutturaDest}
                With Struttura.Properties
                    .LookUpData.DataSource = prvStrutture.GetDataTable
                    .PopulateColumns()
                    .LookUpData.DisplayField = "DescStruttura"
                    .LookUpData.KeyField = "Codice"
                    .LookUpData.ListFields("Codice").Visible = False
                    .LookUpData.ListFields("CodTradDef").Visible = False
                End With
            Next

            BindComponent(Descrizione, "EditValue", "Descrizione")
            BindComponent(StrutturaSrc, "EditValue", "StrutturaSrc")
            BindComponent(StrutturaDest, "EditValue", "StrutturaDest")
            BindComponent(UsaSecondaDivisa, "EditValue", "UsaSecondaDivisa")

            AddToolBarButton(ToolBarButtonStyle.Separator, "", Nothing)
            btnRegole = AddToolBarButton(ToolBarButtonStyle.PushButton, "Regole", Nothing)
        End Sub

        Private Sub StruttureRiclassificheTeste_BeforeExecDataEntryCommand() Handles MyBase.BeforeExecDataEntryCommand
            ' The code is drawn from the Riclassifiche counter only when a new record starts.
            If DataEntryStatus = AppWindows.SinglePageForm.Operation.NEW_RECORD And OperationSelected = AppWindows.SinglePageForm.Operation.NEW_RECORD Then
                ' The value drawn from the counter becomes the default Codice of the row being
                ' created.
                prvTabella.DefaultValues("Codice") = prvContatore.GetCounterValue(1)
            End If
        End Sub

        Private Sub StruttureRiclassificheTeste_CustomButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles MyBase.CustomButtonClick
            If e.Button.Equals(btnRegole) Then
                ' With no current row there is nothing to open rules for.
                If prvTabella.RecordCount = 0 OrElse prvTabella.GetCurrentRow Is Nothing Then Exit Sub
                ' Both structures are needed, since the rules window works on the lines of each.
                If prvTabella.Item("StrutturaSrc") Is DBNull.Value OrElse prvTabella.Item("StrutturaDest") Is DBNull.Value Then
                    MsgBox("Indicare la struttura di origine e quella di destinazione.", MsgBoxStyle.Information)
                    Exit Sub
                End If
                ApriRegole()
            End If
        End Sub

        ''' <summary>
        ''' Opens the rules of the current reclassification on the lines of its two structures,
        ''' each in its default translation.
        ''' </summary>
        Protected Function ApriRegole() As Riclassifica
            Dim FormRiclass As New Riclassifica
            FormRiclass.MyEnv = MyEnv
            FormRiclass.SoloStruttura = True
            FormRiclass.CodiceRiclassifica = prvTabella.Item("Codice")
            FormRiclass.CodiceOrigine = prvTabella.Item("StrutturaSrc")
            FormRiclass.CodiceDestinazione = prvTabella.Item("StrutturaDest")
            FormRiclass.CodiceTraduzioneSrc = TraduzioneStruttura(prvTabella.Item("StrutturaSrc"))
            FormRiclass.CodiceTraduzione = TraduzioneStruttura(prvTabella.Item("StrutturaDest"))
            ' Sharing the MDI parent opens the rules as a sibling child window. Show does not
            ' wait, so the returned form is still open for the caller.
            FormRiclass.MdiParent = Me.MdiParent
            FormRiclass.Show()
            Return FormRiclass
        End Function

        Private Function TraduzioneStruttura(ByVal Codice As Integer) As Integer
            Dim Righe() As DataRow = prvStrutture.SelectRow("Codice=" & Codice.ToString)
            ' A structure missing from the list, or one with no CodTradDef, yields 0. For example,
            ' Codice 7 with a null CodTradDef gives 0.
            If Righe.Length = 0 OrElse IsDBNull(Righe(0).Item("CodTradDef")) Then Return 0
            Return Righe(0).Item("CodTradDef")
        End Function

    End Class
End Namespace
