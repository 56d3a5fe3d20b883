' Reads rows of several financial tables through joined queries and writes edited rows back to the
' plain tables. Each ImpExp class uses its AppDbTable base to read: the base query adds lookup
' columns, such as codes and names from referenced tables, next to the numeric keys. Each class
' also holds a second AppDbTable bound to the plain table, whose field list names only that
' table's own columns. After the base has loaded rows, callers take the DataTable from
' GetDataTable, edit it, then call Update, which passes that same DataTable to the inner object.
' ImpExpAnagraficaXBRL instead builds a one-row table of company values keyed by taxonomy element,
' and the two exception classes carry Italian error messages.
Imports AppDBBaseClass

Namespace AppBase
    ''' <summary>
    ''' Handles balance header rows: the base reads them joined to period, structure and
    ''' translation, and the inner BilanciTeste object writes them.
    ''' </summary>
    Friend Class ImpExpBilanciTeste
        Inherits AppDb.AppDbTable
        ''' <summary>
        ''' Writer bound to the plain BilanciTeste table; it receives the base's joined DataTable in
        ''' Update.
        ''' </summary>
        Private _BilanciTeste As BilanciTeste
        Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
            MyBase.New(DataAdapterConn, Name)
            ' All three joins are INNER, so a header with no matching Periodi row (TipoPeriodo=0),
            ' StruttureTeste row or Traduzioni row is not read at all. The nested parentheses
            ' group each join before the next one is applied.
            MyBase.FromString = _
                        "(((BilanciTeste BT " + _
                        "INNER JOIN Periodi P ON BT.Periodo=P.Codice AND TipoPeriodo=0) " + _
                        "INNER JOIN StruttureTeste ST ON BT.CodStruttura=ST.Codice) " + _
                        "INNER JOIN Traduzioni TR ON BT.CodTradDef=TR.Codice)"
            ' Shared columns are aliased back to their plain names so they line up with the
            ' writer's field list. Esercizio, Mese, SiglaStruttura and Sigla appear only here and
            ' are not in the writer's list.
            MyBase.FieldsNameList = _
            "BT.Codice AS Codice,DescBilancio,BT.CodStruttura AS CodStruttura,BT.TipoCE AS TipoCE,BT.CodTradDef AS CodTradDef,Tipo,Periodo,CodPrimaDivisa,ArrotondaPD,DecimaliContoPD,DecimaliSottocontoPD,CodSecondaDivisa,ArrotondaSD,DecimaliContoSD,DecimaliSottocontoSD,DivisaPercRif,DecimaliPerc,Intercompany,SommaIntercompany,Predefinito,Origine,CodHolding,Ambito,PerConsolidare,RiclassificaBilSrc,Esercizio,Mese,ST.CodStruttura AS SiglaStruttura,TR.Sigla"
            ' The writer's list omits the joined lookup columns, so those values are carried in
            ' the DataTable but are not named for writing.
            _BilanciTeste = New BilanciTeste(DataAdapterConn, "BilanciTeste")
            _BilanciTeste.FieldsNameList = "Codice,DescBilancio,CodStruttura,TipoCE,CodTradDef,Tipo,Periodo,CodPrimaDivisa,ArrotondaPD,DecimaliContoPD,DecimaliSottocontoPD,CodSecondaDivisa,ArrotondaSD,DecimaliContoSD,DecimaliSottocontoSD,DivisaPercRif,Intercompany,DecimaliPerc,SommaIntercompany,Predefinito,Origine,CodHolding,Ambito,PerConsolidare,RiclassificaBilSrc"
            _BilanciTeste.ParameterType = AppDb.AppDbTable.ParameterTypeAvaiable.INTERNAL
        End Sub
        ''' <summary>
        ''' Returns the DataTable held by the base, the same object that Update hands to the writer,
        ''' so edits made by the caller are what gets written.
        ''' </summary>
        Public Function GetDataTable() As System.Data.DataTable
            Return MyBase.GetIntDataTable()
        End Function
        ''' <summary>
        ''' Passes the schema request straight to the base table.
        ''' </summary>
        Public Sub GetTableSchema()
            MyBase.GetTableSchema()
        End Sub
        ''' <summary>
        ''' Insert, update and delete flags are combined with Or, so added, modified and deleted
        ''' rows in the table can all be applied in one call.
        ''' </summary>
        Public Overrides Function Update()
            _BilanciTeste.Update(MyBase.GetIntDataTable, True, AppDb.AppDbTable.AvaiableOperationType.DB_INSERT Or AppDb.AppDbTable.AvaiableOperationType.DB_UPDATE Or AppDb.AppDbTable.AvaiableOperationType.DB_DELETE)
        End Function
    End Class
    ''' <summary>
    ''' Handles balance detail lines, read with the name of their style attached and written back
    ''' through BilanciRighe.
    ''' </summary>
    Friend Class ImpExpBilanciRighe
        Inherits AppDb.AppDbTable
        Private _BilanciRighe As BilanciRighe
        Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
            MyBase.New(DataAdapterConn, Name)
            ' LEFT OUTER JOIN keeps lines whose CodStile matches no Stili row; for those lines
            ' S.Nome is null.
            MyBase.FromString = _
                        "BilanciRighe BR LEFT OUTER JOIN Stili S ON BR.CodStile=S.Codice"
            ' BR-qualified columns are aliased to plain names to match the writer's list; S.Nome
            ' is read-only lookup data.
            MyBase.FieldsNameList = _
            "BR.BilancioID AS BilancioID,BR.Conto AS Conto,BR.Sottoconto AS Sottoconto,NaturaConto,TipoConto,Parametro,BR.Importo AS Importo,BR.ImportoSD AS ImportoSD," + _
            "Cambio,Decimali,BR.Percentuale,DecimaliSD,Escludi,Rettifiche,Somma,CodStile,ContoEsterno,ColonnaStampa,GruppoStampa,VediInConsolid,S.Nome"
            _BilanciRighe = New BilanciRighe(DataAdapterConn, "BilanciTeste")
            ' Same columns as the read list, minus the style name.
            _BilanciRighe.FieldsNameList = _
            "BilancioID,Conto,Sottoconto,NaturaConto,TipoConto,Parametro,Importo,ImportoSD," + _
            "Cambio,Decimali,Percentuale,DecimaliSD,Escludi,Rettifiche,Somma,CodStile,ContoEsterno,ColonnaStampa,GruppoStampa,VediInConsolid"
            _BilanciRighe.ParameterType = AppDb.AppDbTable.ParameterTypeAvaiable.INTERNAL
        End Sub
        Public Function GetDataTable() As System.Data.DataTable
            Return MyBase.GetIntDataTable()
        End Function
        Public Sub GetTableSchema()
            MyBase.GetTableSchema()
        End Sub
        ''' <summary>
        ''' Writes every kind of row change in the joined table through the BilanciRighe writer.
        ''' </summary>
        Public Overrides Function Update()
            _BilanciRighe.Update(MyBase.GetIntDataTable, True, AppDb.AppDbTable.AvaiableOperationType.DB_INSERT Or AppDb.AppDbTable.AvaiableOperationType.DB_UPDATE Or AppDb.AppDbTable.AvaiableOperationType.DB_DELETE)
        End Function
    End Class
    ''' <summary>
    ''' Handles per-account translated descriptions, read with the translation code (Sigla)
    ''' attached.
    ''' </summary>
    Friend Class ImpExpBilanciTraduzioni
        Inherits AppDb.AppDbTable
        Private _BilanciTraduzioni As BilanciTraduzioni
        Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
            MyBase.New(DataAdapterConn, Name)
            ' The outer join keeps descriptions whose CodTraduzione matches no Traduzioni row,
            ' leaving Sigla null.
            MyBase.FromString = _
                        "BilanciTraduzioni BTR LEFT OUTER JOIN Traduzioni TR ON BTR.CodTraduzione=TR.Codice"
            ' BTR.Descrizione needs the alias because an unqualified Descrizione would not name
            ' the BilanciTraduzioni column unambiguously.
            MyBase.FieldsNameList = _
            "BilancioID,Conto,SottoConto,CodTraduzione,BTR.Descrizione AS Descrizione,Sigla"
            _BilanciTraduzioni = New BilanciTraduzioni(DataAdapterConn, "BilanciTeste")
            _BilanciTraduzioni.FieldsNameList = _
            "BilancioID,Conto,SottoConto,CodTraduzione,Descrizione"
            _BilanciTraduzioni.ParameterType = AppDb.AppDbTable.ParameterTypeAvaiable.INTERNAL
        End Sub
        Public Function GetDataTable() As System.Data.DataTable
            Return MyBase.GetIntDataTable()
        End Function
        Public Sub GetTableSchema()
            MyBase.GetTableSchema()
        End Sub
        ''' <summary>
        ''' All row changes go through the BilanciTraduzioni writer, which leaves out Sigla.
        ''' </summary>
        Public Overrides Function Update()
            _BilanciTraduzioni.Update(MyBase.GetIntDataTable, True, AppDb.AppDbTable.AvaiableOperationType.DB_INSERT Or AppDb.AppDbTable.AvaiableOperationType.DB_UPDATE Or AppDb.AppDbTable.AvaiableOperationType.DB_DELETE)
        End Function
    End Class
    ''' <summary>
    ''' Handles adjustment entries, read with the codes of both companies they link.
    ''' </summary>
    Friend Class ImpExpRettificheRighe
        Inherits AppDb.AppDbTable
        Private _RettificheRighe As RettificheRighe
        Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
            MyBase.New(DataAdapterConn, Name)
            ' Aziende is joined twice under two aliases, once for CodAziendaDa and once for
            ' CodAziendaA, so each side gets its own CodAzienda; either side may be missing and
            ' then reads as null.
            MyBase.FromString = _
                        "(RettificheRighe RR LEFT OUTER JOIN Aziende ADA ON RR.CodAziendaDa=ADA.Codice) LEFT OUTER JOIN Aziende AA ON RR.CodAziendaA=AA.Codice"
            ' SiglaAziendaDa and SiglaAziendaA are read-only; the numeric CodAziendaDa and
            ' CodAziendaA are the columns that get stored.
            MyBase.FieldsNameList = _
            "RR.Codice AS Codice,BilancioID,Numero,Conto,Sottoconto,TipoConto,Dare,Avere,Escludi,CodAziendaDa,CodAziendaA,ADA.CodAzienda AS SiglaAziendaDa,AA.CodAzienda AS SiglaAziendaA"
            _RettificheRighe = New RettificheRighe(DataAdapterConn, "RettificheRighe")
            _RettificheRighe.FieldsNameList = _
            "Codice,BilancioID,Numero,Conto,Sottoconto,TipoConto,Dare,Avere,Escludi,CodAziendaDa,CodAziendaA"
            _RettificheRighe.ParameterType = AppDb.AppDbTable.ParameterTypeAvaiable.INTERNAL
        End Sub
        Public Function GetDataTable() As System.Data.DataTable
            Return MyBase.GetIntDataTable()
        End Function
        Public Sub GetTableSchema()
            MyBase.GetTableSchema()
        End Sub
        ''' <summary>
        ''' Writes inserted, changed and deleted adjustment rows through the RettificheRighe writer.
        ''' </summary>
        Public Overrides Function Update()
            _RettificheRighe.Update(MyBase.GetIntDataTable, True, AppDb.AppDbTable.AvaiableOperationType.DB_INSERT Or AppDb.AppDbTable.AvaiableOperationType.DB_UPDATE Or AppDb.AppDbTable.AvaiableOperationType.DB_DELETE)
        End Function
    End Class
    ''' <summary>
    ''' Unlike the other classes, it has no Update and writes nothing. The base reads taxonomy
    ''' mapping rows, a second table reads one company, and CreateTableAnagraficaXBRL combines them.
    ''' </summary>
    Friend Class ImpExpAnagraficaXBRL
        Inherits AppDb.AppDbTable
        ''' <summary>
        ''' Reader for the company whose values fill the result columns. Its field list limits which
        ''' names AnagraficaAssociata can refer to.
        ''' </summary>
        Private _Aziende As AppDBBaseClass.Aziende
        ''' <summary>
        ''' Company key supplied at construction; used to filter _Aziende on each build.
        ''' </summary>
        Private _CodiceAzienda As Integer
        ''' <summary>
        ''' Result table kept across calls and returned by reference, so a caller holding an earlier
        ''' result sees it cleared by the next build.
        ''' </summary>
        Private _AnagraficaXBRL As New System.Data.DataTable("IE_AnagraficaXBRL")
        Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal CodiceAzienda As Integer)
            MyBase.New(DataAdapterConn, Name)
            MyBase.FromString = "XBRLTassonomieRighe"
            MyBase.FieldsNameList = "TassonomiaID,AnagraficaAssociata"
            ' Fixed filter that selects which taxonomy rows define the result columns.
            MyBase.WhereString = "Codice = 3 And TipoDati = 2"

            _Aziende = New AppDBBaseClass.Aziende(DataAdapterConn, "Aziende")
            _Aziende.FieldsNameList = "Codice,CodAzienda,CodiceEsterno,RagioneSociale,PartitaIva,Indirizzo,Citta,Cap,Provincia,Stato,CapitaleSociale,Quote,ValoreNominale"
            _Aziende.ParameterType = AppDb.AppDbTable.ParameterTypeAvaiable.INTERNAL
            ' Only stored here; the company is read later, when the table is built.
            _CodiceAzienda = CodiceAzienda
        End Sub
        ''' <summary>
        ''' Builds a one-row table with one String column per taxonomy row, each defaulting to the
        ''' mapped company field. With taxonomy rows (A, "RagioneSociale") and (B, empty) the result
        ''' has columns A and B, A holding the company name and B holding "". The table is reset
        ''' first, so a second call on the same instance builds it again; a repeated TassonomiaID
        ''' fails with a duplicate column name.
        ''' </summary>
        Public Function CreateTableAnagraficaXBRL(ByVal ClearTable As Boolean) As System.Data.DataTable
            ' Loads the mapping rows into the base table; ClearTable is passed on unchanged.
            MyBase.GetTable(ClearTable)
            _AnagraficaXBRL.Reset()
            ' The key is an Integer, so the filter is plain digits; for example, 12 gives "Codice
            ' = 12".
            _Aziende.WhereString = "Codice = " & _CodiceAzienda
            _Aziende.GetTable()
            ' Each mapping row adds one column, so the column order follows the row order returned
            ' by the base query.
            For Each ARow As System.Data.DataRow In MyBase.GetIntDataTable.Rows
                _AnagraficaXBRL.Columns.Add(ARow("TassonomiaID"), System.Type.GetType("System.String"))
                ' Appending "" turns a DBNull mapping into an empty string, so null and empty
                ' mappings both take the Else branch.
                If ARow("AnagraficaAssociata") & "" <> "" Then
                    ' The mapped name must be a column loaded by _Aziende; any other name makes
                    ' the row lookup fail.
                    _AnagraficaXBRL.Columns.Item(ARow("TassonomiaID")).DefaultValue = _Aziende.GetCurrentRow().Item(ARow("AnagraficaAssociata"))
                Else
                    _AnagraficaXBRL.Columns.Item(ARow("TassonomiaID")).DefaultValue = ""
                End If
            Next
            ' NewRow fills every column from its DefaultValue, so this single row carries all the
            ' company values.
            _AnagraficaXBRL.Rows.Add(_AnagraficaXBRL.NewRow())
            ' Marks the row Unchanged, so it is not reported as an added row.
            _AnagraficaXBRL.AcceptChanges()
            Return _AnagraficaXBRL
        End Function
    End Class
    ''' <summary>
    ''' Handles intercompany amounts, read with codes for the source and destination companies.
    ''' </summary>
    Friend Class ImpExpIntercompany
        Inherits AppDb.AppDbTable
        Private _Intercompany As AppDBBaseClass.Intercompany
        Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
            MyBase.New(DataAdapterConn, Name)
            ' Source and destination are joined to Aziende under separate aliases; the outer joins
            ' keep rows where either company is missing.
            MyBase.FromString = _
                        "(Intercompany IC LEFT OUTER JOIN Aziende ADA ON IC.AziendaSrcId=ADA.Codice) LEFT OUTER JOIN Aziende AA ON IC.AziendaDestId=AA.Codice"
            ' Only the two Sigla columns come from Aziende; every other column belongs to
            ' Intercompany and is also in the writer's list.
            MyBase.FieldsNameList = _
            "BilancioID,Conto,Sottoconto,TipoConto,AziendaSrcID,AziendaDestID,TipoIntercompany,Origine,DiArea,Escludi,Importo,ImportoSD,ImportoRettificheD,ImportoRettificheA,DivisaID,ImportoInValuta,PercCompetenza,DescrRettificaImporto,RettificaImporto,ADA.CodAzienda AS SiglaAziendaSrc,AA.CodAzienda AS SiglaAziendaDest"
            _Intercompany = New AppDBBaseClass.Intercompany(DataAdapterConn, "Intercompany")
            _Intercompany.FieldsNameList = _
            "BilancioID,Conto,Sottoconto,TipoConto,AziendaSrcID,AziendaDestID,TipoIntercompany,Origine,DiArea,Escludi,Importo,ImportoSD,ImportoRettificheD,ImportoRettificheA,DivisaID,ImportoInValuta,PercCompetenza,DescrRettificaImporto,RettificaImporto"
            _Intercompany.ParameterType = AppDb.AppDbTable.ParameterTypeAvaiable.INTERNAL
        End Sub
        Public Function GetDataTable() As System.Data.DataTable
            Return MyBase.GetIntDataTable()
        End Function
        Public Sub GetTableSchema()
            MyBase.GetTableSchema()
        End Sub
        ''' <summary>
        ''' Applies every row change to Intercompany through the writer, which leaves out the two
        ''' Sigla columns.
        ''' </summary>
        Public Overrides Function Update()
            _Intercompany.Update(MyBase.GetIntDataTable(), True, AppDb.AppDbTable.AvaiableOperationType.DB_INSERT Or AppDb.AppDbTable.AvaiableOperationType.DB_UPDATE Or AppDb.AppDbTable.AvaiableOperationType.DB_DELETE)
        End Function
    End Class
    ''' <summary>
    ''' Handles account transcoding rules, read with the code of the linked company.
    ''' </summary>
    Friend Class ImpExpTrascodifica
        Inherits AppDb.AppDbTable
        Private _Trascodifica As AppDBBaseClass.Trascodifica
        Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
            MyBase.New(DataAdapterConn, Name)
            ' Outer join on CodSocietaPoste, so rules with no matching company still load, with a
            ' null SiglaSocietaPoste.
            MyBase.FromString = _
                        "Trascodifica T LEFT OUTER JOIN Aziende A ON T.CodSocietaPoste = A.Codice"
            MyBase.FieldsNameList = _
            "CodiceBilancio,ContoDatiBil,Conto,SottoConto,CapoConto,Segno,Regola,AppRegolaSuSottoConto,CodSocietaPoste,A.CodAzienda AS SiglaSocietaPoste"
            _Trascodifica = New AppDBBaseClass.Trascodifica(DataAdapterConn, "Trascodifica")
            _Trascodifica.FieldsNameList = _
            "CodiceBilancio,ContoDatiBil,Conto,SottoConto,CapoConto,Segno,Regola,AppRegolaSuSottoConto,CodSocietaPoste"
            _Trascodifica.ParameterType = AppDb.AppDbTable.ParameterTypeAvaiable.INTERNAL
        End Sub
        Public Function GetDataTable() As System.Data.DataTable
            Return MyBase.GetIntDataTable()
        End Function
        Public Sub GetTableSchema()
            MyBase.GetTableSchema()
        End Sub
        ''' <summary>
        ''' Writes all row changes through the Trascodifica writer; SiglaSocietaPoste is read-only.
        ''' </summary>
        Public Overrides Function Update()
            _Trascodifica.Update(MyBase.GetIntDataTable, True, AppDb.AppDbTable.AvaiableOperationType.DB_INSERT Or AppDb.AppDbTable.AvaiableOperationType.DB_UPDATE Or AppDb.AppDbTable.AvaiableOperationType.DB_DELETE)
        End Function
    End Class
    ''' <summary>
    ''' Handles table headers, read with the code of their default translation.
    ''' </summary>
    Friend Class ImpExpTabelleTeste
        Inherits AppDb.AppDbTable
        Private _TabelleTeste As TabelleTeste
        Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
            MyBase.New(DataAdapterConn, Name)
            ' The outer join keeps headers whose TraduzioneDefault matches no Traduzioni row;
            ' Sigla is then null.
            MyBase.FromString = "TabelleTesta TT LEFT OUTER JOIN Traduzioni TR ON TT.TraduzioneDefault=TR.Codice"
            MyBase.FieldsNameList = _
            "TT.Codice AS Codice,CodInterno,CodEntitaColl,TT.Descrizione AS Descrizione,Tipo,Natura,NumRighe,NumColonne,Larghezza,Stile,RiduzioneCifre,TraduzioneDefault,CodEsterno,TracciatoID,Sequenza,TipoVisibilita,TipoBilRif,AltezzaRighe,RuotaInStampa,EtichettaMax,Sigla"
            _TabelleTeste = New TabelleTeste(DataAdapterConn, "TabelleTeste")
            ' Same columns as the read list without Sigla, and with the aliased Codice and
            ' Descrizione under their plain names.
            _TabelleTeste.FieldsNameList = "Codice,CodInterno,CodEntitaColl,Descrizione,Tipo,Natura,NumRighe,NumColonne,Larghezza,Stile,RiduzioneCifre,TraduzioneDefault,CodEsterno,TracciatoID,Sequenza,TipoVisibilita,TipoBilRif,AltezzaRighe,RuotaInStampa,EtichettaMax"
            _TabelleTeste.ParameterType = AppDb.AppDbTable.ParameterTypeAvaiable.INTERNAL
        End Sub
        Public Function GetDataTable() As System.Data.DataTable
            Return MyBase.GetIntDataTable()
        End Function
        Public Sub GetTableSchema()
            MyBase.GetTableSchema()
        End Sub
        ''' <summary>
        ''' Writes every header change through the TabelleTeste writer.
        ''' </summary>
        Public Overrides Function Update()
            _TabelleTeste.Update(MyBase.GetIntDataTable, True, AppDb.AppDbTable.AvaiableOperationType.DB_INSERT Or AppDb.AppDbTable.AvaiableOperationType.DB_UPDATE Or AppDb.AppDbTable.AvaiableOperationType.DB_DELETE)
        End Function
    End Class
    ''' <summary>
    ''' Handles table row and column definitions, read with their style name.
    ''' </summary>
    Friend Class ImpExpTabelleRigheCol
        Inherits AppDb.AppDbTable
        Private _TabelleRigheCol As AppDBBaseClass.TabelleRigheCol
        Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
            MyBase.New(DataAdapterConn, Name)
            MyBase.FromString = "TabelleRigheCol TRC LEFT OUTER JOIN Stili S ON TRC.CodStile=S.Codice"
            MyBase.FieldsNameList = _
            "TRC.Codice AS Codice,Tipo,Posizione,CodStile,Dimensione,NumeroDecimali,Sezione,TipoVisibilita,TipoContenuto,IndiceOrdinamento,AppCambioRidDec,Bordo,Allineamento,Nome"
            ' The writer is built with TabelleRigheCol.Tipo.Tutto as it stands, and its field list
            ' matches the read list minus Nome.
            _TabelleRigheCol = New AppDBBaseClass.TabelleRigheCol(DataAdapterConn, "TabelleRigheCol", AppDBBaseClass.TabelleRigheCol.Tipo.Tutto)
            _TabelleRigheCol.FieldsNameList = _
            "Codice,Tipo,Posizione,CodStile,Dimensione,NumeroDecimali,Sezione,TipoVisibilita,TipoContenuto,IndiceOrdinamento,AppCambioRidDec,Bordo,Allineamento"
            _TabelleRigheCol.ParameterType = AppDb.AppDbTable.ParameterTypeAvaiable.INTERNAL
        End Sub
        Public Function GetDataTable() As System.Data.DataTable
            Return MyBase.GetIntDataTable()
        End Function
        Public Sub GetTableSchema()
            MyBase.GetTableSchema()
        End Sub
        ''' <summary>
        ''' Writes every row and column change through the writer; Nome is read-only.
        ''' </summary>
        Public Overrides Function Update()
            _TabelleRigheCol.Update(MyBase.GetIntDataTable, True, AppDb.AppDbTable.AvaiableOperationType.DB_INSERT Or AppDb.AppDbTable.AvaiableOperationType.DB_UPDATE Or AppDb.AppDbTable.AvaiableOperationType.DB_DELETE)
        End Function
    End Class
    ''' <summary>
    ''' Handles cell formatting, read with the style name of each cell.
    ''' </summary>
    Friend Class ImpExpTabelleCelle
        Inherits AppDb.AppDbTable
        Private _TabelleCelle As AppDBBaseClass.TabelleCelle
        Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
            MyBase.New(DataAdapterConn, Name)
            ' Cells with no matching Stili row are kept and read with a null Nome.
            MyBase.FromString = "TabelleCelle TC LEFT OUTER JOIN Stili S ON TC.CodStile=S.Codice"
            MyBase.FieldsNameList = _
            "TC.Codice AS Codice,PosRiga,PosCol,TipoContenuto,CodStile,NumeroDecimali,AppCambioRidDec,Bordo,Allineamento,Nome"
            _TabelleCelle = New AppDBBaseClass.TabelleCelle(DataAdapterConn, "TabelleCelle")
            _TabelleCelle.FieldsNameList = _
            "Codice,PosRiga,PosCol,TipoContenuto,CodStile,NumeroDecimali,AppCambioRidDec,Bordo,Allineamento"
            _TabelleCelle.ParameterType = AppDb.AppDbTable.ParameterTypeAvaiable.INTERNAL
        End Sub
        Public Function GetDataTable() As System.Data.DataTable
            Return MyBase.GetIntDataTable()
        End Function
        Public Sub GetTableSchema()
            MyBase.GetTableSchema()
        End Sub
        ''' <summary>
        ''' Writes every cell change through the TabelleCelle writer.
        ''' </summary>
        Public Overrides Function Update()
            _TabelleCelle.Update(MyBase.GetIntDataTable, True, AppDb.AppDbTable.AvaiableOperationType.DB_INSERT Or AppDb.AppDbTable.AvaiableOperationType.DB_UPDATE Or AppDb.AppDbTable.AvaiableOperationType.DB_DELETE)
        End Function
    End Class
    ''' <summary>
    ''' Handles text content of cells, read with the translation code (Sigla) of each text.
    ''' </summary>
    Friend Class ImpExpTabelleCelleContTesto
        Inherits AppDb.AppDbTable
        Private _TabelleCelleContTesto As TabelleCelleContTesto
        Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
            MyBase.New(DataAdapterConn, Name)
            ' The outer join keeps texts whose CodTraduzione matches no Traduzioni row.
            MyBase.FromString = "TabelleCelleContTesto TCC LEFT OUTER JOIN Traduzioni T ON TCC.CodTraduzione=T.Codice"
            MyBase.FieldsNameList = _
            "TCC.Codice AS Codice,PosRiga,PosCol,CodTraduzione,Contenuto,Sigla"
            _TabelleCelleContTesto = New TabelleCelleContTesto(DataAdapterConn, "TabelleCelleContTesto")
            _TabelleCelleContTesto.FieldsNameList = _
            "Codice,PosRiga,PosCol,CodTraduzione,Contenuto"
            _TabelleCelleContTesto.ParameterType = AppDb.AppDbTable.ParameterTypeAvaiable.INTERNAL
        End Sub
        Public Function GetDataTable() As System.Data.DataTable
            Return MyBase.GetIntDataTable()
        End Function
        Public Sub GetTableSchema()
            MyBase.GetTableSchema()
        End Sub
        ''' <summary>
        ''' Writes every text change through the writer; Sigla is read-only.
        ''' </summary>
        Public Overrides Function Update()
            _TabelleCelleContTesto.Update(MyBase.GetIntDataTable, True, AppDb.AppDbTable.AvaiableOperationType.DB_INSERT Or AppDb.AppDbTable.AvaiableOperationType.DB_UPDATE Or AppDb.AppDbTable.AvaiableOperationType.DB_DELETE)
        End Function
    End Class
    ''' <summary>
    ''' Raised with the name and value of an input item that has no counterpart in the target
    ''' database.
    ''' </summary>
    Public Class InvalidInputDataException
        Inherits System.ApplicationException
        Public Sub New(ByVal InvalidInputDataName As String, ByVal InvalidInputDataValue As String)
            ' For example, name "Conto" and value "X" give "Impossibile rimappare Conto ( X) nel
            ' database di destinazione", with the space only before the value.
            MyBase.New("Impossibile rimappare " + InvalidInputDataName + " ( " + InvalidInputDataValue + ") nel database di destinazione")
        End Sub
    End Class
    ''' <summary>
    ''' Raised with the name of an input file that cannot be accepted.
    ''' </summary>
    Public Class InvalidInputFileException
        Inherits System.ApplicationException
        Public Sub New(ByVal InvalidInputFileName As String)
            ' The file name is placed between "Il file " and " non e' valido" as it is given.
            MyBase.New("Il file " + InvalidInputFileName + " non e' valido")
        End Sub
    End Class
End Namespace
