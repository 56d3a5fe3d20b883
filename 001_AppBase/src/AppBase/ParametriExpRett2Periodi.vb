' Collects four year/month pairs, two under SP names and two under CE names, along with section
' flags and an Excel output path, and passes them to ExpDettRett2Periodi for export. Load fills
' the year and month lookups and preselects periods from CurrAppEnv.EnvPeriodi. The export button
' turns each pair into a period ID through prvPeriodi, builds a label for each, and calls Esporta.
' CurrAppEnv and TestaBilancio are public fields and must be set before the form loads, because
' Load and the export both read them. Slots 0 to 3 of the ID and label arrays hold SP1, SP2, CE1
' and CE2, in that order.
Imports AppDBBaseClass
Imports AppObject
Namespace AppBase
Public Class ParametriExpRett2Periodi
    Inherits System.Windows.Forms.Form

    Public CurrAppEnv As AppEnv
    Public TestaBilancio As BilanciRettificatiTeste

    ''' <summary>
    ''' One shared list serves as the data source for all four year lookups. It is filled once in
    ''' Load.
    ''' </summary>
    Private ElencoAnni As ArrayList = New ArrayList
    ''' <summary>
    ''' Created in Load on the global connection. The export uses it to turn a month and year into a
    ''' period ID.
    ''' </summary>
    Private prvPeriodi As AppDBBaseClass.Periodi
    Private ElencoSezioni As String

    Private Sub ParametriExpDettConsExt_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim AnnoCorrente As Integer

        ' Adds 41 fixed entries, 1988 through 2028. Each stores the year as a Short key with its
        ' text as the description, so key 2020 displays "2020".
        For AnnoCorrente = 1988 To 2028
            Me.ElencoAnni.Add(New ValueDescriptionItem(CShort(AnnoCorrente), AnnoCorrente.ToString))
        Next
        ' Must be created before any export, since btnEsporta_Click calls GetPeriodoID on it.
        prvPeriodi = New AppDBBaseClass.Periodi(Me.CurrAppEnv.EnvConnGlobal.Conn, "Periodi")

        'prima coppia anno mese
        With Me.AnnoSP1
            .Properties.LookUpData.DataSource = Me.ElencoAnni
            ' PopulateColumns builds columns from the data source just assigned, so it has to come
            ' after DataSource. Otherwise the "StoreValue" column hidden below would not exist.
            .Properties.PopulateColumns()
            .Properties.LookUpData.DisplayField = "Description"
            .Properties.LookUpData.KeyField = "StoreValue"
            .Properties.LookUpData.ListFields.Item("StoreValue").Visible = False
            ' The first SP pair starts on the "A" year and month.
            .Properties.LookUpData.KeyValue = CType(Me.CurrAppEnv.EnvPeriodi.Esercizio("A"), Short)
        End With
        With Me.MeseSP1
            ' The export later reads this same per-language list at index month minus one. Its
            ' entries must therefore run in month order starting at January, so month 3 maps to
            ' index 2.
            .Properties.LookUpData.DataSource = Me.CurrAppEnv.EnvPeriodi.NomeMesi(Me.CurrAppEnv.EnvLanguage)
            .Properties.PopulateColumns()
            .Properties.LookUpData.DisplayField = "Description"
            .Properties.LookUpData.KeyField = "StoreValue"
            .Properties.LookUpData.ListFields.Item("StoreValue").Visible = False
            .Properties.LookUpData.KeyValue = CType(Me.CurrAppEnv.EnvPeriodi.Mese("A"), Short)
        End With

        'seconda coppia anno mese
        With Me.AnnoSP2
            .Properties.LookUpData.DataSource = Me.ElencoAnni
            .Properties.PopulateColumns()
            .Properties.LookUpData.DisplayField = "Description"
            .Properties.LookUpData.KeyField = "StoreValue"
            .Properties.LookUpData.ListFields.Item("StoreValue").Visible = False
            ' The second SP pair also starts on the "A" period. Only the fourth pair defaults to
            ' "B".
            .Properties.LookUpData.KeyValue = CType(Me.CurrAppEnv.EnvPeriodi.Esercizio("A"), Short)
        End With
        With Me.MeseSP2
            .Properties.LookUpData.DataSource = Me.CurrAppEnv.EnvPeriodi.NomeMesi(Me.CurrAppEnv.EnvLanguage)
            .Properties.PopulateColumns()
            .Properties.LookUpData.DisplayField = "Description"
            .Properties.LookUpData.KeyField = "StoreValue"
            .Properties.LookUpData.ListFields.Item("StoreValue").Visible = False
            .Properties.LookUpData.KeyValue = CType(Me.CurrAppEnv.EnvPeriodi.Mese("A"), Short)
        End With

        'terza coppia anno mese
        With Me.AnnoCE1
            .Properties.LookUpData.DataSource = Me.ElencoAnni
            .Properties.PopulateColumns()
            .Properties.LookUpData.DisplayField = "Description"
            .Properties.LookUpData.KeyField = "StoreValue"
            .Properties.LookUpData.ListFields.Item("StoreValue").Visible = False
            ' The CE pairs are preset through EditValue, while the SP pairs use
            ' LookUpData.KeyValue.
            .EditValue = CType(Me.CurrAppEnv.EnvPeriodi.Esercizio("A"), Short)
        End With
        With Me.MeseCE1
            .Properties.LookUpData.DataSource = Me.CurrAppEnv.EnvPeriodi.NomeMesi(Me.CurrAppEnv.EnvLanguage)
            .Properties.PopulateColumns()
            .Properties.LookUpData.DisplayField = "Description"
            .Properties.LookUpData.KeyField = "StoreValue"
            .Properties.LookUpData.ListFields.Item("StoreValue").Visible = False
            .EditValue = CType(Me.CurrAppEnv.EnvPeriodi.Mese("A"), Short)
        End With

        'quarta coppia anno mese
        With Me.AnnoCE2
            .Properties.LookUpData.DataSource = Me.ElencoAnni
            .Properties.PopulateColumns()
            .Properties.LookUpData.DisplayField = "Description"
            .Properties.LookUpData.KeyField = "StoreValue"
            .Properties.LookUpData.ListFields.Item("StoreValue").Visible = False
            ' The fourth pair is the only one that defaults to the "B" year and month.
            .EditValue = CType(Me.CurrAppEnv.EnvPeriodi.Esercizio("B"), Short)
        End With
        With Me.MeseCE2
            .Properties.LookUpData.DataSource = Me.CurrAppEnv.EnvPeriodi.NomeMesi(Me.CurrAppEnv.EnvLanguage)
            .Properties.PopulateColumns()
            .Properties.LookUpData.DisplayField = "Description"
            .Properties.LookUpData.KeyField = "StoreValue"
            .Properties.LookUpData.ListFields.Item("StoreValue").Visible = False
            .EditValue = CType(Me.CurrAppEnv.EnvPeriodi.Mese("B"), Short)
        End With

    End Sub

    Private Sub OutFile_ButtonClick(ByVal sender As Object, ByVal e As DorleMex.XtraEditors.Controls.ButtonClickEventArgs) Handles OutFile.ButtonClick
        Dim OpenFileDialog1 As SaveFileDialog
        Dim PathDocumenti As String

        OpenFileDialog1 = New SaveFileDialog()
        OpenFileDialog1.Filter = "Microsoft Excel (*.xls)|*.xls"

        ' Builds the suggested folder from the company code plus the year and the zero-padded
        ' month. For example, year 2023 and month 5 give "\Documenti\<code>\2023 05" under
        ' CurrAppEnv.Path.
        PathDocumenti = "\Documenti\" & Me.CurrAppEnv.EnvAziende.CodAzienda & "\" & Me.CurrAppEnv.EnvPeriodi.Esercizio.ToString & " " & Me.CurrAppEnv.EnvPeriodi.Mese.ToString.PadLeft(2, "0"c)
        OpenFileDialog1.InitialDirectory = Me.CurrAppEnv.Path & PathDocumenti
        ' Puts the process's current directory back after the dialog closes, so picking a file
        ' does not move it.
        OpenFileDialog1.RestoreDirectory = True

        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Only OK updates the path. Cancelling keeps whatever was there before.
            Me.OutFile.Text = OpenFileDialog1.FileName
        End If
    End Sub


    Private Sub btnAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnnulla.Click
        Me.Close()
    End Sub

    Private Sub btnEsporta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEsporta.Click
        Dim PeriodoCorrenteID(3) As Integer
        Dim DettRett2Periodi As ExpDettRett2Periodi

        ' Only a fully empty path is rejected. Whitespace or a bad folder reaches Esporta and
        ' fails inside the Try.
        If OutFile.Text = "" Then
            MsgBox("Nome file non valido", MsgBoxStyle.Information)
            Exit Sub
        End If

        ' The wait cursor is reset in both the success and the error branch.
        Cursor = Cursors.WaitCursor

        Try
            ' Each pair is resolved with 0 as the first argument. The result goes into the slot
            ' the exporter expects for that pair.
            PeriodoCorrenteID(0) = Me.prvPeriodi.GetPeriodoID(0, Me.MeseSP1.EditValue, Me.AnnoSP1.EditValue)
            PeriodoCorrenteID(1) = Me.prvPeriodi.GetPeriodoID(0, Me.MeseSP2.EditValue, Me.AnnoSP2.EditValue)

            PeriodoCorrenteID(2) = Me.prvPeriodi.GetPeriodoID(0, Me.MeseCE1.EditValue, Me.AnnoCE1.EditValue)
            PeriodoCorrenteID(3) = Me.prvPeriodi.GetPeriodoID(0, Me.MeseCE2.EditValue, Me.AnnoCE2.EditValue)

            DettRett2Periodi = New ExpDettRett2Periodi(Me.CurrAppEnv, Me.TestaBilancio, PeriodoCorrenteID)
            DettRett2Periodi.SezioneCE = CBool(Me.EsportaCE.EditValue)
            DettRett2Periodi.SezioneSP = CBool(Me.EsportaSP.EditValue)

            ' The label is the year, a space, and that month's name. For example, year 2023 with
            ' month 3 gives "2023 " followed by the description at index 2.
            DettRett2Periodi.descrPeriodi(0) = Me.AnnoSP1.EditValue & " " & Me.CurrAppEnv.EnvPeriodi.NomeMesi(Me.CurrAppEnv.EnvLanguage)(Me.MeseSP1.EditValue - 1).Description
            DettRett2Periodi.descrPeriodi(1) = Me.AnnoSP2.EditValue & " " & Me.CurrAppEnv.EnvPeriodi.NomeMesi(Me.CurrAppEnv.EnvLanguage)(Me.MeseSP2.EditValue - 1).Description

            DettRett2Periodi.descrPeriodi(2) = Me.AnnoCE1.EditValue & " " & Me.CurrAppEnv.EnvPeriodi.NomeMesi(Me.CurrAppEnv.EnvLanguage)(Me.MeseCE1.EditValue - 1).Description
            DettRett2Periodi.descrPeriodi(3) = Me.AnnoCE2.EditValue & " " & Me.CurrAppEnv.EnvPeriodi.NomeMesi(Me.CurrAppEnv.EnvLanguage)(Me.MeseCE2.EditValue - 1).Description

            ' Esporta runs after the section flags and all four labels are set, so it sees the
            ' complete configuration.
            DettRett2Periodi.Esporta(Me.OutFile.Text)
            Cursor = Cursors.Default
            MsgBox("Esportata completata con successo", MsgBoxStyle.Information)
        Catch ex As Exception
            Cursor = Cursors.Default
            ' Every failure lands here, including period lookup and file writing, and the full
            ' exception text is shown to the user.
            MsgBox("Errore durante l'esportazione" & vbCrLf & ex.ToString, MsgBoxStyle.Critical)
        End Try

    End Sub
End Class
End Namespace
