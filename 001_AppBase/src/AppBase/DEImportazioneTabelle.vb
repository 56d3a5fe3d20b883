' Wraps a list of companies joined to their structure header, so that a caller can fetch it as a
' DataTable and then widen that same table with extra columns for selection, definition and note
' data. Every Add method works on the table that GetIntDataTable returns, so the columns added
' there appear in GetDataTable's result.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports AppDb


Namespace AppBase
Public Class DEImportazioneTabelle
    Inherits AppDbLGTable
    Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)
        MyBase.new(DataAdapterConn, Name)
        ' The outer join keeps companies whose StrutturaID matches no structure, and their
        ' DescStruttura values come back Null.
        MyBase.FromString = "Aziende LEFT OUTER JOIN StruttureTeste ON Aziende.StrutturaID = StruttureTeste.Codice"
        MyBase.KeyFieldsList = "Codice"
        MyBase.FieldsNameList = "Aziende.Codice,CodAzienda,RagioneSociale,StrutturaID AS BilancioID,DescStruttura AS Bilancio,Tipo,StrutturaID,DescStruttura"
    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

    Public Function GetDataTable() As DataTable
        Return MyBase.GetIntDataTable
    End Function

    ''' <summary>
    ''' New rows get False in Selezione. A second call throws, because the table already holds a
    ''' column with that name.
    ''' </summary>
    Public Function AddColumns()

        Dim SelectionColumn As New DataColumn("Selezione", GetType(Boolean))
        Dim SelectionDataTable As DataTable

        SelectionColumn.DefaultValue = False

        SelectionDataTable = MyBase.GetIntDataTable()
        SelectionDataTable.Columns.Add(SelectionColumn)

    End Function

    Public Function AddColumnDefs()

        Dim ColDefinizione As New DataColumn("Definizione", GetType(String))
        Dim ColDefinizioneID As New DataColumn("DefinizioneID", GetType(Integer))
        Dim SelectionDataTable As DataTable

        SelectionDataTable = MyBase.GetIntDataTable()
        SelectionDataTable.Columns.Add(ColDefinizione)
        SelectionDataTable.Columns.Add(ColDefinizioneID)

    End Function

#Region " Ristampa da storico "

    ''' <summary>
    ''' NotaID and NotaDesc start empty. Like the other Add methods, calling this twice fails on the
    ''' duplicate column name.
    ''' </summary>
    Public Function AddColumnNota()

        Dim ColNotaID As New DataColumn("NotaID", GetType(Integer))
        Dim ColNotaDesc As New DataColumn("NotaDesc", GetType(String))
        Dim NotaDataTable As DataTable

        NotaDataTable = MyBase.GetIntDataTable()
        NotaDataTable.Columns.Add(ColNotaID)
        NotaDataTable.Columns.Add(ColNotaDesc)

    End Function

#End Region

End Class
End Namespace
