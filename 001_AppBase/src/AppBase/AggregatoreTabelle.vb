' Sums the cells of tables from several company balances into the matching tables of an aggregated
' balance, and records where the source tables disagree. A caller sets the aggregated balance row,
' the rules (each naming a company, a balance and a factor), an optional list of internal table
' codes and a digit reduction, then calls VerificaStrutturaTabelle or AggregaTabelle. Verification
' reads the aggregated headers from the local database and each company's headers from that
' company's Merger database. It caches the connections and headers in hashtables that aggregation
' then reuses. Aggregation loads the cells of each aggregated table and of its matching source
' tables, sums them in SommaTabelle and saves the result through VTabelleCelleNumeriche.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlTypes


Namespace AppBase
Public Class AggregatoreTabelle
  ''' <summary>
  ''' Aggregated balance headers (Tipo 4) read by LeggiTesteTabelleBilAggr. Both verification and
  ''' summing walk these rows.
  ''' </summary>
  Private prvTesteTabelleAggr As AppDBBaseClass.TabelleTeste
  ''' <summary>
  ''' Headers of the company balance read most recently; each one is also stored in TesteTabelle.
  ''' </summary>
  Private prvTesteTabelle As AppDBBaseClass.TabelleTeste
  Private prvIncompatibilita As New InfoIncompatibilitaTabelleCollection
  Private prvRiduzioneCifreImporti As Integer = 0
  Private prvBilancioAggregato As DataRow
  Private prvRegoleAggregazione() As DataRow
  Private prvElencoTabelleDaAggregare() As String
  Private prvAppEnv As AppObject.AppEnv
  Private prvCodAppl As Integer
  ''' <summary>
  ''' Setting an input property resets this to ParametriDaVerificare, and it becomes
  ''' CompatibilitaVerificata only after a check finds no mismatch.
  ''' </summary>
  Private Stato As StatiAggregatore
  ''' <summary>
  ''' Connections are keyed by company code, and headers by "company_balance" such as "12_305". Each
  ''' database is therefore opened once per instance, and each balance is read once per check.
  ''' </summary>
  Private ConnDBLoc As New Hashtable
  Private TesteBil As New Hashtable
  ''' <summary>
  ''' Maps the same "company_balance" key to the TabelleTeste that holds that balance's source
  ''' headers. Dropping mismatched tables and summing both look them up here.
  ''' </summary>
  Private TesteTabelle As New Hashtable


  Private Enum StatiAggregatore
      ParametriDaVerificare = 0
      CompatibilitaVerificata = 1
  End Enum


  Public Property BilancioAggregato() As DataRow
    Get
      BilancioAggregato = prvBilancioAggregato
    End Get
    Set(ByVal Value As DataRow)
      prvBilancioAggregato = Value
      Stato = StatiAggregatore.ParametriDaVerificare
    End Set
  End Property

  Public Property ElencoTabelleDaAggregare() As String()
    Get
      ElencoTabelleDaAggregare = prvElencoTabelleDaAggregare
    End Get
    Set(ByVal Value As String())
      prvElencoTabelleDaAggregare = Value
      Stato = StatiAggregatore.ParametriDaVerificare
    End Set
  End Property

  Public Property RegoleAggregazione() As DataRow()
    Get
      RegoleAggregazione = prvRegoleAggregazione
    End Get
    Set(ByVal Value As DataRow())
      prvRegoleAggregazione = Value
      Stato = StatiAggregatore.ParametriDaVerificare
    End Set
  End Property

  Public Property RiduzioneCifreImporti() As Integer
    Get
      RiduzioneCifreImporti = prvRiduzioneCifreImporti
    End Get
    Set(ByVal Value As Integer)
      ' Only a real change resets the state, so assigning the same reduction keeps a completed
      ' check valid.
      If Value <> prvRiduzioneCifreImporti Then
        prvRiduzioneCifreImporti = Value
        Stato = StatiAggregatore.ParametriDaVerificare
      End If
    End Set
  End Property

  Public ReadOnly Property Incompatibilita() As InfoIncompatibilitaTabelleCollection
    Get
      Incompatibilita = prvIncompatibilita
    End Get
  End Property


  Public Sub New(ByRef CurrAppEnv As AppObject.AppEnv)
    prvCodAppl = CurrAppEnv.CodiceApplicazione
    prvAppEnv = CurrAppEnv
  End Sub

  ''' <summary>
  ''' Compares four header fields of each aggregated table with the same-CodInterno table in every
  ''' company balance of the rules, and returns True only when all of them match. BilancioAggregato
  ''' and RegoleAggregazione must be set first. The header caches are cleared so that each call
  ''' reads again, but connections in ConnDBLoc stay open for the life of the instance.
  ''' </summary>
  Public Function VerificaStrutturaTabelle() As Boolean
    Dim Campi() As String = New String() {"NumRighe", "NumColonne", "RiduzioneCifre", "TraduzioneDefault"}
    Dim CampiTabTestaOrig() As String = New String(4) {}
    prvIncompatibilita.Clear()
    TesteBil.Clear()
    TesteTabelle.Clear()
    LeggiTesteTabelleBilAggr(prvBilancioAggregato("Codice"), prvElencoTabelleDaAggregare)
    For Each RegolaAgg As DataRow In prvRegoleAggregazione
      Dim CodAzienda As Integer = RegolaAgg("CodAzienda")
      Dim CodBilancio As Integer = RegolaAgg("CodBilancio")
      ' One connection is opened per company: company 7 opens "Merger007", and 1234 stays "1234".
      ' A missing database throws InvalidOperationException and ends the check.
      If Not ConnDBLoc.Contains(CodAzienda) Then
        Dim EnvConn As New AppObject.EnvConn(prvCodAppl)
        EnvConn.EnvConnOpen("Merger" & CodAzienda.ToString.PadLeft(3, "0"))
        If Not EnvConn.Conn Is Nothing Then
          ConnDBLoc.Add(CodAzienda, EnvConn.Conn)
        Else
          Throw New InvalidOperationException("Database 'Merger" & CodAzienda.ToString.PadLeft(3, "0") & "' inesistente! Impossibile continuare")
        End If
      End If
      ' The key is recorded before the headers are read, so two rules on the same company and
      ' balance are compared only once.
      If Not TesteBil.Contains(CodAzienda.ToString & "_" & CodBilancio.ToString) Then
        TesteBil.Add(CodAzienda.ToString & "_" & CodBilancio.ToString, Nothing)
        prvTesteTabelle = New AppDBBaseClass.TabelleTeste(ConnDBLoc(CodAzienda), "TesteTabelleOrigineTemp")
        ' Only header types 2 and 5 of that balance are loaded from the company database.
        prvTesteTabelle.WhereString = "CodEntitaColl=" & CodBilancio & " AND (Tipo=" & (2).ToString & " OR Tipo=" & (5).ToString & ")"
        prvTesteTabelle.GetTable()
        TesteTabelle.Add(CodAzienda.ToString & "_" & CodBilancio.ToString, prvTesteTabelle)
        For Each BilancioAggregato As DataRow In prvTesteTabelleAggr.GetDataTable.Rows
          ' Tables are paired by CodInterno. An aggregated table with no counterpart in this
          ' balance adds no incompatibility.
          Dim RigaBilancio() As DataRow = prvTesteTabelle.SelectRow("CodInterno='" & BilancioAggregato("CodInterno") & "' AND CodEntitaColl=" & CodBilancio.ToString)
          If RigaBilancio.Length > 0 Then
            ' A null Natura is set to STANDARD in memory on both sides. The aggregated value
            ' later decides whether a table is summed.
            If IsDBNull(RigaBilancio(0)("Natura")) Then RigaBilancio(0)("Natura") = AppDBBaseClass.TabelleTeste.NaturaTabella.STANDARD
            If IsDBNull(BilancioAggregato("Natura")) Then BilancioAggregato("Natura") = AppDBBaseClass.TabelleTeste.NaturaTabella.STANDARD
            ' Both arrays now refer to the same field names, so each field is compared with its
            ' namesake.
            CampiTabTestaOrig = Campi
            For I As Integer = 0 To Campi.GetUpperBound(0)
              ' Each differing field adds its own entry, so one source table can appear several
              ' times. The entry carries the source row and the company code that are needed later
              ' to find and drop that table.
              If Campi(I) <> "" AndAlso RigaBilancio(0)(Campi(I)) <> BilancioAggregato(CampiTabTestaOrig(I)) Then
                prvIncompatibilita.Add(New InfoIncompatibilitaTabelle(InfoIncompatibilitaTabelle.TipoIncompatibilita.Campo, Campi(I), RigaBilancio(0), CodAzienda))
              End If
            Next
          End If
        Next
      End If
    Next
    If prvIncompatibilita.Count = 0 Then
      VerificaStrutturaTabelle = True
      Stato = StatiAggregatore.CompatibilitaVerificata
    Else
      VerificaStrutturaTabelle = False
      Stato = StatiAggregatore.ParametriDaVerificare
    End If
  End Function

  ''' <summary>
  ''' When Verifica is True and the check fails, mismatched company tables are dropped before
  ''' summing. Only aggregated tables whose Natura is VALORI_AGGREGATI are summed and saved. The result
  ''' holds the anomalies of the last summed table, and it is Nothing when no table was summed.
  ''' </summary>
  Private Function AggregaTabelleEVerifica(ByVal Verifica As Boolean) As CelleAnomaleCollection
    Dim Anomalie As CelleAnomaleCollection
    Dim Messaggio As String
    Dim TabellaCelleNum As VTabelleCelleNumeriche
    Dim TabellaCelleOrig As VTabelleCelleDaAggregare
    Dim ArrTabOrig As New ArrayList
    ' Tables are dropped only when Verifica is True and the check fails. With Verifica False, an
    ' earlier VerificaStrutturaTabelle call must already have filled the caches, because the loop
    ' below reads them.
    If Verifica Then
      If Not VerificaStrutturaTabelle() Then
        For Each Incompatibilita As InfoIncompatibilitaTabelle In prvIncompatibilita
          ' Rows that are already deleted or detached are skipped, because their fields cannot be
          ' read. A table listed once per mismatched field would otherwise be reached again.
          If Incompatibilita.Tabella.RowState <> DataRowState.Deleted And Incompatibilita.Tabella.RowState <> DataRowState.Detached Then
            If TesteTabelle.Contains(Incompatibilita.CodiceAzienda.ToString & "_" & Incompatibilita.Tabella("CodEntitaColl")) Then
              Dim TabellaBilanciCan() As DataRow = CType(TesteTabelle(Incompatibilita.CodiceAzienda.ToString & "_" & Incompatibilita.Tabella("CodEntitaColl")), AppDBBaseClass.TabelleTeste).SelectRow("Codice=" & Incompatibilita.Tabella("Codice"))
              If TabellaBilanciCan.Length > 0 Then
                TabellaBilanciCan(0).Delete()
              End If
            End If
          End If
        Next
      End If
    End If
    ' Cells are loaded for every aggregated table, and the one TabellaCelleNum is reused by
    ' rewriting its filter for each table.
    TabellaCelleNum = New VTabelleCelleNumeriche(prvAppEnv.EnvConnLocal.Conn, "VTabelleCelleNumeriche")
    For Each TabAggr As DataRow In prvTesteTabelleAggr.GetDataTable.Rows
      ' Filtering on TCN.Codice keeps only the cells that already have a numeric content row.
      TabellaCelleNum.WhereString = "TCN.Codice=" & TabAggr("Codice")
      TabellaCelleNum.GetTable()
      ArrTabOrig.Clear()
      For Each regolaagg As DataRow In prvRegoleAggregazione
        ' The rule's company and balance form the same "company_balance" key used during
        ' verification. A balance whose headers lack this CodInterno is left out of the sum.
        Dim TabOrig() As DataRow = CType(TesteTabelle(regolaagg("CodAzienda") & "_" & regolaagg("CodBilancio")), AppDBBaseClass.TabelleTeste).SelectRow("CodInterno='" & TabAggr("CodInterno") & "' AND CodEntitaColl=" & regolaagg("CodBilancio"))
        If TabOrig.Length > 0 Then
          ' Each source table carries the factor and company code of its rule, and SommaTabelle
          ' reads them back as Fattore and Societa.
          TabellaCelleOrig = New VTabelleCelleDaAggregare(ConnDBLoc(regolaagg("CodAzienda")), "TabDaAggregare", CDec(regolaagg("Fattore")), CInt(regolaagg("CodAzienda")))
          TabellaCelleOrig.WhereString = "TCN.Codice=" & TabOrig(0)("Codice")
          TabellaCelleOrig.GetTable()
          ArrTabOrig.Add(TabellaCelleOrig)
        End If
      Next
      If TabAggr("Natura") = AppDBBaseClass.TabelleTeste.NaturaTabella.VALORI_AGGREGATI Then
        ' Copies the list into a typed array. With no matching source tables, the array is empty
        ' and every destination cell ends at zero.
        Dim TabTemp(ArrTabOrig.Count - 1) As VTabelleCelleDaAggregare
        ArrTabOrig.ToArray.CopyTo(TabTemp, 0)
        Anomalie = SommaTabelle(TabellaCelleNum, TabTemp)
        ' Type mismatches are reported in a message box that lists each cell by row and column,
        ' but the sums are still saved.
        If Anomalie.Count > 0 Then
          For Each Anomalia As CelleAnomale In Anomalie
            Messaggio = Messaggio & "Errore di tipo in tabella:" & TabAggr("CodInterno").ToString & " cella Riga:" & Anomalia.Cella("PosRiga") & ",Colonna:" & Anomalia.Cella("PosCol") & ControlChars.Cr & ControlChars.Lf
          Next
          MsgBox("Si sono verificati errori agregando le tabelle" & vbCrLf & Messaggio, MsgBoxStyle.Critical)
        End If
        TabellaCelleNum.Update()
      End If
    Next
    AggregaTabelleEVerifica = Anomalie
  End Function

  Public Function AggregaTabelle() As CelleAnomaleCollection
    AggregaTabelle = AggregaTabelleEVerifica(True)
  End Function

  ''' <summary>
  ''' Recomputes every destination cell from scratch: both values are reset to zero, then the cell
  ''' at the same row and column in each source table is added, with nulls counting as zero. A
  ''' missing source cell adds nothing. A cell with a different TipoContenuto is skipped and
  ''' reported as CellaNonConforme, together with its company code. Because the values are reset
  ''' first, repeating the call with the same inputs gives the same result.
  ''' </summary>
  Public Function SommaTabelle(ByRef TabellaDestinazione As VTabelleCelleNumeriche, ByRef TabelleOrigine() As VTabelleCelleDaAggregare) As CelleAnomaleCollection
    Dim TabOrig As VTabelleCelleDaAggregare
    Dim CelleAnomale As New CelleAnomaleCollection
    For Each CellaDest As DataRow In TabellaDestinazione.GetDataTable.Rows
      CellaDest("Valore1") = 0
      CellaDest("Valore2") = 0
      For Each TabOrig In TabelleOrigine
        'Esiste la CellaOrigine?
        Dim CellaOrig() As DataRow = TabOrig.SelectRow("PosRiga=" & CellaDest("PosRiga") & " AND PosCol=" & CellaDest("PosCol"))
        If CellaOrig.Length > 0 Then
          'TipoContenuto coerente?
          If CellaOrig(0)("TipoContenuto") = CellaDest("TipoContenuto") Then
            ' Number cells are summed into both values without any scaling.
            If CellaDest("TipoContenuto") = DETabellaCelle.TipiContenuto.Numero Then
              CellaDest("Valore1") += IIf(IsDBNull(CellaOrig(0)("Valore1")), 0, CellaOrig(0)("Valore1"))
              CellaDest("Valore2") += IIf(IsDBNull(CellaOrig(0)("Valore2")), 0, CellaOrig(0)("Valore2"))
            Else
              ' Other cells add the source Valore2 to Valore1, scaled by the rule factor and by
              ' ten to the minus digit reduction. For example, Valore2 1234567 with factor 0.5 and
              ' reduction 3 adds 1234567 × 0.5 × 0.001 = 617.2835.
              CellaDest("Valore1") += IIf(IsDBNull(CellaOrig(0)("Valore2")), 0, CellaOrig(0)("Valore2")) * TabOrig.Fattore * CDec(10 ^ -prvRiduzioneCifreImporti)
            End If
          Else
            CelleAnomale.Add(New AppBase.CelleAnomale(AppBase.CelleAnomale.TipoAnomalia.CellaNonConforme, "TipoContenuto", TabOrig.Societa, CellaOrig(0)))
          End If
        End If
      Next
    Next
    SommaTabelle = CelleAnomale
  End Function

  ''' <summary>
  ''' Loads the aggregated balance's Tipo 4 headers from the local database, limited to the listed
  ''' internal codes when a list is given. A Nothing or empty list loads all of them. The filter
  ''' takes the balance code from the Codice field of BilancioAggregato.
  ''' </summary>
  Private Sub LeggiTesteTabelleBilAggr(ByVal BilancioID As Integer, ByVal ElencoTabelle() As String)
    prvTesteTabelleAggr = New AppDBBaseClass.TabelleTeste(prvAppEnv.EnvConnLocal.Conn, "TestaTabelleAggregato")
    If Not ElencoTabelle Is Nothing AndAlso ElencoTabelle.Length > 0 Then
      Dim ElencoSicuro(ElencoTabelle.GetUpperBound(0)) As String
      For I As Integer = 0 To ElencoTabelle.GetUpperBound(0)
        ' Quotes are doubled so that each code stays a single SQL literal: {"A1", "B'2"} yields
        ' ('A1','B''2').
        ElencoSicuro(I) = Replace(ElencoTabelle(I), "'", "''")
      Next
      Dim EleLocale As String = "'" & String.Join("','", ElencoSicuro) & "'"
      EleLocale = "(" & EleLocale & ")"
      prvTesteTabelleAggr.WhereString = "CodEntitaColl=" & prvBilancioAggregato("Codice") & " AND Tipo=" & (4).ToString & " And CodInterno IN " & EleLocale
    Else
      prvTesteTabelleAggr.WhereString = "CodEntitaColl=" & prvBilancioAggregato("Codice") & " AND Tipo=" & (4).ToString
    End If
    prvTesteTabelleAggr.GetTable()
  End Sub
