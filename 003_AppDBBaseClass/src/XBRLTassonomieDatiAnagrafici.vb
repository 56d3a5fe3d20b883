' Wraps XBRLTassonomieDatiAnagrafici, the per-company rows of one taxonomy code. The constructor
' limits loads to one Codice; GetDatiAzienda pivots one company's loaded rows into a single row
' whose columns are TassonomiaID values; UpdateTassonomieDatiAnagrafici brings stored rows in line
' with every company crossed with the code's Dati_Anagrafici lines, deleting first and inserting
' second.
Imports AppDb

Public Class XBRLTassonomieDatiAnagrafici
    Inherits AppDbLGTable

    Private _Conn As AppDbConnection

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal Codice As Integer)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "XBRLTassonomieDatiAnagrafici"
        KeyFieldsList = "AziendaID,Codice,TassonomiaID"
        ' Param 0 fills the single placeholder in "Codice = ?", so later loads read only this
        ' taxonomy code.
        Param(0) = Codice

        MyBase.WhereString = "Codice = ?"
        ' The connection is kept for the commands UpdateTassonomieDatiAnagrafici builds.
        _Conn = DataAdapterConn
    End Sub
    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

    Public Function GetDataTable() As DataTable
        GetDataTable = MyBase.GetIntDataTable
    End Function

    ''' <summary>
    ''' Reads the already loaded internal DataTable with no new query: each row for AziendaId adds a
    ''' column named by its TassonomiaID, filled with its Valore. Rows (A,10) and (B,20) give a row
    ''' with columns A = 10 and B = 20. The returned row is never added to its table; with no
    ''' matches it has no columns, and a repeated TassonomiaID makes Columns.Add fail.
    ''' </summary>
    Public Function GetDatiAzienda(ByVal AziendaId As String) As DataRow

        Dim xTassonomieDatiAnagrafici As System.Data.DataTable = New DataTable("AppTable")
        Dim xDatiAzienda As System.Data.DataRow
        Dim xDatiAziendaVuoto As System.Data.DataRow
        Dim xDati As System.Data.DataRow()

        ' Single quotes are doubled so the id fits inside the quoted literal of DataTable.Select.
        xDati = MyBase.GetIntDataTable.Select("AziendaId = '" & Replace(AziendaId, "'", "''") & "'")

        ' Preso solo per la creazione dei campi della nuova tabella.
        For Each xDatiAzienda In xDati
            xTassonomieDatiAnagrafici.Columns.Add(xDatiAzienda("TassonomiaID"))
        Next

        xDatiAziendaVuoto = xTassonomieDatiAnagrafici.NewRow()

        ' Filling runs as a second pass because NewRow takes the table's schema when called, so
        ' all columns must exist first.
        For Each xDatiAzienda In xDati
            xDatiAziendaVuoto.Item(xDatiAzienda("TassonomiaID")) = xDatiAzienda("Valore")
        Next

        GetDatiAzienda = xDatiAziendaVuoto

    End Function

    ''' <summary>
    ''' Both statements use the derived set of every Aziende row crossed with every
    ''' XBRLTassonomieRighe line of type Dati_Anagrafici for this Codice. The DELETE drops stored
    ''' rows for Codice with no match in that set, then the INSERT adds set members not yet stored;
    ''' matching rows, values included, are left untouched.
    ''' </summary>
    Public Sub UpdateTassonomieDatiAnagrafici(ByVal Codice As Integer)
        Dim StringSql As String = ""

        Dim CancCmd As AppDbCommand = New AppDbCommand(_Conn.ProviderType)
        CancCmd.Connection = _Conn

        ' The RIGHT OUTER JOIN keeps every stored row, and a NULL TassonomiaID on the derived side
        ' marks those without a match, such as a line no longer in the taxonomy or a company no
        ' longer in Aziende.
        StringSql = "" & _
                    "DELETE FROM XBRLTassonomieDatiAnagrafici " & _
                    "FROM (SELECT " & _
                    "Aziende.Codice AS AziendaID, " & _
                    "XBRLTassonomieRighe.Codice, " & _
                    "XBRLTassonomieRighe.TassonomiaID, " & _
                    "XBRLTassonomieRighe.TipoContenuto " & _
                    "FROM Aziende CROSS JOIN " & _
                    "XBRLTassonomieRighe " & _
                    "WHERE (XBRLTassonomieRighe.TipoDati = " & XBRLTassonomieTeste.TipoDati.Dati_Anagrafici & ") AND (XBRLTassonomieRighe.Codice = " & Codice.ToString & ")) AS TassonomieDatiAnagrafici RIGHT OUTER JOIN " & _
                    "XBRLTassonomieDatiAnagrafici ON " & _
                    "TassonomieDatiAnagrafici.AziendaID = XBRLTassonomieDatiAnagrafici.AziendaID AND " & _
                    "TassonomieDatiAnagrafici.Codice = XBRLTassonomieDatiAnagrafici.Codice AND " & _
                    "TassonomieDatiAnagrafici.TassonomiaID = XBRLTassonomieDatiAnagrafici.TassonomiaID " & _
                    "WHERE TassonomieDatiAnagrafici.TassonomiaID Is NULL AND XBRLTassonomieDatiAnagrafici.Codice = " & Codice.ToString

        CancCmd.CommandText = StringSql
        CancCmd.ExecuteNonQuery()

        ' The LEFT OUTER JOIN with a NULL stored TassonomiaID keeps only company/line pairs
        ' missing from the table, so a repeated call inserts nothing new.
        StringSql = "" & _
                    "INSERT INTO XBRLTassonomieDatiAnagrafici " & _
                    "(AziendaID, Codice, TassonomiaID, TipoContenuto) " & _
                    "SELECT " & _
                    "TassonomieDatiAnagrafici.AziendaID, " & _
                    "TassonomieDatiAnagrafici.Codice, " & _
                    "TassonomieDatiAnagrafici.TassonomiaID, " & _
                    "TassonomieDatiAnagrafici.TipoContenuto " & _
                    "FROM (SELECT " & _
                    "Aziende.Codice AS AziendaID, " & _
                    "XBRLTassonomieRighe.Codice, " & _
                    "XBRLTassonomieRighe.TassonomiaID, " & _
                    "XBRLTassonomieRighe.TipoContenuto " & _
                    "FROM Aziende CROSS JOIN " & _
                    "XBRLTassonomieRighe " & _
                    "      WHERE (XBRLTassonomieRighe.TipoDati = " & XBRLTassonomieTeste.TipoDati.Dati_Anagrafici & ") AND (XBRLTassonomieRighe.Codice = " & Codice.ToString & ")) AS TassonomieDatiAnagrafici LEFT OUTER JOIN " & _
                    "XBRLTassonomieDatiAnagrafici ON " & _
                    "TassonomieDatiAnagrafici.AziendaID = XBRLTassonomieDatiAnagrafici.AziendaID AND " & _
                    "TassonomieDatiAnagrafici.Codice = XBRLTassonomieDatiAnagrafici.Codice AND " & _
                    "TassonomieDatiAnagrafici.TassonomiaID = XBRLTassonomieDatiAnagrafici.TassonomiaID " & _
                    "WHERE (XBRLTassonomieDatiAnagrafici.TassonomiaID IS NULL)"

        CancCmd.CommandText = StringSql
        CancCmd.ExecuteNonQuery()


    End Sub

End Class
