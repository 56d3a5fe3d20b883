' Wraps the NotaCapitoli chapters of one note as a table and adds a Boolean Selezione column,
' defaulting to False, for marking chapters.
Option Explicit On 

Namespace AppBase
Public Class DESelezionaSezioni
  Inherits AppDb.AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal NotaID As Int32)
        MyBase.New(DataAdapterConn, Name)

        ' Assigned through MyBase because this class's own FromString is read-only and shadows the
        ' base one.
        MyBase.FromString = "NotaCapitoli"
        Me.KeyFieldsList = "NotaID"
        Me.FieldsNameList = "NotaID,Capitolo,Descrizione"
        ' The ? placeholder is bound to Param(0), the NotaID passed in.
        Me.WhereString = "NotaID = ?"
        Me.Param(0) = NotaID

        AddColumns()

    End Sub

#Region "public functions"

    Private Function AddColumns()
        Dim NewColumn As System.Data.DataColumn
        Dim Idt As System.Data.DataTable

        ' Selezione is absent from FieldsNameList, so it exists only in the internal DataTable.
        NewColumn = New System.Data.DataColumn("Selezione", GetType(Boolean))
        NewColumn.DefaultValue = False
        Idt = MyBase.GetIntDataTable()
        Idt.Columns.Add(NewColumn)

    End Function

    Public ReadOnly Property IntDataTable() As System.Data.DataTable
        Get
            Return MyBase.GetIntDataTable()
        End Get
    End Property

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

#End Region

End Class
End Namespace
