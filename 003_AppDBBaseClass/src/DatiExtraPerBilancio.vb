' Lists the extra data and the table data attached to one balance. A UNION of the two link tables
' yields the definition IDs, which are then joined to DatiExtra on CodDefinizione.
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports AppDb
Public Class DatiExtraPerBilancio
    Inherits AppDbTable


    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)

        ' Both ? placeholders filter on BilancioID and nothing here fills them, so callers must
        ' set the same balance ID for each one before loading.
        MyBase.FromString = "DatiExtra INNER JOIN ((SELECT BilancioID,DatiExtraID as DatiID FROM BilanciDatiExtra Where BilancioID=?) UNION " & _
                             "(SELECT BilancioID,DatiTabelleID as DatiID FROM BilanciDatiTabelle Where BilancioID=?)) T ON DatiExtra.CodDefinizione=T.DatiID"

        FieldsNameList = "CodDefinizione,CodInterno,Codice,Descrizione,Valore,Testo,BilancioID"
        KeyFieldsList = "BilancioID,Codice"

    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

    Public Function GetDataTable() As DataTable

        Return GetIntDataTable()

    End Function
End Class
