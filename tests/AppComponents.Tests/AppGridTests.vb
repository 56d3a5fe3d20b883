''' <summary>
''' AppGrid (002) over the grid, bound the way the data-entry screens bind it: through 009's
''' AppBindingManager on the window's BindingContext.
''' </summary>
Public Class AppGridTests

    <Fact>
    Public Sub BoundTableShowsItsRowsAndFieldsInTheMasterView()
        Using f As New GridForm
            Dim Conti As MemoryTable = GridForm.Conti()
            Dim Bm As New AppBindingManager(f.BindingContext, Conti)
            Bm.BindToComponent(f.Grid)
            Dim View As GridView = f.Grid.MasterView

            Assert.Equal(4, View.RowCount)
            Assert.Equal("Codice,Descrizione,Tipo", String.Join(",", (From c As DevExpress.XtraGrid.Columns.GridColumn In View.Columns Select c.FieldName)))
            Assert.Equal("Capitale", View.GetRowCellValue(2, View.Columns("Descrizione")))
            Assert.Same(Conti.Table.Rows(3), View.GetDataRow(3))
            ' A row the table gains shows in the grid.
            Conti.Table.Rows.Add(5, "Fornitori", 2)
            Assert.Equal(5, View.RowCount)
        End Using
    End Sub

    ''' <summary>
    ''' A grid given a second source raises RowChanged once per move, as with the first.
    ''' </summary>
    <Fact>
    Public Sub SecondSourceRaisesRowChangedOnce()
        Using f As New GridForm
            f.Grid.DataSource = GridForm.Conti().Table
            f.Grid.DataSource = GridForm.Conti().Table
            Dim Volte As Integer = 0
            AddHandler f.Grid.RowChanged, Sub(s As Object, ByRef r As DataRow) Volte += 1

            f.Grid.MasterView.FocusedRowHandle = 2
            Assert.Equal(1, Volte)
        End Using
    End Sub

    ''' <summary>
    ''' A grid given a detail source after its source raises RowChanged once per move.
    ''' </summary>
    <Fact>
    Public Sub DetailSourceRaisesRowChangedOnce()
        Using f As New GridForm
            f.Grid.DataSource = GridForm.Conti().Table
            f.Grid.DetailDataSource("Conti_Sottoconti") = New DataTable("Sottoconti")
            Dim Volte As Integer = 0
            AddHandler f.Grid.RowChanged, Sub(s As Object, ByRef r As DataRow) Volte += 1

            f.Grid.MasterView.FocusedRowHandle = 2
            Assert.Equal(1, Volte)
        End Using
    End Sub

    ''' <summary>
    ''' The grid and the binding manager share one position: moving either moves the other and the
    ''' table class's current row, and the grid raises RowChanged with the row.
    ''' </summary>
    <Fact>
    Public Sub FocusedRowAndBindingPositionMoveTogether()
        Using f As New GridForm
            Dim Conti As MemoryTable = GridForm.Conti()
            Dim Bm As New AppBindingManager(f.BindingContext, Conti)
            Bm.BindToComponent(f.Grid)
            Dim View As GridView = f.Grid.MasterView
            Dim Changed As DataRow = Nothing
            AddHandler f.Grid.RowChanged, Sub(s As Object, ByRef r As DataRow) Changed = r

            Bm.SortFieldList = "Codice"
            Bm.Find(New Object() {3})
            Assert.Equal(2, View.FocusedRowHandle)
            Assert.Equal("Capitale", Changed("Descrizione"))

            ' Sorted by description, the grid's order differs from the table's.
            View.Columns("Descrizione").SortOrder = DevExpress.XtraGrid.ColumnSortOrder.Descending
            Assert.Equal("O'Brien crediti", View.GetRowCellValue(0, View.Columns("Descrizione")))
            Assert.Equal("Capitale", View.GetRowCellValue(View.FocusedRowHandle, View.Columns("Descrizione")))
            View.FocusedRowHandle = 0
            Assert.Equal(4, Conti.Item("Codice"))
            Assert.Equal(4, Changed("Codice"))
        End Using
    End Sub

    ''' <summary>
    ''' A cell of an editable grid is edited through the DorleMex lookup of the column: the key
    ''' picked is written into the row and the cell shows its description.
    ''' </summary>
    <Fact>
    Public Sub LookupCellEditWritesTheKeyBackToTheRow()
        Using f As New GridForm
            Dim Conti As MemoryTable = GridForm.Conti()
            f.Grid.DataSource = Conti.Table
            Dim Tipi As New DataTable
            Tipi.Columns.Add("Tipo", GetType(Integer))
            Tipi.Columns.Add("Descrizione", GetType(String))
            Tipi.Rows.Add(1, "Attivo")
            Tipi.Rows.Add(2, "Passivo")
            With f.Grid.LookUpEdit_Interno.Properties
                .ReadOnly = False
                .LookUpData.DataSource = Tipi
                .PopulateColumns()
                .LookUpData.DisplayField = "Descrizione"
                .LookUpData.KeyField = "Tipo"
            End With
            Dim View As GridView = f.Grid.MasterView
            View.Columns("Tipo").ColumnEdit = f.Grid.LookUpEdit_Interno
            View.BehaviorOptions = View.BehaviorOptions Or CType(16, BehaviorOptionsFlags)
            Assert.Equal("Attivo", View.GetRowCellDisplayText(1, View.Columns("Tipo")))

            View.FocusedRowHandle = 1
            View.FocusedColumn = View.Columns("Tipo")
            View.ShowEditor()
            Assert.IsType(Of DorleMex.XtraEditors.LookUpEdit)(View.ActiveEditor)
            View.ActiveEditor.EditValue = 2
            View.CloseEditor()

            Assert.Null(View.ActiveEditor)
            Assert.Equal(2, Conti.Table.Rows(1)("Tipo"))
            Assert.Equal("Passivo", View.GetRowCellDisplayText(1, View.Columns("Tipo")))
        End Using
    End Sub

    ''' <summary>
    ''' AppGrid's column filter: a prefix match on text (quotes doubled), equality on integers.
    ''' </summary>
    <Fact>
    Public Sub ColumnFilterKeepsTheMatchingRows()
        Using f As New GridForm
            f.Grid.DataSource = GridForm.Conti().Table
            Dim View As GridView = f.Grid.MasterView

            f.Grid.ApplyColumnFilter(View, "Descrizione", "Ca")
            Assert.Equal(2, View.RowCount)
            f.Grid.ApplyColumnFilter(View, "Descrizione", "O'B")
            Assert.Equal(1, View.RowCount)
            Assert.Equal(4, View.GetRowCellValue(0, View.Columns("Codice")))
            f.Grid.RemoveColumnFilter(View, "Descrizione")
            f.Grid.ApplyColumnFilter(View, "Tipo", "2")
            Assert.Equal(1, View.RowCount)
            f.Grid.RemoveAllFilter(View)
            Assert.Equal(4, View.RowCount)
        End Using
    End Sub

    ''' <summary>
    ''' Master and detail bound through two binding managers on one relation: expanding a master row
    ''' shows its detail rows, and focusing a detail row moves the detail table to it.
    ''' </summary>
    <Fact>
    Public Sub ExpandedMasterRowShowsItsDetailRowsAndDrivesTheDetailBinding()
        Using f As New GridForm
            Dim Conti As MemoryTable = GridForm.Conti()
            Dim Sotto As New MemoryTable("Sottoconti", "Conto,Sottoconto", New DataColumn("Conto", GetType(Integer)), New DataColumn("Sottoconto", GetType(Integer)), New DataColumn("Descrizione", GetType(String)))
            Sotto.Table.Rows.Add(1, 1, "Cassa sede")
            Sotto.Table.Rows.Add(1, 2, "Cassa filiale")
            Sotto.Table.Rows.Add(2, 1, "Banca uno")
            Dim MasterBm As New AppBindingManager(f.BindingContext, Conti)
            MasterBm.BindToComponent(f.Grid)
            Dim DetailBm As New AppBindingManager(f.BindingContext, Sotto, Conti, "Conti_Sottoconti")
            DetailBm.MasterFields = New String() {"Codice"}
            DetailBm.ChildFields = New String() {"Conto"}
            DetailBm.BindToComponent(f.Grid, True)
            Dim Expanded As String = Nothing
            AddHandler f.Grid.ExpandingDetailView, Sub(e As DevExpress.XtraGrid.ViewOperationEventArgs) Expanded = e.View.LevelName

            Dim View As GridView = f.Grid.MasterView
            Assert.True(View.CanExpandMasterRow(0))
            Assert.False(View.CanExpandMasterRow(2))
            View.SetMasterRowExpanded(0, True)

            Assert.Equal("Conti_Sottoconti", Expanded)
            Assert.Equal(AppGrid.GridRowType.EXPANDED, f.Grid.RowType)
            Dim Detail As GridView = f.Grid.ChildView("Conti_Sottoconti")
            Assert.Equal(2, Detail.RowCount)
            Assert.Equal(1, Detail.DetailLevel)
            Detail.FocusedRowHandle = 1
            Assert.Equal("Cassa filiale", Sotto.Item("Descrizione"))
        End Using
    End Sub

    ''' <summary>
    ''' Shown in a window, the grid draws the binding's row as its current row, and showing it does
    ''' not move the binding.
    ''' </summary>
    <Fact>
    Public Sub ShownGridKeepsAndShowsTheBindingsRow()
        Using f As New GridForm
            Dim Conti As MemoryTable = GridForm.Conti()
            Dim Bm As New AppBindingManager(f.BindingContext, Conti)
            Bm.BindToComponent(f.Grid)
            Bm.SortFieldList = "Codice"
            Bm.Find(New Object() {3})
            f.Show()
            Application.DoEvents()
            Assert.Equal(3, Conti.Item("Codice"))
            Dim Shown As DataGridView = (From c As Control In f.Grid.ListDataGrid.Controls, k As Control In c.Controls Where TypeOf k Is DataGridView Select CType(k, DataGridView)).First
            Assert.Equal(4, Shown.RowCount)
            Assert.Equal(2, Shown.CurrentCell.RowIndex)
            Bm.Find(New Object() {1})
            Application.DoEvents()
            Assert.Equal(0, Shown.CurrentCell.RowIndex)
        End Using
    End Sub

End Class
