Imports System.Data.OleDb
Imports System.Data.Odbc
Imports AppDb
Public Class Divise
    Inherits AppDbLGTable


    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)

        MyBase.FromString = "Divise"
        KeyFieldsList = "Codice"
        LoadDefaultValue = True
        DefaultValues("NumeroDecimali") = 0
        DefaultValues("TabellaGlobale") = "T"
        DefaultValues("EntitaLocale") = "T"


    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

    ''' <summary>
    ''' When validation fails nothing is saved and no exception is raised; check ErrorCode.
    ''' </summary>
    Public Function Update()
        If Validating() Then
            MyBase.Update()
        End If

    End Function

    Public Overrides Function Validating() As Object
        ' Rows with no current row or a deleted row pass. NumeroDecimali empty (NULL, the default
        ' number of decimals) or up to 5 is accepted and 6 or more sets ErrorCode 1.
        If GetCurrentRow() IsNot Nothing AndAlso GetCurrentRow.RowState <> DataRowState.Deleted AndAlso Not IsDBNull(Item("NumeroDecimali")) AndAlso Item("NumeroDecimali") > 5 Then
            ErrorCode = 1
            Return False
        End If
        ErrorCode = 0
        Return True
    End Function

    Public Function GetDataTable() As DataTable
        Return GetIntDataTable()
    End Function

    Public Overloads Sub GetTableSchema()
        MyBase.GetTableSchema()
    End Sub

End Class
