' Wraps three layout-definition tables: TracciatiDefTabelle keyed by Codice, and TracciatiDefParam
' and TracciatiDefCampi, whose rows are identified by Codice plus Nome. TracciatiDefTabelle can
' also map a table name to its code.
Imports System
Imports System.Data
Imports AppDb


Public Class TracciatiDefTabelle : Inherits AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)

        MyBase.New(DataAdapterConn, Name)


        MyBase.FromString = "TracciatiDefTabelle"
        MyBase.KeyFieldsList = "Codice"

    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

    Public Function GetDataTable() As DataTable
        Return Me.GetIntDataTable()
    End Function

    ''' <summary>
    ''' Searches only the rows already loaded in memory, so the table must be loaded first; returns
    ''' -1 when no row has that name, or when more than one does.
    ''' </summary>
    Public Function GetCodeFromName(ByVal Name As String) As Integer

        ' Quotes are doubled for the filter expression: "Nota d'uso" becomes Nome='Nota d''uso'.
        Dim rwTemp() As DataRow = Me.GetIntDataTable.Select("Nome='" & Replace(Name, "'", "''") & "'")

        If rwTemp.Length = 1 Then
            Return rwTemp(0)("Codice")
        Else
            'se ritrovo un numero di righe != da 1 allora c'è un errore...
            Return -1
        End If

    End Function

End Class

Public Class TracciatiDefParam : Inherits AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)

        MyBase.New(DataAdapterConn, Name)


        MyBase.FromString = "TracciatiDefParam"
        MyBase.KeyFieldsList = "Codice,Nome"

    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

    Public Function GetDataTable() As DataTable
        Return Me.GetIntDataTable()
    End Function

End Class

Public Class TracciatiDefCampi : Inherits AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)

        MyBase.New(DataAdapterConn, Name)


        MyBase.FromString = "TracciatiDefCampi"
        MyBase.KeyFieldsList = "Codice,Nome"

    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

    Public Function GetDataTable() As DataTable
        Return Me.GetIntDataTable()
    End Function

End Class