End Class

Public Class InfoIncompatibilitaTabelle
  Public Enum TipoIncompatibilita
      Struttura = 1
      Campo = 2
  End Enum

  Private prvTipo As TipoIncompatibilita
  Private prvNomeCampo As String
  Private prvCodiceAzienda As Integer
  Private prvTabella As DataRow

  Public ReadOnly Property Tipo() As TipoIncompatibilita
    Get
      Tipo = prvTipo
    End Get
  End Property

  Public ReadOnly Property NomeCampo() As String
    Get
      NomeCampo = prvNomeCampo
    End Get
  End Property

  Public ReadOnly Property Tabella() As DataRow
    Get
      Tabella = prvTabella
    End Get
  End Property

  Public ReadOnly Property CodiceAzienda() As Integer
    Get
      CodiceAzienda = prvCodiceAzienda
    End Get
  End Property

  Public Sub New(ByVal Tipo As TipoIncompatibilita, ByRef NomeCampo As String, ByRef Tabella As DataRow, ByVal prvCodiceAzienda As Integer)
    prvTipo = Tipo
    prvNomeCampo = NomeCampo
    prvTabella = Tabella
    Me.prvCodiceAzienda = prvCodiceAzienda
  End Sub
End Class

Public Class InfoIncompatibilitaTabelleCollection
  Inherits CollectionBase

  Public Sub Add(ByRef Incompatibilita As InfoIncompatibilitaTabelle)
    List.Add(Incompatibilita)
  End Sub
