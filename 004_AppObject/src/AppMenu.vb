Option Explicit On
Imports DorleMex.XtraBars

''' <summary>
''' Builds a program's menu bar from the rows of the Menu table (or of the same table read from
''' BaseBarItems.xml): MenuItem identifies a row, ItemParent is the MenuItem of the submenu that
''' holds it (-1 for the bar itself), ItemType 0 makes a submenu and any other value a command,
''' MenuItemOrder gives the order, Name names the item, MenuCaption is its text, and Enabled and
''' BeginGroup are "T" or "F". A click on any command is raised as BarItemClick, where the program
''' tells the commands apart by e.Item.Name.
''' </summary>
Public Class AppMenu
    Public Event BarItemClick(ByRef e As ItemClickEventArgs)

    Private prvManager As BarManager
    Private prvItems As New Hashtable

    Public Sub New(ByVal Manager As BarManager)
        prvManager = Manager
    End Sub

    Public Sub MakeMenu(ByVal MenuBar As Bar, ByVal MenuRows As DataTable)
        For Each Row As DataRow In MenuRows.Select("ItemParent = -1", "MenuItemOrder")
            MenuBar.AddItem(NewItem(Row, MenuRows)).BeginGroup = (Row("BeginGroup") & "" = "T")
        Next
    End Sub

    ''' <summary>
    ''' The item built from the row with this Name, or Nothing when no row has it.
    ''' </summary>
    Public Function GetBarItem(ByVal Name As String) As BarItem
        Return prvItems(Name)
    End Function

    Private Function NewItem(ByVal Row As DataRow, ByVal MenuRows As DataTable) As BarItem
        Dim Item As BarItem

        If Row("ItemType") = 0 Then
            Item = New BarSubItem
        Else
            Item = New BarButtonItem
            AddHandler Item.ItemClick, AddressOf MgrItemClick
        End If
        Item.Name = Row("Name") & ""
        Item.Caption = Row("MenuCaption") & ""
        Item.Enabled = (Row("Enabled") & "" = "T")
        prvManager.Items.Add(Item)
        prvItems(Item.Name) = Item

        If Row("ItemType") = 0 Then
            For Each Child As DataRow In MenuRows.Select("ItemParent = " & CInt(Row("MenuItem")), "MenuItemOrder")
                DirectCast(Item, BarSubItem).AddItem(NewItem(Child, MenuRows)).BeginGroup = (Child("BeginGroup") & "" = "T")
            Next
        End If

        Return Item
    End Function

    Private Sub MgrItemClick(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        RaiseEvent BarItemClick(e)
    End Sub
End Class
