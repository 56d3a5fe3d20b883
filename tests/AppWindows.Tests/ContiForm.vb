''' <summary>
''' Accounts with their sub-accounts, kept the way the account screens of 001 keep them: one data
''' panel per level over the search panel.
''' </summary>
Friend Class ContiForm
    Inherits MultiplePageForm

    ''' <summary>
    ''' Conti is keyed on Codice alone, Sottoconti on the pair Conto,Sottoconto, so the same
    ''' sub-account number (1) can appear under accounts 1 and 2.
    ''' </summary>
    Public ReadOnly Conti As New MemoryTable("Conti", "Codice", New DataColumn("Codice", GetType(Integer)), New DataColumn("Descrizione", GetType(String)))
    Public ReadOnly Sottoconti As New MemoryTable("Sottoconti", "Conto,Sottoconto", New DataColumn("Conto", GetType(Integer)), New DataColumn("Sottoconto", GetType(Integer)), New DataColumn("Descrizione", GetType(String)))
    ''' <summary>
    ''' One data panel per level, for the account and for the sub-account.
    ''' </summary>
    Public ReadOnly DatiConto As New Panel
    Public ReadOnly DatiSottoconto As New Panel
    Public ReadOnly Descrizione As New DorleMex.XtraEditors.TextEdit
    Public ReadOnly SSottoconto As New DorleMex.XtraEditors.TextEdit
    Public ReadOnly SDescrizione As New DorleMex.XtraEditors.TextEdit

    ''' <summary>
    ''' What the handler of AmbiguosInsertType answers: True inserts a sub-account.
    ''' </summary>
    Public InsertDetail As Boolean
    ''' <summary>
    ''' The level names reported by AmbiguosInsertType and the RowChanged reports, in the order they
    ''' arrive.
    ''' </summary>
    Public Changes As New List(Of String)

    Public Sub New()
        ' Accounts 1 to 3; account 1 gets sub-accounts 1 and 2, account 2 gets sub-account 1,
        ' account 3 gets none.
        Conti.Table.Rows.Add(1, "Cassa")
        Conti.Table.Rows.Add(2, "Banca")
        Conti.Table.Rows.Add(3, "Capitale")
        Sottoconti.Table.Rows.Add(1, 1, "Cassa sede")
        Sottoconti.Table.Rows.Add(1, 2, "Cassa filiale")
        Sottoconti.Table.Rows.Add(2, 1, "Banca uno")
        ' Accepting the seeded rows leaves them Unchanged, so only rows a test adds, edits or
        ' deletes count as changes to save.
        Conti.Table.AcceptChanges()
        Sottoconti.Table.AcceptChanges()

        ' Both data panels take the bounds of the search panel, occupying the same place on the
        ' form.
        DatiConto.Bounds = RicercaPanel.Bounds
        DatiSottoconto.Bounds = RicercaPanel.Bounds
        Descrizione.Location = New Point(8, 8)
        DatiConto.Controls.Add(Descrizione)
        SSottoconto.Location = New Point(8, 8)
        SDescrizione.Location = New Point(8, 36)
        DatiSottoconto.Controls.AddRange(New Control() {SSottoconto, SDescrizione})
        Controls.AddRange(New Control() {DatiConto, DatiSottoconto})
    End Sub

    Private Sub ContiForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Codice of Conti is matched to Conto of Sottoconti; the relation named "Conti_Sottoconti"
        ' at level 1 is the name AmbiguosInsertType later reports.
        DataSource = Conti
        MasterFieldsList = "Codice"
        DetailFieldsList = "Conto"
        DetailDataSource("Conti_Sottoconti", 1) = Sottoconti
        ' The detail grid hides Conto, which only repeats the key of the master row.
        HideDetailListGridColumnList("Conto")
        ' The panels are bound to levels 0 and 1; Descrizione is bound to the master table,
        ' SSottoconto and SDescrizione to the detail table.
        BindPanel("Conto", DatiConto, 0)
        BindPanel("Sottoconto", DatiSottoconto, 1)
        BindComponent(Descrizione, "EditValue", "Descrizione")
        BindDetailComponent(SSottoconto, "EditValue", "Sottoconto")
        BindDetailComponent(SDescrizione, "EditValue", "Descrizione")
    End Sub

    Private Sub ContiForm_AmbiguosInsertType(ByRef Master As Boolean, ByRef Detail As Boolean, ByRef LevelName As String) Handles Me.AmbiguosInsertType
        Changes.Add("Ambiguos " & LevelName)
        ' Both flags are ByRef and exactly one is set: True in InsertDetail inserts a sub-account,
        ' False an account.
        Detail = InsertDetail
        Master = Not InsertDetail
    End Sub

    Private Sub ContiForm_RowChanged(ByRef sender As Object, ByVal rowtype As MultiplePageForm.RowType) Handles Me.RowChanged
        ' The description is read from the table of the level that changed, giving entries such as
        ' "CHILD Cassa filiale".
        Changes.Add(rowtype.ToString & " " & If(rowtype = MultiplePageForm.RowType.CHILD, Sottoconti("Descrizione"), Conti("Descrizione")))
    End Sub

    Public Sub Command(ByVal Status As MultiplePageForm.Operation)
        SetDataEntryStatus(Status)
    End Sub

    Public ReadOnly Property Status() As MultiplePageForm.Operation
        Get
            Return DataEntryStatus
        End Get
    End Property
End Class
