Namespace AppBase
	Friend Class ImpExpNotaRTF
#Region "GestioneNomeTabella"
		Private Table As DataTable
		Private Column As DataColumn
		' PUBLIC <<<
		Public Sub New()
			Table = New DataTable("NotaRTF")
			' The column joins Table only when GetTableSchema runs, so that call must come before
			' any use of RTF.
			Column = New DataColumn("RTF", GetType(String))
		End Sub

		Public Function GetDataTable() As DataTable
			Return Table
		End Function

		Public Function GetTableSchema() As Object
			Table.Columns.Add(Column)
		End Function


#End Region

		Public Property RTF() As String
			Get
				' The note lives only in row 0, so reading before any value is set finds no row
				' and throws.
				Return CStr(Table.Rows(0)("RTF"))
			End Get
			Set(ByVal Value As String)
				If Table.Rows.Count > 0 Then
					Table.Rows(0)("RTF") = Value
				Else
					Dim dr As DataRow
					dr = Table.NewRow
					dr("RTF") = Value
					Table.Rows.Add(dr)
					' Only the first insert is accepted, and later edits to row 0 stay pending.
					Table.AcceptChanges()
				End If
			End Set
		End Property
		' PUBLIC >>>
	End Class
End Namespace
