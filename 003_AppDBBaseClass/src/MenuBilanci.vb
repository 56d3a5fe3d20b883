' Defines table objects for menu rows and menu item definitions, each configuring the AppDb base
' with its table and composite key.
Imports AppDb
Imports System

Public Class Menu
	Inherits AppDb.AppDbTable

	Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal MenuId As Integer)
		MyBase.New(DataAdapterConn, "Menu")
		MyBase.FromString = "Menu"
		MyBase.KeyFieldsList = "MenuID,MenuItem"
		' The ? placeholder is filled from Param(0), which the next line sets to MenuId.
		MyBase.WhereString = "MenuID = ?"
		Me.Param(0) = MenuId
	End Sub
	Public Function GetDataTable() As DataTable
		Return MyBase.GetIntDataTable()
	End Function
End Class
Public Class MenuDefs
	Inherits AppDb.AppDbTable
	Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)
		MyBase.New(DataAdapterConn, Name)
		MyBase.FromString = "MenuDefs"
		MyBase.KeyFieldsList = "MenuID,ItemIndex"
	End Sub

	Public ReadOnly Property FromString() As String
		Get
			Return MyBase.FromString
		End Get
	End Property
End Class
