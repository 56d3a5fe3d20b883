' Loads the rows of one XBRL note for one taxonomy, each tagged with the heading of the column it
' belongs to and a translated description, and writes edited values back. The constructor builds a
' fixed SELECT and installs it as the internal adapter's select command, and GetDataTable returns
' the base class's table. Update hands the table from GetIntDataTable to a separate XBRLNotaRighe
' object built in the constructor, which writes only Contenuto and PeriodoRiferimento.
Imports AppDb
Imports AppDBBaseClass
Namespace AppBase
    Public Class DENotaProspettoXBRL
        Inherits AppDbTable
        Private prvCodTraduzione As Integer
        ''' <summary>
        ''' Table object over XBRLNotaRighe on the adapter connection; Update reconfigures it on
        ''' every call before writing back.
        ''' </summary>
        Dim _XBRLNotaRighe As XBRLNotaRighe
        Public Sub New( _
         ByRef ConnGlobal As AppDbConnection, _
         ByRef DataAdapterConn As AppDbConnection, _
         ByVal Name As String, ByVal CodNota As Integer, ByVal CodProspetto As String, _
         ByVal CodTassonomia As Integer, ByVal CodTraduzione As Integer)

            MyBase.New(DataAdapterConn, Name)
            ' The same four XBRLNotaRighe columns the SELECT returns, so each loaded row can be
            ' matched to its note row when updating.
            KeyFieldsList = "NotaID,CodTassonomia,ID,TassonomiaID"
            Dim dcmdLoc As AppDbCommand = New AppDbCommand(DataAdapterConn.ProviderType)
            dcmdLoc.Connection = DataAdapterConn

            Dim strSQL As String
            Dim XBRLTT As AppDBBaseClass.XBRLTassonomieTeste = New AppDBBaseClass.XBRLTassonomieTeste(ConnGlobal, "XBRLTassonomieTeste")
            ' The two query forms differ only in the Traduzioni_1 join: when ChkVersione is true
            ' the translation must also match the row ID, otherwise only the taxonomy code and
            ' TassonomiaID.
            If XBRLTT.ChkVersione(ConnGlobal, CodTassonomia) Then
                strSQL = "SELECT DISTINCT " _
                 & "Colonne.ID AS ColID, Colonne.TassonomiaID AS ColTassonomiaID, 'Col_' + right('00'+ rtrim(XBRLNotaRighe.Colonna), 2)" _
                 & " + ' - ' + ISNull(Colonne.Descrizione, Colonne.TassonomiaID) AS ColDescrizione, XBRLNotaRighe.NotaID, " _
                 & "XBRLNotaRighe.CodTassonomia, XBRLNotaRighe.ID, XBRLNotaRighe.TassonomiaID, Traduzioni_1.Descrizione, " _
                 & "XBRLNotaRighe.Contenuto, XBRLNotaRighe.Colonna, XBRLNotaRighe.PeriodoRiferimento "
                ' The inner join keeps only rows whose Link names a column-header row of this
                ' prospect in the same note and taxonomy; rows without such a header are dropped
                ' from the result.
                strSQL = strSQL & "FROM XBRLNotaRighe INNER JOIN " _
                 & "                          (SELECT     XBRLNotaRighe_1.NotaID, XBRLNotaRighe_1.CodTassonomia, XBRLNotaRighe_1.ID, " _
                 & "XBRLNotaRighe_1.TassonomiaID, Traduzioni.Descrizione " _
                 & "                            FROM          XBRLNotaRighe AS XBRLNotaRighe_1 LEFT OUTER JOIN " _
                 & "                                                       (SELECT     Codice, TassonomiaID, CodTraduzione, Descrizione "
                ' The translation table is read by three-part name from ConnGlobal's database,
                ' while XBRLNotaRighe comes from the adapter connection, so both databases must be
                ' reachable from that connection's server.
                strSQL = strSQL & "                                                         FROM          [" & ConnGlobal.Database & "].[dbo].XBRLTassonomieRigheTrad "
                strSQL = strSQL & "                                                         WHERE      (CodTraduzione = " & CodTraduzione.ToString & ")) AS Traduzioni ON  " _
                 & "                                                   XBRLNotaRighe_1.CodTassonomia = Traduzioni.Codice AND XBRLNotaRighe_1.TassonomiaID = Traduzioni.TassonomiaID "
                ' Single quotes in CodProspetto are doubled before it is placed inside the SQL
                ' literal; the integer arguments are inserted with ToString.
                strSQL = strSQL & "                            WHERE      (XBRLNotaRighe_1.Link = '" & Replace(CodProspetto, "'", "''") & "' AND " _
                 & "XBRLNotaRighe_1.TipoTassonomia IN ('Colonna', 'Colonna-Line'))) AS Colonne ON " _
                 & "                      Colonne.TassonomiaID = XBRLNotaRighe.Link AND XBRLNotaRighe.NotaID = Colonne.NotaID AND " _
                 & "XBRLNotaRighe.CodTassonomia = Colonne.CodTassonomia LEFT OUTER JOIN " _
                 & "                          (SELECT     Codice, ID, TassonomiaID, CodTraduzione, Descrizione "
                strSQL = strSQL & "                            FROM      [" & ConnGlobal.Database & "].[dbo].XBRLTassonomieRigheTrad AS XBRLTassonomieRigheTrad_1 "
                strSQL = strSQL & "                            WHERE    (CodTraduzione = " & CodTraduzione.ToString & ")) AS Traduzioni_1 ON XBRLNotaRighe.ID = " _
                 & "Traduzioni_1.ID AND XBRLNotaRighe.CodTassonomia = Traduzioni_1.Codice AND XBRLNotaRighe.TassonomiaID = " _
                 & "Traduzioni_1.TassonomiaID "
                strSQL = strSQL & "WHERE (XBRLNotaRighe.NotaID = " & CodNota.ToString & _
                 ") AND (XBRLNotaRighe.CodTassonomia = " & CodTassonomia.ToString & ") "
                ' Sorting by column and then ID keeps each column's rows together.
                strSQL = strSQL & "ORDER BY XBRLNotaRighe.Colonna, XBRLNotaRighe.ID"
            Else
                strSQL = "SELECT DISTINCT " _
                 & "Colonne.ID AS ColID, Colonne.TassonomiaID AS ColTassonomiaID, 'Col_' + right('00'+ rtrim(XBRLNotaRighe.Colonna), 2)" _
                 & " + ' - ' + ISNull(Colonne.Descrizione, Colonne.TassonomiaID) AS ColDescrizione, XBRLNotaRighe.NotaID, " _
                 & "XBRLNotaRighe.CodTassonomia, XBRLNotaRighe.ID, XBRLNotaRighe.TassonomiaID, Traduzioni_1.Descrizione, " _
                 & "XBRLNotaRighe.Contenuto, XBRLNotaRighe.Colonna, XBRLNotaRighe.PeriodoRiferimento "
                strSQL = strSQL & "FROM XBRLNotaRighe INNER JOIN " _
                 & "                          (SELECT     XBRLNotaRighe_1.NotaID, XBRLNotaRighe_1.CodTassonomia, XBRLNotaRighe_1.ID, " _
                 & "XBRLNotaRighe_1.TassonomiaID, Traduzioni.Descrizione " _
                 & "                            FROM          XBRLNotaRighe AS XBRLNotaRighe_1 LEFT OUTER JOIN " _
                 & "                                                       (SELECT     Codice, TassonomiaID, CodTraduzione, Descrizione "
                strSQL = strSQL & "                                                         FROM          [" & ConnGlobal.Database & "].[dbo].XBRLTassonomieRigheTrad "
                strSQL = strSQL & "                                                         WHERE      (CodTraduzione = " & CodTraduzione.ToString & ")) AS Traduzioni ON  " _
                 & "                                                   XBRLNotaRighe_1.CodTassonomia = Traduzioni.Codice AND XBRLNotaRighe_1.TassonomiaID = Traduzioni.TassonomiaID "
                strSQL = strSQL & "                            WHERE      (XBRLNotaRighe_1.Link = '" & Replace(CodProspetto, "'", "''") & "' AND " _
                 & "XBRLNotaRighe_1.TipoTassonomia IN ('Colonna', 'Colonna-Line'))) AS Colonne ON " _
                 & "                      Colonne.TassonomiaID = XBRLNotaRighe.Link AND XBRLNotaRighe.NotaID = Colonne.NotaID AND " _
                 & "XBRLNotaRighe.CodTassonomia = Colonne.CodTassonomia LEFT OUTER JOIN " _
                 & "                          (SELECT     Codice, TassonomiaID, CodTraduzione, Descrizione "
                strSQL = strSQL & "                            FROM      [" & ConnGlobal.Database & "].[dbo].XBRLTassonomieRigheTrad AS XBRLTassonomieRigheTrad_1 "
                ' Without ID in this join, several translations sharing code and TassonomiaID can
                ' each match one row and yield several rows; DISTINCT removes only rows identical
                ' in every selected column.
                strSQL = strSQL & "                            WHERE    (CodTraduzione = " & CodTraduzione.ToString & ")) AS Traduzioni_1 ON XBRLNotaRighe.CodTassonomia = " _
                 & "Traduzioni_1.Codice AND XBRLNotaRighe.TassonomiaID = Traduzioni_1.TassonomiaID "
                strSQL = strSQL & "WHERE (XBRLNotaRighe.NotaID = " & CodNota.ToString & _
                  ") AND (XBRLNotaRighe.CodTassonomia = " & CodTassonomia.ToString & ") "
                strSQL = strSQL & "ORDER BY XBRLNotaRighe.Colonna, XBRLNotaRighe.ID"
            End If
            dcmdLoc.CommandText = strSQL
            ' No FromString or WhereString is set here; the whole query is carried by this select
            ' command.
            GetIntDataAdapter.SelectCommand = dcmdLoc
            ' Created on DataAdapterConn, so Update writes to the same database the note rows were
            ' read from.
            _XBRLNotaRighe = New XBRLNotaRighe(DataAdapterConn, "XBRLNotaRighe")
        End Sub

        Public ReadOnly Property FromString() As String
            Get
                FromString = MyBase.FromString
            End Get
        End Property

        Public Function GetDataTable() As DataTable
            GetDataTable = MyBase.GetIntDataTable()
        End Function
        Public Overrides Function Update()
            _XBRLNotaRighe.ParameterType() = AppDbTable.ParameterTypeAvaiable.INTERNAL
            ' Only these two columns are written back; joined columns such as ColDescrizione and
            ' Descrizione have no counterpart to update.
            _XBRLNotaRighe.FieldsNameList = "Contenuto,PeriodoRiferimento"
            ' The update command is rebuilt after the parameter type and field list are set, so it
            ' uses both.
            _XBRLNotaRighe.RefreshUpdateCmd()
            _XBRLNotaRighe.Update(MyBase.GetIntDataTable, False, AppDbTable.AvaiableOperationType.DB_UPDATE)

        End Function
    End Class
End Namespace
