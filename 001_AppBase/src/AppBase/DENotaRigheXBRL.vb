' Fills and reads the XBRLNotaRighe rows that hold the content of one XBRL note, with translated
' descriptions and section order joined in from the global database. The constructor builds a
' parameterised select for one note, and Update writes back only Contenuto and UsaValoriManuali
' through a second, unjoined table object. ValorizzaProspetto and ValorizzaNota fill Contenuto
' with direct UPDATE commands: the first from numeric and text table cells, the second from the
' linked Word note through the private RTF-to-HTML helpers. CopiaValoriManuali moves manually
' entered text between notes. StampaNotaHTML, StampaTabellaHTML and VisualizzaTabellaHTML turn
' stored content back into HTML through DocumentMgr and ToWord.TabellaToDocMgr.
Imports System.IO
Imports System.Data
Imports AppBase
Imports AppWindows
Imports AppDb
Imports AppObject
Imports AppComponents
Imports AppDBBaseClass


Namespace AppBase
    Public Class DENotaRigheXBRL
        Inherits AppDbTable

        Private prvCodTraduzione As Integer
        ''' <summary>
        ''' Plain table object over XBRLNotaRighe without joins. Update uses it to write the edited
        ''' rows, because this object's field list holds joined and computed columns that cannot be
        ''' written back.
        ''' </summary>
        Private _XBRLNotaRighe As XBRLNotaRighe
        ''' <summary>
        ''' ConnGlobal is used only for its database name, which qualifies the joined tables; all
        ''' reads run on DataAdapterConn. NotaID selects the note, and Codice with CodTraduzione
        ''' select the taxonomy translation whose descriptions are joined in.
        ''' </summary>
        Sub New(ByRef ConnGlobal As AppDbConnection, ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal NotaID As Integer, ByVal Codice As Integer, ByVal CodTraduzione As Integer)
            MyBase.New(DataAdapterConn, Name)

            ' Both joins are LEFT OUTER, so note rows with no translation or no section still
            ' load, with Descrizione or Ordine set to NULL. The two '?' placeholders sit inside
            ' the subqueries, ahead of the one in WhereString.
            MyBase.FromString = "XBRLNotaRighe TR LEFT OUTER JOIN (SELECT * FROM [" & ConnGlobal.Database & "].[dbo].[XBRLTassonomieRigheTrad] WHERE Codice = ? AND CodTraduzione = ?) TRT ON TR.ID = TRT.ID AND TR.TassonomiaID = TRT.TassonomiaID LEFT OUTER JOIN (SELECT * FROM [" & ConnGlobal.Database & "].[dbo].[XBRLTassonomieSezioni]) TRS ON TR.Sezione = TRS.SezioneId"
            KeyFieldsList = "NotaID,CodTassonomia,ID,TassonomiaID,Colonna"
            ' Valorizzato is computed rather than stored: 'T' when Contenuto is neither NULL nor
            ' empty, 'F' otherwise. Descrizione comes from the translation join and Ordine from
            ' the section join.
            FieldsNameList = "TR.NotaID,TR.CodTassonomia,TR.ID,TR.TassonomiaID,TR.Colonna,TRS.Ordine,TR.TipoTassonomia,TRT.Descrizione,TR.Contenuto,TR.LinkTabella,TR.UsaValoriManuali,TR.TipoProspetto,(Case When TR.Contenuto <> '' AND NOT TR.Contenuto IS Null Then 'T' Else 'F' end) AS Valorizzato"
            ' Drops the column and cell row types, so only structural rows such as chapters,
            ' paragraphs, comments and prospetti are listed.
            WhereString = "TR.NotaID = ? AND NOT TipoTassonomia IN ('Colonna', 'Colonna-Line', 'Gruppo-Colonne', 'Cella-Line', 'Cella-Etichetta', 'Cella')"
            ' Rows sort by section order first and then by ID inside each section. Rows with a
            ' NULL Ordine, which have no section, group together under the database's NULL
            ' ordering.
            OrderFieldsList = "Ordine,ID"
            ' Parameters are positional and follow the order of the '?' marks in the final SQL:
            ' Codice and CodTraduzione in the FROM subqueries, then NotaID in the WHERE clause.
            ' Reordering these three lines would bind the values to the wrong placeholders.
            Param(0) = Codice
            Param(1) = CodTraduzione
            Param(2) = NotaID
            prvCodTraduzione = CodTraduzione
            LoadDefaultValue = True


            _XBRLNotaRighe = New XBRLNotaRighe(DataAdapterConn, "XBRLNotaRighe")

        End Sub
        ''' <summary>
        ''' Read-only view of the joined FROM clause built in the constructor, including the global
        ''' database name.
        ''' </summary>
        Public ReadOnly Property FromString As String
            Get
                Return MyBase.FromString
            End Get
        End Property


        ''' <summary>
        ''' Returns the internal DataTable filled by GetTable. Update saves from this same table, so
        ''' edits made to the returned rows are what gets written.
        ''' </summary>
        Public Function GetDataTable() As DataTable
            Return MyBase.GetIntDataTable()
        End Function

        ''' <summary>
        ''' Counts the XBRLNotaRighe rows for NotaID on the given connection, not on the object's
        ''' own connection. Returns True when at least one row exists, so callers can tell whether
        ''' the note's rows have already been generated.
        ''' </summary>
        Public Function CheckTable(ByRef DataAdapterConn As AppDbConnection, ByVal NotaID As Integer) As Boolean
            Dim Total As Object
            Dim Cmd As AppDbCommand

            Cmd = New AppDbCommand(DataAdapterConn.ProviderType)
            Cmd.Connection = DataAdapterConn
            Cmd.CommandText = "SELECT COUNT(NotaID) AS NumeroRighe FROM XBRLNotaRighe WHERE NotaID = " & NotaID
            Total = Cmd.ExecuteScalar()

            If Total > 0 Then
                Return True
            Else
                Return False
            End If
        End Function


        ''' <summary>
        ''' The field list must be narrowed before RefreshUpdateCmd rebuilds the UPDATE command. As
        ''' a result, only Contenuto and UsaValoriManuali are written from the loaded rows, and the
        ''' joined or computed columns (Descrizione, Ordine, Valorizzato) are ignored.
        ''' </summary>
        Public Overrides Function Update() As Object

            _XBRLNotaRighe.ParameterType = ParameterTypeAvaiable.INTERNAL
            _XBRLNotaRighe.FieldsNameList = "Contenuto,UsaValoriManuali"
            _XBRLNotaRighe.RefreshUpdateCmd()
            _XBRLNotaRighe.Update(MyBase.GetIntDataTable(), True, AvaiableOperationType.DB_UPDATE)

        End Function
        ''' <summary>
        ''' For each non-manual Prospetto row of the note, finds the linked note table and copies
        ''' every mapped cell into the XBRLNotaRighe row that has the cell's ID and TassonomiaID and
        ''' Colonna = PosCol - ColonnaOffset. Each cell gets a number, a text or NULL. The
        ''' Prospetto's own rows are then marked as filled or cleared.
        ''' </summary>
        Public Sub ValorizzaProspetto(ByVal AppEnv As AppEnv, ByVal NotaID As Integer, ByVal CodTassonomia As Integer, ByVal CodEntitaColl As Integer, ByVal DivisaTabRif As Analizzatore.TipiImporto, ByVal CodStrutturaBil As Integer)
            Dim XBRLRigheProspetto As XBRLNotaRighe
            Dim XBRLTabelleCelle As XBRLTabelleCelle
            Dim TabelleCelleContNum As TabelleCelleContNum
            Dim TabelleCelleContTesto As TabelleCelleContTesto
            Dim formato As String
            Dim colName As String
            Dim r() As DataRow
            Dim sql As String
            Dim Cmd1 As AppDbCommand
            Dim Cmd2 As AppDbCommand
            Dim Cmd3 As AppDbCommand
            Dim CodTabella As Object
            Dim NotaValorizzata As Boolean
            Dim TrovatoValore As Boolean
            Dim Cmd1Res As Object
            Dim ColOffVal As Integer
            Dim valore As String
            Dim valoreTesto As String


            XBRLRigheProspetto = New XBRLNotaRighe(AppEnv.EnvConnLocal.Conn, "XBRLRigheProspetto")
            XBRLTabelleCelle = New XBRLTabelleCelle(AppEnv.EnvConnLocal.Conn, "XBRLTabelleCelle")
            TabelleCelleContNum = New TabelleCelleContNum(AppEnv.EnvConnLocal.Conn, "TabelleCelleContNum")
            TabelleCelleContTesto = New TabelleCelleContTesto(AppEnv.EnvConnLocal.Conn, "TabelleCelleContTesto")

            ' Up to four decimals with trailing zeros dropped. For example, 1234.50 is written as
            ' 1234.5 and 7.00 as 7.
            formato = "0.####"

            colName = "Valore1"

            ' The amount column follows the reference currency: Valore2 for the second currency,
            ' Valore1 in every other case.
            If DivisaTabRif = Analizzatore.TipiImporto.SECONDA_DIVISA Then
                colName = "Valore2"
            End If

            ' Cmd1 runs on the global connection because TabelleTassonomieNI is read there. Cmd2
            ' and Cmd3 read and update the local note tables.
            Cmd1 = New AppDbCommand(AppEnv.EnvConnGlobal.Conn.ProviderType)
            Cmd1.Connection = AppEnv.EnvConnGlobal.Conn

            Cmd2 = New AppDbCommand(AppEnv.EnvConnLocal.Conn.ProviderType)
            Cmd2.Connection = AppEnv.EnvConnLocal.Conn

            Cmd3 = New AppDbCommand(AppEnv.EnvConnLocal.Conn.ProviderType)
            Cmd3.Connection = AppEnv.EnvConnLocal.Conn

            ' Rows with UsaValoriManuali = 'T' are left out, so manually entered content is never
            ' overwritten here.
            XBRLRigheProspetto.WhereString = "NotaID = " & NotaID.ToString() & " AND CodTassonomia = " & CodTassonomia.ToString() & " AND TipoTassonomia = 'Prospetto' AND (UsaValoriManuali IS NULL OR UsaValoriManuali = 'F')"
            XBRLRigheProspetto.GetTable()

            While Not XBRLRigheProspetto.NoMoreRows
                ' Reset for each Prospetto row. It becomes True once any cell of that Prospetto's
                ' table receives a value, and it decides the final summary update.
                TrovatoValore = False

                ' Finds the header of the note table whose internal code equals the row's
                ' LinkTabella, restricted to the linked entity and to NOTA tables of XBRL nature.
                sql = "SELECT Codice FROM TabelleTesta WHERE (CodInterno = '" & XBRLRigheProspetto("LinkTabella").ToString() & "')" & " AND (CodEntitaColl = " & CodEntitaColl.ToString() & ")" & " AND (Tipo = " & TabelleTeste.TipoTabella.NOTA & ")" & " AND (Natura = " & TabelleTeste.NaturaTabella.XBRL & ")"
                Cmd2.CommandText = sql
                CodTabella = Cmd2.ExecuteScalar()

                ' When no table header is found, the cell loop is skipped and TrovatoValore stays
                ' False, so the summary step below clears the Prospetto's content.
                If CodTabella > 0 Then

                    ' The offset defaults to 1 when TabelleTassonomieNI has no row for this
                    ' structure and taxonomy line. For example, a cell at PosCol 3 with offset 1
                    ' is written to Colonna 2.
                    ColOffVal = 1
                    sql = "SELECT ColonnaOffset FROM TabelleTassonomieNI WHERE CodStruttura = " & CodStrutturaBil & " AND CodTassonomia = " & CodTassonomia & " AND ID = " & XBRLRigheProspetto("ID") & " AND TassonomiaID = '" & XBRLRigheProspetto("TassonomiaID") & "'"
                    Cmd1.CommandText = sql
                    Cmd1Res = Cmd1.ExecuteScalar()
                    If Not Cmd1Res Is Nothing Then
                        ColOffVal = CInt(Cmd1Res)
                    End If

                    ' All numeric and text cells of the table are loaded once. Each grid position
                    ' is then looked up in memory with SelectRow instead of one query per cell.
                    TabelleCelleContNum.WhereString = "Codice = " & CodTabella.ToString()
                    TabelleCelleContNum.GetTable()

                    TabelleCelleContTesto.WhereString = "Codice = " & CodTabella.ToString()
                    TabelleCelleContTesto.GetTable()

                    ' The cell map for this note, taxonomy and link gives each grid position
                    ' (PosRiga, PosCol) and the ID and TassonomiaID of the note row that receives
                    ' it.
                    XBRLTabelleCelle.WhereString = "NotaID = " & NotaID.ToString() & " AND CodTassonomia = " & CodTassonomia.ToString() & " AND CodInterno = '" & XBRLRigheProspetto("LinkTabella").ToString() & "'"
                    XBRLTabelleCelle.GetTable()

                    While Not XBRLTabelleCelle.NoMoreRows

                        ' Tracks whether this single cell got a number or a text; if neither, the
                        ' cell is cleared below.
                        NotaValorizzata = False
                        r = TabelleCelleContNum.SelectRow("PosRiga = " & XBRLTabelleCelle("PosRiga") & " AND PosCol = " & XBRLTabelleCelle("PosCol"))

                        If r.Length > 0 Then

                            ' Appending "" turns a DBNull amount into an empty string, so the
                            ' empty test below covers missing values too.
                            valore = (r(0)(colName) & "")

                            ' Empty and zero amounts are not written. Such a cell can still take a
                            ' text value below, or otherwise it is set to NULL.
                            If Not (valore = "" OrElse Convert.ToDecimal(valore) = 0) Then 'valore presente e non nullo
                                Cmd3.CommandText = "UPDATE XBRLNotaRighe SET Contenuto = '" & Format(r(0)(colName), formato) & "' WHERE NotaID = " & NotaID & " AND CodTassonomia = " & CodTassonomia & " AND ID = " & XBRLTabelleCelle("ID") & " AND TassonomiaID = '" & XBRLTabelleCelle("TassonomiaID") & "' AND Colonna = " & (XBRLTabelleCelle("PosCol") - ColOffVal)
                                Cmd3.ExecuteNonQuery()
                                NotaValorizzata = True
                            End If

                        Else
                            'cella con valore testuale o senza valore associato
                        End If

                        ' The text check runs after the numeric one on the same target row. If a
                        ' position has both a non-zero amount and a text, the text UPDATE runs
                        ' last and its value remains.
                        r = TabelleCelleContTesto.SelectRow("PosRiga = " & XBRLTabelleCelle("PosRiga") & " AND PosCol = " & XBRLTabelleCelle("PosCol"))

                        If r.Length > 0 Then
                            valoreTesto = r(0)("Contenuto") & ""

                            ' An empty text or "NN" in any letter case counts as no value. Single
                            ' quotes are doubled so the text fits inside the SQL string literal.
                            If Not valoreTesto = "" And Not valoreTesto.ToUpper() = "NN" Then
                                valoreTesto = valoreTesto.Replace("'", "''")
                                Cmd3.CommandText = "UPDATE XBRLNotaRighe SET Contenuto = '" & valoreTesto & "' WHERE NotaID = " & NotaID & " AND CodTassonomia = " & CodTassonomia & " AND ID = " & XBRLTabelleCelle("ID") & " AND TassonomiaID = '" & XBRLTabelleCelle("TassonomiaID") & "' AND Colonna = " & (XBRLTabelleCelle("PosCol") - ColOffVal)
                                Cmd3.ExecuteNonQuery()
                                NotaValorizzata = True
                            End If
                        Else
                            'cella senza valore testuale associato
                        End If

                        'Se non è stato trovato nessun valore o testo, la cella viene azzerata.
                        If Not NotaValorizzata Then
                            ' Clearing unmatched cells removes values left by an earlier run when
                            ' the source cell has since been emptied.
                            Cmd3.CommandText = "UPDATE XBRLNotaRighe SET Contenuto = Null WHERE NotaID = " & NotaID & " AND CodTassonomia = " & CodTassonomia & " AND ID = " & XBRLTabelleCelle("ID") & " AND TassonomiaID = '" & XBRLTabelleCelle("TassonomiaID") & "' AND Colonna = " & (XBRLTabelleCelle("PosCol") - ColOffVal)
                            Cmd3.ExecuteNonQuery()
                        Else
                            TrovatoValore = True
                        End If

                        XBRLTabelleCelle.GetNextRow()
                    End While

                End If

                ' These updates match every row of the note and taxonomy with the Prospetto's
                ' TassonomiaID, whatever its ID or Colonna. They run even when no linked table was
                ' found.
                If TrovatoValore Then
                    Cmd3.CommandText = "UPDATE XBRLNotaRighe SET Contenuto = 'Prospetto valorizzato.' WHERE NotaID = " & NotaID & " AND CodTassonomia = " & CodTassonomia & " AND TassonomiaID = '" & XBRLRigheProspetto("TassonomiaID") & "'"
                Else
                    Cmd3.CommandText = "UPDATE XBRLNotaRighe SET Contenuto = Null WHERE NotaID = " & NotaID & " AND CodTassonomia = " & CodTassonomia & " AND TassonomiaID = '" & XBRLRigheProspetto("TassonomiaID") & "'"
                End If

                Cmd3.ExecuteNonQuery()

                XBRLRigheProspetto.GetNextRow()
            End While

        End Sub
        ''' <summary>
        ''' Opens the Word file of the linked balance note and, for each non-manual Introduzione or
        ''' Commento row, stores that taxonomy's text from the document as HTML. It exits without
        ''' changes when the file is missing or ToWord reports a document error.
        ''' </summary>
        Public Sub ValorizzaNota(ByVal AppEnv As AppEnv, ByVal CodNotaColl As Integer, ByVal NotaID As Integer, ByVal CodTassonomia As Integer)
            Dim NotaBilancio As AppDBBaseClass.Nota
            Dim ToWord As ToWord
            Dim SelezionaSezioni As DESelezionaSezioni
            Dim TestaBilancioColl As DataRow
            Dim BilancioRettificatiTeste As BilanciRettificatiTeste
            Dim XBRLNotaRighe As XBRLNotaRighe
            Dim Cmd As AppDbCommand
            Dim ContenutoTassonomiaHTML As String
            Dim ContenutoTassonomiaRTF As String

            NotaBilancio = New AppDBBaseClass.Nota(AppEnv.EnvConnLocal.Conn, "NotaBilancio")
            NotaBilancio.WhereString = "Codice = " & CodNotaColl.ToString()
            NotaBilancio.GetTable()

            'verifica che la nota collegata sia stata generata, eliminata o rimossa con pulsante dx del mouse da albero del bilancio coll
            If Not System.IO.File.Exists(AppEnv.Path & NotaBilancio("NomeFile")) Then
                Exit Sub 'Nota non presente
            End If

            ToWord = New ToWord(AppEnv.Path & NotaBilancio("NomeFile"))
            If ToWord.DocumentError Then
                Exit Sub
            End If

            BilancioRettificatiTeste = New BilanciRettificatiTeste(AppEnv.EnvConnLocal.Conn, "BilanciTeste", AppEnv.EnvPeriodi.PeriodoID, 0)
            BilancioRettificatiTeste.GetTable()
            ' Takes the first balance head of the current period whose Codice equals the note's
            ' CodEntitaColl. If none matches, indexing (0) throws.
            TestaBilancioColl = BilancioRettificatiTeste.GetDataTable().Select("Codice = " & NotaBilancio("CodEntitaColl").ToString())(0)


            SelezionaSezioni = New DESelezionaSezioni(AppEnv.EnvConnLocal.Conn, "SelezionaSezioni", NotaBilancio("Codice"))
            SelezionaSezioni.GetTable()

            ToWord.AppEnv = AppEnv
            ToWord.NotaID = CodNotaColl
            ToWord.TipoNota = NotaBilancio("Tipo")
            ToWord.TestaBilancioColl = TestaBilancioColl
            ToWord.DivisaTabRif = NotaBilancio("DivisaTabRif")
            ToWord.AutoCalc = False
            ' Select("") returns every loaded section row, so ToWord receives all sections
            ' selected for the note.
            ToWord.Sezioni = SelezionaSezioni.IntDataTable.Select("")
            ' PrepareToXBRL runs once after all properties are set and before any
            ' GetTestoTassonomia call in the loop below.
            ToWord.PrepareToXBRL()

            Cmd = New AppDbCommand(AppEnv.EnvConnLocal.Conn.ProviderType)
            Cmd.Connection = AppEnv.EnvConnLocal.Conn

            XBRLNotaRighe = New XBRLNotaRighe(AppEnv.EnvConnLocal.Conn, "XBRLNotaRighe")
            XBRLNotaRighe.WhereString = "NotaID = " & NotaID.ToString() & " AND CodTassonomia = " & CodTassonomia.ToString() & " AND (TipoTassonomia = 'Introduzione' OR TipoTassonomia = 'Commento') AND (UsaValoriManuali IS NULL OR UsaValoriManuali = 'F')"
            XBRLNotaRighe.GetTable()


            While Not XBRLNotaRighe.NoMoreRows

                ' The RTF text is the return value. The HTML variable, passed as the second
                ' argument, is only tested for emptiness below; the stored HTML is then rebuilt
                ' from the RTF.
                ContenutoTassonomiaRTF = ToWord.GetTestoTassonomia(XBRLNotaRighe("TassonomiaID").ToString(), ContenutoTassonomiaHTML)

                If Not ContenutoTassonomiaRTF = "" And Not ContenutoTassonomiaHTML = "" Then 'memorizzazione testo tassonomia in XBRLNotaRighe anche se vuoto
                    ' The order matters. First the RTF becomes HTML with tables, then table
                    ' placeholders are expanded into HTML tables, and last the text outside
                    ' <table> blocks is escaped, so generated table markup is left untouched by
                    ' the escaping.
                    ContenutoTassonomiaHTML = replaceTableRtf2HTML(ContenutoTassonomiaRTF)
                    ContenutoTassonomiaHTML = replaceTableTag2HTML(AppEnv, ContenutoTassonomiaHTML, NotaBilancio("CodEntitaColl"))
                    ContenutoTassonomiaHTML = replaceChar2Html(ContenutoTassonomiaHTML)
                    Cmd.CommandText = "UPDATE XBRLNotaRighe SET Contenuto = '" & ContenutoTassonomiaHTML & "' WHERE NotaID = " & NotaID.ToString() & " AND CodTassonomia = " & CodTassonomia.ToString() & " AND ID = " & XBRLNotaRighe("ID").ToString() & " AND TassonomiaID = '" & XBRLNotaRighe("TassonomiaID").ToString() & "'"
                    Cmd.ExecuteNonQuery()
                Else
                    ' When either form of the text is empty, Contenuto is set to NULL so an
                    ' earlier value does not remain.
                    Cmd.CommandText = "UPDATE XBRLNotaRighe SET Contenuto = null WHERE NotaID = " & NotaID.ToString() & " AND CodTassonomia = " & CodTassonomia.ToString() & " AND ID = " & XBRLNotaRighe("ID").ToString() & " AND TassonomiaID = '" & XBRLNotaRighe("TassonomiaID").ToString() & "'"
                    Cmd.ExecuteNonQuery()
                End If

                XBRLNotaRighe.GetNextRow()
            End While
        End Sub

        ''' <summary>
        ''' Prepares plain text for HTML inside an SQL literal: quotes are doubled, CR is dropped,
        ''' LF becomes &lt;br/&gt; and &amp; becomes &amp;amp;. For example, "a'b" CR LF "c&amp;d"
        ''' becomes "a''b&lt;br/&gt;c&amp;amp;d".
        ''' </summary>
        Private Function convertChar2Html(contenuto As String)
            contenuto = contenuto.Replace("'", "''")
            contenuto = contenuto.Replace(Chr(13), "")
            contenuto = contenuto.Replace(Chr(10), "<br/>")
            contenuto = contenuto.Replace("&", "&amp;")

            Return contenuto
        End Function

        ''' <summary>
        ''' Escapes only the text outside table blocks. The text before each "&lt;table" is
        ''' converted, the block up to and including its "&lt;/table&gt;" is copied verbatim, and
        ''' the rest is handled recursively. For example, "x&amp;y&lt;table&gt;..&lt;/table&gt;z"
        ''' becomes "x&amp;amp;y&lt;table&gt;..&lt;/table&gt;z". It expects every "&lt;table" to
        ''' have a later "&lt;/table&gt;".
        ''' </summary>
        Private Function replaceChar2Html(msg As String) As String
            Dim posTabella As Integer = 0
            Dim posTabEnd As Integer = 0
            Dim ret As String = ""

            'ricerca tag iniziale tabella
            posTabella = msg.IndexOf("<table")

            If posTabella >= 0 Then
                ret = msg.Substring(0, posTabella)
                ret = convertChar2Html(ret)

                posTabEnd = msg.IndexOf("</table>", posTabella)
                ret += msg.Substring(posTabella, posTabEnd - posTabella + "</table>".Length)

                Return ret & replaceChar2Html(msg.Substring(posTabEnd + "</table>".Length))
            Else
                msg = convertChar2Html(msg)
                Return msg
            End If
        End Function


        ''' <summary>
        ''' Renders the note table whose CodInterno equals contenuto, for the given linked entity,
        ''' into a new document and returns it as clean HTML. It returns "" when no such table
        ''' exists, which replaceTableTag2HTML reads as "keep the placeholder".
        ''' </summary>
        Private Function CreateTableHTML(ByVal AppEnv As AppEnv, ByVal contenuto As String, ByVal CodEntitaColl As Integer)
            Dim TabelleTeste As TabelleTeste
            Dim DocuMgr As DocumentManager.DocumentMgr
            Dim celle(,) As String
            Dim tableHTML As String = ""


            DocuMgr = New DocumentManager.DocumentMgr()
            DocuMgr.NewDocument()

            TabelleTeste = New TabelleTeste(AppEnv.EnvConnLocal.Conn, "TesteTab")
            ' CodInterno is bound as a parameter, so the placeholder text passed in is not
            ' inserted into the SQL.
            TabelleTeste.WhereString = "CodEntitaColl = " & CodEntitaColl & " AND CodInterno = ?"
            TabelleTeste.Param(0) = contenuto
            TabelleTeste.GetTable()

            If Not TabelleTeste.NoMoreRows Then
                ' The cell array is sized from the table header, NumRighe by NumColonne, with
                ' 0-based bounds. For example, a 3x4 table gives celle(2, 3).
                ReDim celle(TabelleTeste("NumRighe") - 1, TabelleTeste("NumColonne") - 1)
                ' Tipo is set to STRUTTURA_NOTA on the loaded header row before rendering, so
                ' TabellaToDocMgr treats it as a note-structure table.
                TabelleTeste("Tipo") = TabelleTeste.TipoTabella.STRUTTURA_NOTA
                ToWord.TabellaToDocMgr(AppEnv, AppEnv.EnvConnLocal.Conn, TabelleTeste, Nothing, DocuMgr, "F"c, "", celle)
                ' HTML attribute text for the table. The same variable then receives the HTML of
                ' table 0, the only table in this new document.
                tableHTML = "border=""1"" cellspacing=""0"" cellpadding=""4"""
                tableHTML = DocuMgr.Table2CleanHTML(0, tableHTML, False, True)

            End If
            Return tableHTML
        End Function

        ''' <summary>
        ''' Replaces each "&lt; Tabella_HTML : code&gt;" placeholder with the HTML of the table
        ''' whose internal code matches. Placeholders whose table is not found, or that have no
        ''' closing "&gt;", are kept as literal text. Recursion continues after each handled marker,
        ''' so every marker is examined once and the recursion ends.
        ''' </summary>
        Private Function replaceTableTag2HTML(ByVal AppEnv As AppEnv, ByVal msg As String, ByVal CodEntitaColl As Integer) As String
            Dim posTabDES As Integer = 0
            Dim posTabDEE As Integer = 0
            Dim posTabella As Integer = 0
            Dim tagIniziale As String = ""
            Dim campo As String = ""

            'ricerca tag iniziale tabella
            posTabella = msg.IndexOf("< Tabella_HTML : ")

            If posTabella >= 0 Then
                tagIniziale = msg.Substring(0, posTabella)
                posTabDES = posTabella + "< Tabella_HTML : ".Length
                posTabDEE = msg.IndexOf(">", posTabDES)

                'Se non trova il tag chiusura allora mantiene il tag di apertura della tabella
                If posTabDEE > 0 Then
                    ' The code length stops one character before ">", dropping the space in front
                    ' of it. For example, "< Tabella_HTML : T1 >" yields the code "T1".
                    campo = CreateTableHTML(AppEnv, msg.Substring(posTabDES, posTabDEE - posTabDES - 1), CodEntitaColl)

                    If Not campo = "" Then
                        tagIniziale += campo
                        Return tagIniziale & replaceTableTag2HTML(AppEnv, msg.Substring(posTabDEE + 1), CodEntitaColl)
                    Else
                        ' The marker is re-emitted and the search restarts just past it, so the
                        ' same marker is not found again.
                        Return tagIniziale & "< Tabella_HTML : " & replaceTableTag2HTML(AppEnv, msg.Substring(posTabDES), CodEntitaColl)
                    End If

                Else
                    Return tagIniziale & "< Tabella_HTML : " & replaceTableTag2HTML(AppEnv, msg.Substring(posTabDES), CodEntitaColl)
                End If
            Else
                Return msg
            End If
        End Function

        ''' <summary>
        ''' Loads the RTF into a new document and returns the HTML produced by ConvertTable2HTML
        ''' with bordered table attributes. ValorizzaNota stores this result as the section's HTML.
        ''' </summary>
        Private Function replaceTableRtf2HTML(ByVal contenutoRtf As String)
            Dim DocuMgr As DocumentManager.DocumentMgr
            Dim tableHTML As String

            DocuMgr = New DocumentManager.DocumentMgr()
            DocuMgr.NewDocument()
            DocuMgr.AppendRtfText(contenutoRtf)

            tableHTML = "border=""1"" cellspacing=""0"" cellpadding=""4"""
            tableHTML = DocuMgr.ConvertTable2HTML(tableHTML, False, True)

            Return tableHTML
        End Function


        ''' <summary>
        ''' Copies manually entered Introduzione and Commento content from one note and taxonomy
        ''' (ConnFrom) to another (ConnTo). Target rows are matched by TassonomiaID only. If the
        ''' source has no manual rows, the target is left unchanged.
        ''' </summary>
        Public Sub CopiaValoriManuali(ByVal ConnFrom As AppDbConnection, ByVal ConnTo As AppDbConnection, ByVal NotaIdFrom As Integer, ByVal NotaIdTo As Integer, ByVal CodTassonomiaFrom As Integer, ByVal CodTassonomiaTo As Integer)
            Dim Cmd2 As AppDbCommand
            Dim XBRLNotaRighe As XBRLNotaRighe
            Dim Contenuto As String


            Cmd2 = New AppDbCommand(ConnTo.ProviderType)
            Cmd2.Connection = ConnTo

            XBRLNotaRighe = New XBRLNotaRighe(ConnFrom, "XBRLNotaRigheFrom")
            XBRLNotaRighe.WhereString = "NotaID = " & NotaIdFrom.ToString() & " AND CodTassonomia = " & CodTassonomiaFrom.ToString() & " AND (TipoTassonomia = 'Introduzione' OR TipoTassonomia = 'Commento') AND (UsaValoriManuali = 'T')"
            XBRLNotaRighe.GetTable()

            ' Only when the source has manual rows are all manual target rows reset first to NULL
            ' with flag 'F'. Target rows that are not matched by the copy below therefore stop
            ' being manual.
            If Not XBRLNotaRighe.NoMoreRows Then
                Cmd2.CommandText = "UPDATE XBRLNotaRighe SET Contenuto = Null, UsaValoriManuali = 'F' WHERE NotaID = " & NotaIdTo.ToString() & " AND CodTassonomia = " & CodTassonomiaTo.ToString() & " AND (UsaValoriManuali = 'T')"
                Cmd2.ExecuteNonQuery()
            End If

            While Not XBRLNotaRighe.NoMoreRows

                ' Appending "" covers DBNull. An empty source still marks the target row as
                ' manual, with NULL content, so automatic filling skips it.
                If XBRLNotaRighe("contenuto") & "" <> "" Then
                    ' Quotes are doubled because the text goes inside an SQL string literal.
                    Contenuto = XBRLNotaRighe("contenuto").ToString().Replace("'", "''")
                    Cmd2.CommandText = "UPDATE XBRLNotaRighe SET Contenuto = '" & Contenuto & "', UsaValoriManuali = 'T' WHERE NotaID = " & NotaIdTo.ToString() & " AND CodTassonomia = " & CodTassonomiaTo.ToString() & " AND TassonomiaID = '" & XBRLNotaRighe("TassonomiaID").ToString() & "'"
                    Cmd2.ExecuteNonQuery()
                Else
                    Cmd2.CommandText = "UPDATE XBRLNotaRighe SET Contenuto = Null, UsaValoriManuali = 'T' WHERE NotaID = " & NotaIdTo.ToString() & " AND CodTassonomia = " & CodTassonomiaTo.ToString() & " AND TassonomiaID = '" & XBRLNotaRighe("TassonomiaID").ToString() & "'"
                    Cmd2.ExecuteNonQuery()
                End If

                XBRLNotaRighe.GetNextRow()
            End While
        End Sub

        ''' <summary>
        ''' Builds one HTML page for the note and saves it as path/fileName.html. Chapter and
        ''' paragraph headings are held back and written only before the next non-blank content, so
        ''' empty sections print no heading. Prospetto rows become tables only when at least one
        ''' cell is neither empty nor "0".
        ''' </summary>
        Public Sub StampaNotaHTML(ByVal AppEnv As AppEnv, ByVal NotaID As Integer, ByVal CodTassonomia As Integer, ByVal CodStrutturaBil As Integer, ByVal CodNotaColl As Integer, ByVal TabStyleGlobal As Boolean, ByVal path As String, ByVal fileName As String, ByVal FormatoPredefinito As String)

            Dim DocuMgr As DocumentManager.DocumentMgr
            Dim SezioneDocuMgr As DocumentManager.DocumentMgr
            Dim XBRLNotaRighe As XBRLNotaRighe
            Dim XBRLTassonomieRigheTrad As XBRLTassonomieRigheTrad
            Dim TabelleTeste As TabelleTeste
            Dim TabelleTassonomieNI As TabelleTassonomieNI
            Dim TabelleCelleTassonomieNI As TabelleCelleTassonomieNI
            Dim contValorizzati As Boolean
            Dim Descrizione As String
            Dim DescrizioneParagrafo As String
            Dim Contenuto As String
            Dim Paragrafo As Boolean
            Dim Capitolo As Boolean
            Dim msgSezione As String
            Dim msg As String
            Dim r1() As System.Data.DataRow
            Dim r2() As System.Data.DataRow
            Dim r3() As System.Data.DataRow
            Dim ConnTabelle As AppDbConnection
            Dim Cmd1 As AppDbCommand
            Dim Cmd2 As AppDbCommand
            Dim Cmd1Res As Object
            Dim contRighe As Integer
            Dim contCol As Integer
            Dim celle(,) As String
            Dim table As String
            Dim XBRLTabelleCelle As XBRLTabelleCelle
            Dim valoreCella As String
            Dim ColOffV As Integer

            DocuMgr = New DocumentManager.DocumentMgr()
            DocuMgr.NewDocument()
            SezioneDocuMgr = New DocumentManager.DocumentMgr()

            XBRLTassonomieRigheTrad = New XBRLTassonomieRigheTrad(AppEnv.EnvConnGlobal.Conn, "XBRLNotaRigheTrd")
            ' Descriptions always come from translation code 1, whatever translation the
            ' constructor used.
            XBRLTassonomieRigheTrad.WhereString = "Codice = " & CodTassonomia.ToString() & " AND CodTraduzione = 1"
            XBRLTassonomieRigheTrad.GetTable()
            XBRLNotaRighe = New XBRLNotaRighe(AppEnv.EnvConnLocal.Conn, "XBRLNotaRighe")
            XBRLNotaRighe.WhereString = "NotaID = " & NotaID.ToString() & " AND CodTassonomia = " & CodTassonomia.ToString() & " AND (TipoTassonomia IN ('Capitolo', 'Paragrafo', 'Introduzione', 'Commento', 'Prospetto'))"
            XBRLNotaRighe.GetTable()
            While Not XBRLNotaRighe.NoMoreRows

                ' A new chapter also drops a pending paragraph heading from the previous chapter
                ' that never received content.
                If XBRLNotaRighe("TipoTassonomia") = "Capitolo" Then
                    Descrizione = ""
                    r1 = XBRLTassonomieRigheTrad.SelectRow("TassonomiaId = '" & XBRLNotaRighe("TassonomiaId") & "'")
                    If r1.Length > 0 Then
                        Descrizione = r1(0)("Descrizione")
                    End If
                    Capitolo = True
                    Paragrafo = False
                End If

                If XBRLNotaRighe("TipoTassonomia") = "Paragrafo" Then
                    DescrizioneParagrafo = ""
                    r2 = XBRLTassonomieRigheTrad.SelectRow("TassonomiaId = '" & XBRLNotaRighe("TassonomiaId") & "'")
                    If r2.Length > 0 Then
                        DescrizioneParagrafo = r2(0)("Descrizione")
                    End If
                    Paragrafo = True
                End If

                ' This check runs for every row type, Prospetto rows included, so a Prospetto's
                ' own non-blank Contenuto is also printed as a paragraph.
                Contenuto = XBRLNotaRighe("Contenuto").ToString()
                If Not Contenuto.Trim() = "" Then
                    msgSezione = ""
                    If Capitolo Then
                        msgSezione = "<h2><u>" & Descrizione & "</u></h2>"
                    End If

                    If Paragrafo Then
                        If Not msgSezione = "" Then
                            msgSezione = msgSezione & "<br/>" & "<h3>" & DescrizioneParagrafo & "</h3>"
                        Else
                            msgSezione = msgSezione & "<h3>" & DescrizioneParagrafo & "</h3>"
                        End If
                    End If

                    ' msg starts as Nothing; concatenating with & treats it as an empty string.
                    ' Pending headings are cleared once printed.
                    msg = msg & msgSezione & "<p>" & Contenuto & "</p>"
                    Capitolo = False
                    Paragrafo = False
                End If

                'Tabelle
                If XBRLNotaRighe("TipoTassonomia") = "Prospetto" Or False Then
                    contValorizzati = False
                    ' SezioneDocuMgr is reset for each Prospetto, so GetHtmlText below returns
                    ' only this table.
                    SezioneDocuMgr.NewDocument()

                    Dim CodTabella As Integer = -1
                    Dim WhereCodTab As String = ""

                    ' With global styles, the table layout comes from the global
                    ' TabelleTassonomieNI entry. If there is none, CodTabella stays -1 and no
                    ' header is found. Otherwise the local note table linked by LinkTabella is
                    ' used.
                    If TabStyleGlobal Then

                        TabelleTassonomieNI = New TabelleTassonomieNI(AppEnv.EnvConnGlobal.Conn, "TabelleTassonomieNI")
                        TabelleTassonomieNI.WhereString = "CodTassonomia = " & CodTassonomia & " AND Id = " & XBRLNotaRighe("Id") & " AND TassonomiaID = '" & XBRLNotaRighe("TassonomiaID") & "'"
                        TabelleTassonomieNI.GetTable()
                        If Not TabelleTassonomieNI.NoMoreRows Then
                            CodTabella = TabelleTassonomieNI("Codice")
                        End If

                        ConnTabelle = AppEnv.EnvConnGlobal.Conn
                        WhereCodTab = "Codice = " & CodTabella
                    Else
                        ConnTabelle = AppEnv.EnvConnLocal.Conn
                        WhereCodTab = "CodEntitaColl = " & CodNotaColl & " AND CodInterno = '" & XBRLNotaRighe("LinkTabella") & "' AND (Tipo = " & TabelleTeste.TipoTabella.NOTA & ") AND (Natura = " & TabelleTeste.NaturaTabella.XBRL & ")"
                    End If

                    TabelleTeste = New TabelleTeste(ConnTabelle, "TesteTabXBRL")
                    TabelleTeste.WhereString = WhereCodTab
                    TabelleTeste.GetTable()

                    If Not TabelleTeste.NoMoreRows Then

                        XBRLTabelleCelle = New XBRLTabelleCelle(AppEnv.EnvConnLocal.Conn, "XBRLTabelleCelle")

                        contRighe = 1
                        contCol = 1
                        ColOffV = 1

                        Cmd1 = New AppDbCommand(AppEnv.EnvConnGlobal.Conn.ProviderType)
                        Cmd1.Connection = AppEnv.EnvConnGlobal.Conn

                        Cmd2 = New AppDbCommand(AppEnv.EnvConnLocal.Conn.ProviderType)
                        Cmd2.Connection = AppEnv.EnvConnLocal.Conn

                        ' The column count is the highest PosCol mapped for the table. When no
                        ' cells are mapped, it stays 1.
                        Cmd2.CommandText = "SELECT Max(PosCol) FROM XBRLTabelleCelle WHERE NotaID = " & NotaID.ToString() & " AND CodTassonomia = " & CodTassonomia.ToString() & " AND CodInterno = '" & XBRLNotaRighe("LinkTabella").ToString() & "'"
                        Cmd1Res = Cmd2.ExecuteScalar()
                        If Not Cmd1Res Is Nothing And Not IsDBNull(Cmd1Res) Then
                            contCol = CInt(Cmd1Res)
                        End If

                        ReDim celle(TabelleTeste("NumRighe") - 1, contCol - 1)

                        ' Uses the same offset lookup as ValorizzaProspetto, so a value is read
                        ' from the Colonna it was written to only when the same CodStrutturaBil is
                        ' passed.
                        Cmd1.CommandText = "SELECT ColonnaOffset FROM TabelleTassonomieNI WHERE CodStruttura = " & CodStrutturaBil & " AND CodTassonomia = " & CodTassonomia & " AND ID = " & XBRLNotaRighe("ID") & " AND TassonomiaID = '" & XBRLNotaRighe("TassonomiaID") & "'"
                        Cmd1Res = Cmd1.ExecuteScalar()
                        If Not Cmd1Res Is Nothing Then
                            ColOffV = CInt(Cmd1Res)
                        End If

                        'lettura celle
                        XBRLTabelleCelle.WhereString = "NotaID = " & NotaID.ToString() & " AND CodTassonomia = " & CodTassonomia.ToString() & " AND CodInterno = '" & XBRLNotaRighe("LinkTabella").ToString() & "'"
                        XBRLTabelleCelle.GetTable()
                        While Not XBRLTabelleCelle.NoMoreRows

                            valoreCella = ""

                            Cmd2.CommandText = "SELECT Contenuto FROM XBRLNotaRighe WHERE NotaID = " & NotaID.ToString() & " AND CodTassonomia = " & CodTassonomia.ToString() & " AND ID = " & XBRLTabelleCelle("ID") & " AND TassonomiaID = '" & XBRLTabelleCelle("TassonomiaID") & "' AND Colonna = " & (XBRLTabelleCelle("PosCol") - ColOffV)
                            Cmd1Res = Cmd2.ExecuteScalar()

                            If Not Cmd1Res Is Nothing And Not IsDBNull(Cmd1Res) Then
                                valoreCella = Cmd1Res
                            End If

                            ' Positions are 1-based in the cell map, so 1 is subtracted. For
                            ' example, PosRiga 2 and PosCol 3 fill celle(1, 2).
                            contRighe = CInt(XBRLTabelleCelle("PosRiga") - 1)
                            contCol = CInt(XBRLTabelleCelle("PosCol") - 1)
                            celle(contRighe, contCol) = valoreCella

                            ' "0" counts as empty here, so a table holding only zeros is not
                            ' printed.
                            If Not contValorizzati And Not valoreCella = "" And Not valoreCella = "0" Then contValorizzati = True

                            XBRLTabelleCelle.GetNextRow()
                        End While

                        If contValorizzati Then
                            msgSezione = ""
                            table = ""

                            r3 = XBRLTassonomieRigheTrad.SelectRow("TassonomiaId = '" & XBRLNotaRighe("TassonomiaId") & "'")
                            If r3.Length > 0 Then
                                msgSezione = "<h3>" + r3(0)("Descrizione") + "</h3><br/>"
                            End If

                            ' Tipo is forced to STRUTTURA_NOTA before rendering, as in
                            ' CreateTableHTML. The collected cell values are passed in celle.
                            TabelleTeste("Tipo") = TabelleTeste.TipoTabella.STRUTTURA_NOTA
                            ToWord.TabellaToDocMgr(AppEnv, ConnTabelle, TabelleTeste, Nothing, SezioneDocuMgr, FormatoPredefinito, "", celle)
                            table = SezioneDocuMgr.GetHtmlText()
                            If Not table = "" Then
                                msg = msg & msgSezione & table
                            End If
                        End If

                    End If
                    'Fine tabella
                End If

                XBRLNotaRighe.GetNextRow()
            End While

            ' All collected HTML goes into the document in one append. The directory is created if
            ' needed before saving.
            DocuMgr.AppendHtmlText(msg)

            If Not Directory.Exists(path) Then
                Directory.CreateDirectory(path)
            End If

            DocuMgr.SaveDocument(path & System.IO.Path.DirectorySeparatorChar & fileName & ".html", DocumentManager.DocuFormat.Html)
        End Sub

        ''' <summary>
        ''' Crea la stringa Html in formato tabella di un prospetto, associato
        ''' alla tassonomia identificata nella tabella Nota XBRL.
        ''' </summary>
        ''' <param name="AppEnv">Evironment applicazione utilizzato.</param>
        ''' <param name="NotaID">Identificativo Nota.</param>
        ''' <param name="CodTassonomia">Codice tassonomia.</param>
        ''' <param name="CodStrutturaBil">Codice tabella NI.</param>
        ''' <param name="ID">ID tassonomia associata.</param>
        ''' <param name="TassonomiaID">Codice testo tassonomia.</param>
        ''' <param name="LinkTabella">Tag tabella.</param>
        ''' <param name="CodBilColl">Codice tabella Bil. coll.</param>
        ''' <returns>Stringa Html dl prospeto associato alla tassonomia.</returns>
        ''' <remarks></remarks>
        Public Shared Function StampaTabellaHTML(ByVal AppEnv As AppEnv, ByVal NotaID As Integer, ByVal CodTassonomia As Integer, ByVal CodStrutturaBil As Integer, ByVal ID As Integer, ByVal TassonomiaID As String, ByVal LinkTabella As String, ByVal CodBilColl As Integer, ByVal FormatoPredefinito As String) As String

            ' Renders one Prospetto table as HTML from the local note table linked by LinkTabella
            ' for CodBilColl. Cells are filled the same way as in StampaNotaHTML. The table is
            ' rendered even when every cell is empty. Returns "" when no table header matches.
            Dim table As String
            Dim DocuMgrLocal As DocumentManager.DocumentMgr
            Dim trovatoValore As Boolean = False
            Dim TabelleCelleTassonomieNI As TabelleCelleTassonomieNI
            Dim TabelleTassonomieNI As TabelleTassonomieNI
            Dim TabelleTeste As TabelleTeste
            Dim valoreNotaRigaXBRL As String
            Dim tabellaHTML As String = ""
            Dim XBRLTassonomieRigheTrad As XBRLTassonomieRigheTrad
            Dim contCol As Integer
            Dim celle(,) As String
            Dim Cmd1 As AppDbCommand
            Dim Cmd2 As AppDbCommand
            Dim Cmd1Res As Object
            Dim ColOffV As Integer
            Dim contRighe As Integer
            Dim valoreCella As String
            Dim XBRLTabelleCelle As XBRLTabelleCelle

            valoreNotaRigaXBRL = ""
            DocuMgrLocal = New DocumentManager.DocumentMgr()
            DocuMgrLocal.NewDocument()
            TabelleTeste = New TabelleTeste(AppEnv.EnvConnLocal.Conn, "TesteTabXBRL")

            TabelleTeste.WhereString = "CodEntitaColl = " & CodBilColl & " AND CodInterno = '" & LinkTabella & "' AND (Tipo = " & TabelleTeste.TipoTabella.NOTA & ") AND (Natura = " & TabelleTeste.NaturaTabella.XBRL & ")"
            TabelleTeste.GetTable()

            If Not TabelleTeste.NoMoreRows Then

                XBRLTabelleCelle = New XBRLTabelleCelle(AppEnv.EnvConnLocal.Conn, "XBRLTabelleCelle")

                contRighe = 1
                contCol = 1
                ColOffV = 1

                Cmd1 = New AppDbCommand(AppEnv.EnvConnGlobal.Conn.ProviderType)
                Cmd1.Connection = AppEnv.EnvConnGlobal.Conn

                Cmd2 = New AppDbCommand(AppEnv.EnvConnLocal.Conn.ProviderType)
                Cmd2.Connection = AppEnv.EnvConnLocal.Conn

                Cmd2.CommandText = "SELECT Max(PosCol) FROM XBRLTabelleCelle WHERE NotaID = " & NotaID.ToString() & " AND CodTassonomia = " & CodTassonomia.ToString() & " AND CodInterno = '" & LinkTabella & "'"
                Cmd1Res = Cmd2.ExecuteScalar()
                If Not Cmd1Res Is Nothing And Not IsDBNull(Cmd1Res) Then
                    contCol = CInt(Cmd1Res)
                End If

                ' The grid is NumRighe rows by the highest mapped PosCol columns, so cell indices
                ' (PosRiga-1, PosCol-1) stay in range.
                ReDim celle(TabelleTeste("NumRighe") - 1, contCol - 1)

                Cmd1.CommandText = "SELECT ColonnaOffset FROM TabelleTassonomieNI WHERE CodStruttura = " & CodStrutturaBil & " AND CodTassonomia = " & CodTassonomia & " AND ID = " & ID & " AND TassonomiaID = '" & TassonomiaID & "'"
                Cmd1Res = Cmd1.ExecuteScalar()
                If Not Cmd1Res Is Nothing Then
                    ColOffV = CInt(Cmd1Res)
                End If

                'lettura celle
                XBRLTabelleCelle.WhereString = "NotaID = " & NotaID.ToString() & " AND CodTassonomia = " & CodTassonomia.ToString() & " AND CodInterno = '" & LinkTabella & "'"
                XBRLTabelleCelle.GetTable()
                While Not XBRLTabelleCelle.NoMoreRows

                    valoreCella = ""
                    ' Reads the value at Colonna = PosCol - ColonnaOffset. The offset defaults to
                    ' 1, matching how ValorizzaProspetto stores cell values.
                    Cmd2.CommandText = "SELECT Contenuto FROM XBRLNotaRighe WHERE NotaID = " & NotaID.ToString() & " AND CodTassonomia = " & CodTassonomia.ToString() & " AND ID = " & XBRLTabelleCelle("ID") & " AND TassonomiaID = '" & XBRLTabelleCelle("TassonomiaID") & "' AND Colonna = " & (XBRLTabelleCelle("PosCol") - ColOffV)
                    Cmd1Res = Cmd2.ExecuteScalar()

                    If Not Cmd1Res Is Nothing And Not IsDBNull(Cmd1Res) Then
                        valoreCella = Cmd1Res
                    End If

                    contRighe = CInt(XBRLTabelleCelle("PosRiga") - 1)
                    contCol = CInt(XBRLTabelleCelle("PosCol") - 1)
                    celle(contRighe, contCol) = valoreCella

                    If Not trovatoValore And Not valoreCella = "" And Not valoreCella = "0" Then trovatoValore = True

                    XBRLTabelleCelle.GetNextRow()
                End While

                TabelleTeste("Tipo") = TabelleTeste.TipoTabella.STRUTTURA_NOTA
                ToWord.TabellaToDocMgr(AppEnv, AppEnv.EnvConnLocal.Conn, TabelleTeste, Nothing, DocuMgrLocal, FormatoPredefinito, "", celle)
                tabellaHTML = DocuMgrLocal.GetHtmlText()
            End If

            Return tabellaHTML
        End Function


        ''' <summary>
        ''' Crea la stringa Html in formato tabella di un bilancio, associato
        ''' alla tassonomia identificata nella tabella Nota XBRL.
        ''' </summary>
        ''' <param name="AppEnv">Evironment applicazione utilizzato.</param>
        ''' <param name="BilancioId">Identificativo bilancio.</param>
        ''' <param name="CodiceTabella">Codice tabella.</param>
        ''' <returns>Stringa Html dl prospeto associato alla tassonomia.</returns>
        ''' <remarks></remarks>
        Public Shared Function VisualizzaTabellaHTML(ByVal AppEnv As AppEnv, ByVal BilancioId As Integer, ByVal CodiceTabella As Integer, ByVal FormatoPredefinito As String) As String
            ' Renders the table with the given Codice as HTML together with the balance head
            ' BilancioId. Unlike the other renderers, it passes a balance row and keeps the stored
            ' Tipo. Returns "" when the table does not exist.
            Dim BilancioTesta As BilanciTeste
            Dim TabelleTeste As TabelleTeste
            Dim celle(,) As String
            Dim DocuMgrLocal As DocumentManager.DocumentMgr
            Dim tabellaHTML As String = ""

            DocuMgrLocal = New DocumentManager.DocumentMgr()
            DocuMgrLocal.NewDocument()

            TabelleTeste = New TabelleTeste(AppEnv.EnvConnLocal.Conn, "TesteTab")
            TabelleTeste.WhereString = "Codice = " & CodiceTabella
            TabelleTeste.GetTable()

            If Not TabelleTeste.NoMoreRows Then
                ' The cell array is sized from the header's NumRighe and NumColonne with 0-based
                ' bounds.
                ReDim celle(TabelleTeste("NumRighe") - 1, TabelleTeste("NumColonne") - 1)
                BilancioTesta = New BilanciTeste(AppEnv.EnvConnLocal.Conn, "BilanciTeste")
                BilancioTesta.WhereString = "Codice=?"
                BilancioTesta.Param(0) = BilancioId
                BilancioTesta.GetTable()
                ' GetCurrentRow supplies the loaded balance head, which TabellaToDocMgr receives
                ' in place of the Nothing used by the note renderers.
                ToWord.TabellaToDocMgr(AppEnv, AppEnv.EnvConnLocal.Conn, TabelleTeste, BilancioTesta.GetCurrentRow(), DocuMgrLocal, FormatoPredefinito, "", celle)
                tabellaHTML = DocuMgrLocal.GetHtmlText()
            End If
            Return tabellaHTML
        End Function

        ''' <summary>
        ''' Removes every occurrence of the text running from Prefisso up to, but not including, the
        ''' next "&gt;". For example, "ab&lt;x:1&gt;cd&lt;x:1&gt;" with prefix "&lt;x:" becomes
        ''' "ab&gt;cd&gt;". The loop repeats until the prefix or a following "&gt;" can no longer be
        ''' found.
        ''' </summary>
        Public Function RemoveTassonomie(Testo As String, Prefisso As String) As String
            Dim PosTass As Integer = -1
            Dim posTassFin As Integer = -1
            Dim strCodTass As String
            Do
                PosTass = Testo.IndexOf(Prefisso)
                If PosTass > 0 Then
                    posTassFin = Testo.IndexOf(">", PosTass)
                    If posTassFin > 0 Then
                        strCodTass = Testo.Substring(PosTass, posTassFin - PosTass)
                        ' Replace removes every copy of the same code at once, not only the one
                        ' just found.
                        Testo = Testo.Replace(strCodTass, "")
                    End If
                End If
            Loop While PosTass > 0 AndAlso posTassFin > 0

            Return Testo
        End Function


    End Class
End Namespace