End Class

Public Class CelleAnomale
  Public Enum TipoAnomalia

      CellaInesistente = 1
      CellaNonConforme = 2
  End Enum

  Private prvTipo As TipoAnomalia
  Private prvNomeCampo As String
  Private prvCodSocieta As Integer
  Private prvCella As DataRow

  Public ReadOnly Property Tipo() As TipoAnomalia
    Get
      Tipo = prvTipo
    End Get
  End Property

  Public ReadOnly Property NomeCampo() As String
    Get
      NomeCampo = prvNomeCampo
    End Get
  End Property

  Public ReadOnly Property CodSocieta() As Integer
    Get
      CodSocieta = prvCodSocieta
    End Get
  End Property

  Public ReadOnly Property Cella() As DataRow
    Get
      Cella = prvCella
    End Get
  End Property

  Public Sub New(ByVal Tipo As TipoAnomalia, ByRef NomeCampo As String, ByRef CodSocieta As Integer, ByRef Cella As DataRow)
    prvTipo = Tipo
    prvNomeCampo = NomeCampo
    prvCodSocieta = CodSocieta
    prvCella = Cella
  End Sub
End Class

Public Class CelleAnomaleCollection
  Inherits CollectionBase

  Public Sub Add(ByRef Cella As CelleAnomale)
    List.Add(Cella)
  End Sub
