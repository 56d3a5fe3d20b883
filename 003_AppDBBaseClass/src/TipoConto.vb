' Wraps the TipoConto table, loaded as TipoConto and Descrizione ordered by Posizione. It also
' adds an in-memory Selezione flag that turns a ";" list of account types into checked rows and
' back. AddColumns must run before SetSelect or GetSelect, because both read Selezione while
' walking every row with the base cursor.
Imports System
Imports System.Data
Imports AppDb


Public Class TipoConto : Inherits AppDbLGTable

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, _
                    ByVal Name As String)

        MyBase.New(DataAdapterConn, Name)

        MyBase.FromString = "TipoConto"
        MyBase.FieldsNameList = "TipoConto,Descrizione"
        MyBase.KeyFieldsList = "TipoConto"
        MyBase.OrderFieldsList = "Posizione"

    End Sub

    Public Function AddColumns()
        ' The column exists only in the DataTable; adding it a second time throws because the name
        ' is already taken.
        Dim cm As DataColumn = New DataColumn("Selezione", GetType(Boolean))
        cm.DefaultValue = False
        MyBase.GetIntDataTable().Columns.Add(cm)
    End Function

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

    Public Function GetDataTable() As DataTable
        Return Me.GetIntDataTable()
    End Function

    Public Sub SetSelect(ByVal ContiSelezionati As String)
        MyBase.MoveToFirst()
        Do While Not MyBase.NoMoreRows
            ' A row is checked when its TipoConto occurs anywhere inside ContiSelezionati; "A;C"
            ' checks A and C and clears B.
            MyBase.Item("Selezione") = ContiSelezionati.LastIndexOf(MyBase.Item("TipoConto")) >= 0
            MyBase.GetNextRow()
        Loop
    End Sub

    Public Function GetSelect() As String
        Dim strResult As String = ""
        MyBase.MoveToFirst()
        Do While Not MyBase.NoMoreRows
            If MyBase.Item("Selezione") = True Then
                ' Checked codes are joined in Posizione order: with A and C checked the result is
                ' "A;C", and with none it is "".
                strResult = CType(IIf(strResult = "", MyBase.Item("TipoConto"), strResult + ";" + MyBase.Item("TipoConto")), String)
            End If
            MyBase.GetNextRow()
        Loop
        Return strResult
    End Function

End Class
