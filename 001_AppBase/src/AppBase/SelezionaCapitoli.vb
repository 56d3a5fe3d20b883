' Shows the chapters of a note in a list sorted by chapter number and lets the user pick one. The
' owner sets Capitoli before showing the dialog, and after it closes with OK reads Capitolo, which
' returns the description stored in the chosen item rather than its number.
Namespace AppBase
    ''' <summary>
    ''' Picks one chapter (section) of a note: frmNota passes its NotaCapitoli and reads Capitolo
    ''' after OK to insert the section tag.
    ''' </summary>
    Public Class SelezionaCapitoli

        Public Capitoli As AppDBBaseClass.NotaCapitoli

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        ''' <summary>The chosen chapter's description; empty when nothing was chosen.</summary>
        Public ReadOnly Property Capitolo() As String
            Get
                If lstCapitoli.SelectedItem Is Nothing Then Return ""
                ' For a row with Capitolo 3 and Descrizione Ricavi, the list shows "3 - Ricavi"
                ' but this returns "Ricavi".
                Return CType(lstCapitoli.SelectedItem, AppObject.ValueDescriptionItem).StoreValue.ToString
            End Get
        End Property

        Private Sub SelezionaCapitoli_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Dim Riga As DataRow
            Dim Vista As DataView

            lstCapitoli.Items.Clear()
            ' Without Capitoli the list stays empty, so Capitolo returns an empty string.
            If Capitoli Is Nothing Then Exit Sub
            Vista = New DataView(Capitoli.GetDataTable)
            Vista.Sort = "Capitolo"
            For Each RigaVista As DataRowView In Vista
                Riga = RigaVista.Row
                lstCapitoli.Items.Add(New AppObject.ValueDescriptionItem(Riga("Descrizione"), Riga("Capitolo").ToString & " - " & Riga("Descrizione").ToString))
            Next
            lstCapitoli.DisplayMember = "Description"
            ' Preselecting the first item lets OK work at once.
            If lstCapitoli.Items.Count > 0 Then lstCapitoli.SelectedIndex = 0
        End Sub

        Private Sub lstCapitoli_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCapitoli.DoubleClick
            If Not lstCapitoli.SelectedItem Is Nothing Then
                Me.DialogResult = DialogResult.OK
            End If
        End Sub

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
            If lstCapitoli.SelectedItem Is Nothing Then
                ' Resetting the result to None keeps the dialog open when nothing is selected.
                Me.DialogResult = DialogResult.None
            End If
        End Sub

    End Class
End Namespace