End Class


''' <summary>
''' Reads the numeric contents of a table's cells by joining TabelleCelle with TabelleCelleContNum.
''' Only cells with TipoContenuto 2 or 3 can join a content row, and the key columns are taken from
''' the content side.
''' </summary>
Public Class VTabelleCelleNumeriche
  Inherits AppDb.AppDbTable

  Private wTabelleCelleContNum As AppDBBaseClass.TabelleCelleContNum

  Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
    MyBase.New(DataAdapterConn, Name)
    MyBase.FromString = "TabelleCelle TC LEFT OUTER JOIN TabelleCelleContNum TCN ON TC.Codice=TCN.Codice AND TC.PosRiga=TCN.PosRiga AND TC.PosCol=TCN.PosCol AND (TC.TipoContenuto=2 OR TC.TipoContenuto=3)"
    MyBase.FieldsNameList = "TCN.Codice AS Codice,TCN.PosRiga AS PosRiga,TCN.PosCol AS PosCol,TipoContenuto,Valore1,Valore2"
    MyBase.KeyFieldsList = "Codice,PosRiga,PosCol"

    wTabelleCelleContNum = New AppDBBaseClass.TabelleCelleContNum(DataAdapterConn, "TabelleCelleContenutoNumerico")
  End Sub

  ''' <summary>
  ''' Shadows the base property as read-only, so code using this type cannot replace the join.
  ''' </summary>
  Public Shadows ReadOnly Property FromString() As String
    Get
      Return MyBase.FromString
    End Get
  End Property

  Public Function GetDataTable() As DataTable
    GetDataTable = MyBase.GetIntDataTable()
  End Function

  ''' <summary>
  ''' Saves Codice, PosRiga, PosCol, Valore1 and Valore2 of the loaded rows through a separate
  ''' TabelleCelleContNum object, with inserts, updates and deletes allowed. TipoContenuto is read
  ''' but never written.
  ''' </summary>
  Public Overrides Function Update() As Object
    wTabelleCelleContNum.ParameterType = AppDb.AppDbTable.ParameterTypeAvaiable.INTERNAL
    wTabelleCelleContNum.FieldsNameList = "Codice,PosRiga,PosCol,Valore1,Valore2"
    wTabelleCelleContNum.Update(MyBase.GetIntDataTable, True, AppDb.AppDbTable.AvaiableOperationType.DB_INSERT Or AppDb.AppDbTable.AvaiableOperationType.DB_UPDATE Or AppDb.AppDbTable.AvaiableOperationType.DB_DELETE)
  End Function
End Class
End Namespace
