' Rebuilds the rows of one balance (BilanciRighe), together with its translations
' (BilanciTraduzioni) and formulas (BilanciFormule), from a template. It stages everything in
' three Temp tables and tags each staged row with a StatoAggiornamento value. The SetTemplate
' methods empty and refill the Temp tables from a source connection. PrepareUpdate then compares
' the staged rows with the stored rows of the same BilancioID and tags them as new, deleted,
' changed or deleted-but-valued. ExecuteUpdate then replaces the stored rows with the staged ones,
' leaving out those tagged as dropped.
Namespace AppBase
Public Class AggiornaBilancio

#Region " Declarations "

    ''' <summary>
    ''' Tag kept in the StatoAggiornamento column of the three Temp tables; its integer value, not
    ''' the name, is concatenated into every query that sets or tests it.
    ''' </summary>
    Public Enum StatoAggiornamento
        ''' <summary>
        ''' Every staged row starts at 0, because the SetTemplate methods write 0 as
        ''' StatoAggiornamento; the formula and translation update passes look only at rows still at
        ''' 0.
        ''' </summary>
        Invariato = 0
        Nuovo = 1
        Cancellato = 2
        Modificato = 3
        ''' <summary>
        ''' A deleted account whose copied Importo is non-zero; ExecuteUpdate does not exclude this
        ''' tag, unlike Cancellato, so such rows are written back to BilanciRighe.
        ''' </summary>
        CancellatoValorizzato = 4
        ''' <summary>
        ''' Set on a staged formula or translation with no stored counterpart, on an account not
        ''' tagged Nuovo; its account row is then set to Modificato.
        ''' </summary>
        NuovoInfo = 5
        ''' <summary>
        ''' Set on a stored formula or translation with no staged counterpart; ExecuteUpdate leaves
        ''' these rows out, as it does Cancellato.
        ''' </summary>
        CancellatoInfo = 6
    End Enum

    ' Variabile contenente il Codice Bilancio 
    Private prvCodiceBilancio As Integer

    ''' <summary>
    ''' Must be assigned before PrepareUpdate or ExecuteUpdate, since those run on
    ''' AppEnv.EnvConnLocal.Conn and the constructor does not set it. The Temp tables filled through
    ''' the SetTemplate connections are read back through this connection, so both need to reach the
    ''' same tables.
    ''' </summary>
    Public AppEnv As AppObject.AppEnv

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Only stores the balance ID. Every later query filters the stored tables by it, and the
    ''' template copies stamp it into BilancioID.
    ''' </summary>
    Sub New(ByVal BilancioID As Integer)
        prvCodiceBilancio = BilancioID
    End Sub

#End Region

#Region " Public Property "

    ReadOnly Property CodiceBilancio() As Integer
        Get
            Return prvCodiceBilancio
        End Get
    End Property

#End Region

#Region " Private Method "

    ''' <summary>
    ''' Tags as Nuovo each staged account whose Conto and Sottoconto pair has no row in BilanciRighe
    ''' for this balance. It left-joins against that balance's rows and keeps only the unmatched
    ''' ones. Rows that SetDelete copied in come from BilanciRighe, so they find a match and keep
    ''' their Cancellato tag.
    ''' </summary>
    Private Sub SetInsert()

        Dim SQLStr As String
        SQLStr = "UPDATE BilanciRigheTemp SET StatoAggiornamento = " & StatoAggiornamento.Nuovo
        ' The derived table is restricted to this BilancioID, so a row of another balance with the
        ' same account cannot make a template row look existing.
        SQLStr = SQLStr & " FROM BilanciRigheTemp " _
            & "LEFT OUTER JOIN (SELECT BilancioID, Conto, Sottoconto FROM BilanciRighe " _
            & "WHERE BilancioID = " & prvCodiceBilancio.ToString() & ") AS BR " _
            & "ON BilanciRigheTemp.Conto = BR.Conto AND BilanciRigheTemp.Sottoconto = BR.Sottoconto " _
            & "WHERE (BR.BilancioID Is NULL)"

        Dim NewCmd As New AppDb.AppDbCommand(AppEnv.EnvConnLocal.Conn.ProviderType)
        NewCmd.Connection = AppEnv.EnvConnLocal.Conn
        NewCmd.CommandText = SQLStr
        NewCmd.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Copies into BilanciRigheTemp, tagged Cancellato, each stored row of this balance whose
    ''' account is not in the template, with all its values including Importo. SetCancVal later
    ''' reads that copied Importo, and the formula and translation steps find these accounts by
    ''' their tag.
    ''' </summary>
    Private Sub SetDelete()

        Dim SQLStr As String
        SQLStr = "INSERT INTO BilanciRigheTemp (BilancioID, Conto, Sottoconto, NaturaConto, TipoConto, Parametro, Importo, " _
            & "ImportoSD, Cambio, Decimali, DecimaliSD, " _
            & "Percentuale, Escludi, Rettifiche, Somma, CodStile, ContoEsterno, ColonnaStampa, GruppoStampa, VediInConsolid, StatoAggiornamento) " _
            & "SELECT BilancioID, Conto, Sottoconto, NaturaConto, TipoConto, Parametro, Importo, " _
            & "ImportoSD, Cambio, Decimali, DecimaliSD, " _
            & "Percentuale, Escludi, Rettifiche, Somma, CodStile, ContoEsterno, ColonnaStampa, GruppoStampa, VediInConsolid," _
            & AggiornaBilancio.StatoAggiornamento.Cancellato & " AS StatoAggiornamento FROM BilanciRighe "
        ' The account key is Conto + SottoConto compared as one concatenated value; the formula
        ' and translation steps use the same key.
        SQLStr = SQLStr & "WHERE BilancioID = " & prvCodiceBilancio.ToString() & " AND (Conto + SottoConto) NOT IN (SELECT Conto + SottoConto FROM BilanciRigheTemp)"

        Dim NewCmd As New AppDb.AppDbCommand(AppEnv.EnvConnLocal.Conn.ProviderType)
        NewCmd.Connection = AppEnv.EnvConnLocal.Conn
        NewCmd.CommandText = SQLStr
        NewCmd.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Walks ChkBilanciRigheTemp, whose rows carry the staged columns next to Chk-prefixed ones,
    ''' and compares them through ChkFields. A difference in a layout field sets Modificato. A
    ''' difference in the amount fields only copies the Chk amounts over the staged ones (zero for
    ''' template rows) and leaves the tag as it was. All changes are saved by the single Update
    ''' after the loop.
    ''' </summary>
    Private Sub SetUpdate()

        Dim ChkTbl As New ChkBilanciRigheTemp(AppEnv.EnvConnLocal.Conn, "ChkBilanciRigheTemp", prvCodiceBilancio)
        ChkTbl.GetTable()
        ChkTbl.MoveToFirst()
        ' Cursor pattern of the Chk tables: MoveToFirst, read through GetCurrentRow or Item, then
        ' GetNextRow until NoMoreRows; without GetNextRow the loop never ends.
        Do While Not ChkTbl.NoMoreRows

            Dim Row As DataRow = ChkTbl.GetCurrentRow()

            ' Verifico se sono cambiate informazioni
            ' che non riguardano i valori
            If ChkFields("NaturaConto,TipoConto,Parametro,Decimali,DecimaliSD,Escludi,Rettifiche,Somma," _
                        & "CodStile,ContoEsterno,ColonnaStampa,GruppoStampa,VediInConsolid", Row) Then
                ChkTbl.Item("StatoAggiornamento") = AggiornaBilancio.StatoAggiornamento.Modificato
            End If

            ' Verifico se sono cambiati valori 
            If ChkFields("Importo,Cambio,ImportoSD", Row) Then
                ' Example: staged Importo 0 and ChkImporto 1500 make ChkFields true, so Importo,
                ' Cambio and ImportoSD all take their Chk values together, even if only one of the
                ' three differed.
                ChkTbl.Item("Importo") = ChkTbl.Item("ChkImporto")
                ChkTbl.Item("Cambio") = ChkTbl.Item("ChkCambio")
                ChkTbl.Item("ImportoSD") = ChkTbl.Item("ChkImportoSD")
            End If

            ChkTbl.GetNextRow()

        Loop

        ChkTbl.Update()

    End Sub

    ''' <summary>
    ''' Promotes Cancellato rows with a non-zero Importo to CancellatoValorizzato. It must follow
    ''' SetDelete, which creates the Cancellato rows. A row with Importo 150 becomes 4 and is kept
    ''' by ExecuteUpdate, while one with Importo 0 stays 2 and is dropped. A NULL Importo fails the
    ''' &lt;&gt; 0 test and stays Cancellato.
    ''' </summary>
    Private Sub SetCancVal()

        Dim SQLStr As String
        SQLStr = "UPDATE BilanciRigheTemp SET StatoAggiornamento = " & AggiornaBilancio.StatoAggiornamento.CancellatoValorizzato
        SQLStr = SQLStr & " WHERE Importo <> 0 AND StatoAggiornamento = " & AggiornaBilancio.StatoAggiornamento.Cancellato

        Dim NewCmd As New AppDb.AppDbCommand(AppEnv.EnvConnLocal.Conn.ProviderType)
        NewCmd.Connection = AppEnv.EnvConnLocal.Conn
        NewCmd.CommandText = SQLStr
        NewCmd.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Empties BilanciTraduzioniTemp on the destination connection and refills it from the source
    ''' given by FromString and Filtro, stamping this balance's ID and the Invariato tag on every
    ''' row. NomeTabella qualifies Conto and SottoConto, so it must match a table name or alias used
    ''' in FromString.
    ''' </summary>
    Public Sub SetTemplateTraduzioni( _
                    ByRef SorgenteConn As AppDb.AppDbConnection, ByRef DestinazioneConn As AppDb.AppDbConnection, _
                    ByVal FromString As String, ByVal Filtro As String, ByVal NomeTabella As String)

        ' pulizia tabella templates
        Dim NewCmd As New AppDb.AppDbCommand(DestinazioneConn.ProviderType)
        NewCmd.Connection = DestinazioneConn
        ' Clears the whole table, not only this balance's rows, so the staged translations belong
        ' to a single balance.
        NewCmd.CommandText = "DELETE FROM BilanciTraduzioniTemp"
        NewCmd.ExecuteNonQuery()

        Dim SorgenteLGTbl As AppDb.AppDbLGTable ' Tabella di appoggio per costruire l'SQL
        Dim DestinazLGTbl As AppDb.AppDbLGTable ' Tabella di appoggio per ottenere i Types dei campi

        ' Creazione Tabella Sorgente
        SorgenteLGTbl = New AppDb.AppDbLGTable(SorgenteConn, "Sorgente")
        With SorgenteLGTbl
            .FromString = FromString ' ha il nome della tabella Sorgente
            .FieldsNameList = prvCodiceBilancio.ToString() & " As BilancioID, " _
                & NomeTabella & ".Conto, " & NomeTabella & ".SottoConto, CodTraduzione, Descrizione, " & AggiornaBilancio.StatoAggiornamento.Invariato & " AS StatoAggiornamento"
            .WhereString = Filtro
        End With

        ' Creazione Tabella Destinazione
        DestinazLGTbl = New AppDb.AppDbLGTable(DestinazioneConn, "Destinazione")
        DestinazLGTbl.FromString = "BilanciTraduzioniTemp" ' ha il nome della tabella Destinazione
        ' The destination definition only names the target table; AppendFrom fills it from the
        ' source definition's query. Both helpers are disposed once the copy is done.
        DestinazLGTbl.AppendFrom(SorgenteLGTbl)

        SorgenteLGTbl.Dispose()
        SorgenteLGTbl = Nothing

        DestinazLGTbl.Dispose()
        DestinazLGTbl = Nothing

    End Sub

    ''' <summary>
    ''' Tags as Nuovo each staged translation whose account is tagged Nuovo in BilanciRigheTemp, so
    ''' it needs SetInsert to have run first. It also runs before SetUpdateTraduzioni, so these rows
    ''' are no longer Invariato and both of its passes skip them.
    ''' </summary>
    Private Sub SetInsertTraduzioni()

        Dim SQLStr As String
        SQLStr = "UPDATE BilanciTraduzioniTemp SET StatoAggiornamento = " & StatoAggiornamento.Nuovo
        SQLStr = SQLStr & " WHERE (Conto + SottoConto) IN (SELECT Conto + SottoConto FROM BilanciRigheTemp WHERE StatoAggiornamento = " & StatoAggiornamento.Nuovo & ")"

        Dim NewCmd As New AppDb.AppDbCommand(AppEnv.EnvConnLocal.Conn.ProviderType)
        NewCmd.Connection = AppEnv.EnvConnLocal.Conn
        NewCmd.CommandText = SQLStr
        NewCmd.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Runs three statements on one command, in a fixed order. First it copies in, as Cancellato,
    ''' the stored translations of every account tagged Cancellato or CancellatoValorizzato. Next it
    ''' copies in, as CancellatoInfo, each other stored translation with no staged row that has the
    ''' same BilancioID, Conto, SottoConto and CodTraduzione. The first insert has already added the
    ''' deleted accounts' translations, so those now match and are not copied twice. Last, accounts
    ''' owning a CancellatoInfo translation are set to Modificato.
    ''' </summary>
    Private Sub SetDeleteTraduzioni()
        Dim NewCmd As New AppDb.AppDbCommand(AppEnv.EnvConnLocal.Conn.ProviderType)
        NewCmd.Connection = AppEnv.EnvConnLocal.Conn

        '-----------------------------------------------------------------
        'Inserisco Quei Conti Che Sono Stati Cancellati Dal Conto Origine Nel Quale 
        'Sono Presenti Traduzioni Che Vengono Cancellate
        Dim SQLStr As String
        SQLStr = "INSERT INTO BilanciTraduzioniTemp (BilancioID, Conto, SottoConto, CodTraduzione, Descrizione, StatoAggiornamento) " _
            & "SELECT  BilancioID, Conto, SottoConto, CodTraduzione, Descrizione, " & AggiornaBilancio.StatoAggiornamento.Cancellato _
            & " AS StatoAggiornamento FROM BilanciTraduzioni "
        SQLStr = SQLStr & "WHERE BilancioID = " & prvCodiceBilancio.ToString() _
            & " AND " _
            & "(Conto + SottoConto) " _
            & "IN (SELECT Conto + SottoConto FROM BilanciRigheTemp WHERE StatoAggiornamento = " & AggiornaBilancio.StatoAggiornamento.Cancellato & " OR StatoAggiornamento = " & AggiornaBilancio.StatoAggiornamento.CancellatoValorizzato & ")"
        NewCmd.CommandText = SQLStr
        NewCmd.ExecuteNonQuery()
        '-----------------------------------------------------------------

        '-----------------------------------------------------------------
        'Inserisco Quei Conti Che Non Esistono Neanche Nella Tabella Origine Che Non Hanno 
        'Traduzioni Collegate, Ed Esistono Nel Bilancio Templates,
        'Ed Esistono Nel Bilancio Attuale
        SQLStr = "INSERT INTO BilanciTraduzioniTemp (BilancioID, Conto, SottoConto, CodTraduzione, Descrizione, StatoAggiornamento) " _
            & "SELECT BilanciTraduzioni.BilancioID, BilanciTraduzioni.Conto, BilanciTraduzioni.SottoConto, BilanciTraduzioni.CodTraduzione, BilanciTraduzioni.Descrizione, " & AggiornaBilancio.StatoAggiornamento.CancellatoInfo & "  AS StatoAggiornamento "
        ' The left outer join, combined with the IS NULL test below, keeps only stored
        ' translations with no staged row matching all four key columns.
        SQLStr = SQLStr & "FROM BilanciTraduzioni LEFT OUTER JOIN BilanciTraduzioniTemp ON " _
            & "BilanciTraduzioni.BilancioID = BilanciTraduzioniTemp.BilancioID AND BilanciTraduzioni.Conto = BilanciTraduzioniTemp.Conto AND " _
            & "BilanciTraduzioni.SottoConto = BilanciTraduzioniTemp.SottoConto AND BilanciTraduzioni.CodTraduzione = BilanciTraduzioniTemp.CodTraduzione "
        SQLStr = SQLStr & "WHERE BilanciTraduzioni.BilancioID = " & prvCodiceBilancio.ToString() & " AND BilanciTraduzioniTemp.BilancioID IS NULL"

        NewCmd.CommandText = SQLStr
        NewCmd.ExecuteNonQuery()
        '-----------------------------------------------------------------

        '-----------------------------------------------------------------
        'Modifico Lo Stato Della Tabella Bilanci Righe Per Quei Conti Che Non Sono Valorizzati
        'E Cancellati Ma Con Traduzioni Collegate
        SQLStr = "UPDATE BilanciRigheTemp SET StatoAggiornamento = " & AggiornaBilancio.StatoAggiornamento.Modificato
        ' Overwrites the account's tag whatever it was before, Nuovo and CancellatoValorizzato
        ' included.
        SQLStr = SQLStr & " WHERE (Conto + SottoConto) IN (SELECT Conto + SottoConto FROM BilanciTraduzioniTemp WHERE StatoAggiornamento = " & AggiornaBilancio.StatoAggiornamento.CancellatoInfo & ")"

        NewCmd.CommandText = SQLStr
        NewCmd.ExecuteNonQuery()
        '-----------------------------------------------------------------

    End Sub

    ''' <summary>
    ''' Runs two passes over ChkBilanciTraduzioniTemp, each narrowed by WhereString before GetTable
    ''' loads it. The filter refers to BilanciTraduzioni, so staged Invariato rows are split by
    ''' whether a stored translation matches them. Matched rows with a different Descrizione become
    ''' Modificato, and unmatched rows become NuovoInfo. In both cases the owning account in
    ''' BilanciRigheTemp is set to Modificato at once through NewCmd.
    ''' </summary>
    Private Sub SetUpdateTraduzioni()

        ' Comando per il MoveTo della tabella Chk
        Dim ChkBilanciTraduzioniTemp As ChkBilanciTraduzioniTemp
        Dim NewCmd As New AppDb.AppDbCommand(AppEnv.EnvConnLocal.Conn.ProviderType)
        NewCmd.Connection = AppEnv.EnvConnLocal.Conn

        ChkBilanciTraduzioniTemp = New ChkBilanciTraduzioniTemp(AppEnv.EnvConnLocal.Conn, "ChkBilanciTraduzioniTemp", prvCodiceBilancio)
        ChkBilanciTraduzioniTemp.WhereString = "BilanciTraduzioniTemp.StatoAggiornamento = " & AggiornaBilancio.StatoAggiornamento.Invariato _
            & " AND NOT BilanciTraduzioni.BilancioID IS NULL"
        ChkBilanciTraduzioniTemp.GetTable()
        ChkBilanciTraduzioniTemp.MoveToFirst()
        Do While Not ChkBilanciTraduzioniTemp.NoMoreRows

            ' Verifico se sono cambiate traduzioni
            If ChkFields("Descrizione", ChkBilanciTraduzioniTemp.GetCurrentRow()) Then
                ChkBilanciTraduzioniTemp.Item("StatoAggiornamento") = AggiornaBilancio.StatoAggiornamento.Modificato
                ' Conto and SottoConto are inlined as quoted literals, so SqlStringa doubles any
                ' single quote in them. This update runs immediately, while the translation tag is
                ' only saved by the Update after the loop.
                NewCmd.CommandText = "UPDATE BilanciRigheTemp SET StatoAggiornamento = " & AggiornaBilancio.StatoAggiornamento.Modificato _
                    & " WHERE Conto = " & "'" & SqlStringa(ChkBilanciTraduzioniTemp.Item("Conto")) & "'" _
                    & " AND " _
                    & "SottoConto = " & "'" & SqlStringa(ChkBilanciTraduzioniTemp.Item("SottoConto")) & "'"
                NewCmd.ExecuteNonQuery()
            End If

            ChkBilanciTraduzioniTemp.GetNextRow()

        Loop

        ' Saves the first pass before WhereString changes and GetTable reloads the table for the
        ' second pass.
        ChkBilanciTraduzioniTemp.Update()

        ' Verifico quali informazioni Traduzioni sono nuove
        ChkBilanciTraduzioniTemp.WhereString = "BilanciTraduzioniTemp.StatoAggiornamento = " & AggiornaBilancio.StatoAggiornamento.Invariato _
            & " AND BilanciTraduzioni.BilancioID IS NULL"
        ChkBilanciTraduzioniTemp.GetTable()
        ChkBilanciTraduzioniTemp.MoveToFirst()
        Do While Not ChkBilanciTraduzioniTemp.NoMoreRows

            ChkBilanciTraduzioniTemp.Item("StatoAggiornamento") = AggiornaBilancio.StatoAggiornamento.NuovoInfo
            NewCmd.CommandText = "UPDATE BilanciRigheTemp SET StatoAggiornamento = " & AggiornaBilancio.StatoAggiornamento.Modificato _
                    & " WHERE Conto = " & "'" & SqlStringa(ChkBilanciTraduzioniTemp.Item("Conto")) & "'" _
                    & " AND " _
                    & "SottoConto = " & "'" & SqlStringa(ChkBilanciTraduzioniTemp.Item("SottoConto")) & "'"
            NewCmd.ExecuteNonQuery()
            ChkBilanciTraduzioniTemp.GetNextRow()

        Loop

        ' Saves the NuovoInfo tags of the second pass.
        ChkBilanciTraduzioniTemp.Update()

    End Sub

    ''' <summary>
    ''' Stages formulas the same way SetTemplateTraduzioni stages translations, copying Tipo and
    ''' Formula into BilanciFormuleTemp. Tipo is part of the key SetDeleteFormule uses to match
    ''' stored formulas.
    ''' </summary>
    Public Sub SetTemplateFormule( _
                   ByRef SorgenteConn As AppDb.AppDbConnection, ByRef DestinazioneConn As AppDb.AppDbConnection, _
                   ByVal FromString As String, ByVal Filtro As String, ByVal NomeTabella As String)

        ' pulizia tabella templates
        Dim NewCmd As New AppDb.AppDbCommand(DestinazioneConn.ProviderType)
        NewCmd.Connection = DestinazioneConn
        NewCmd.CommandText = "DELETE FROM BilanciFormuleTemp"
        NewCmd.ExecuteNonQuery()

        Dim SorgenteLGTbl As AppDb.AppDbLGTable ' Tabella di appoggio per costruire l'SQL
        Dim DestinazLGTbl As AppDb.AppDbLGTable ' Tabella di appoggio per ottenere i Types dei campi

        ' Creazione Tabella Sorgente
        SorgenteLGTbl = New AppDb.AppDbLGTable(SorgenteConn, "Sorgente")
        With SorgenteLGTbl
            .FromString = FromString ' ha il nome della tabella Sorgente
            .FieldsNameList = prvCodiceBilancio.ToString() & " As BilancioID, " _
                & NomeTabella & ".Conto, " & NomeTabella & ".Sottoconto, Tipo, " _
                & "Formula, " & AggiornaBilancio.StatoAggiornamento.Invariato & " AS StatoAggiornamento"
            .WhereString = Filtro
        End With

        ' Creazione Tabella Destinazione
        DestinazLGTbl = New AppDb.AppDbLGTable(DestinazioneConn, "Destinazione")
        DestinazLGTbl.FromString = "BilanciFormuleTemp" ' ha il nome della tabella Destinazione
        DestinazLGTbl.AppendFrom(SorgenteLGTbl)

        SorgenteLGTbl.Dispose()
        SorgenteLGTbl = Nothing

        DestinazLGTbl.Dispose()
        DestinazLGTbl = Nothing

    End Sub

    ''' <summary>
    ''' Tags as Nuovo the staged formulas of accounts tagged Nuovo. It must run after SetInsert and
    ''' before SetUpdateFormule, so that these rows leave the Invariato set the update passes work
    ''' on.
    ''' </summary>
    Private Sub SetInsertFormule()

        Dim SQLStr As String
        SQLStr = "UPDATE BilanciFormuleTemp SET StatoAggiornamento = " & StatoAggiornamento.Nuovo
        SQLStr = SQLStr & " WHERE (Conto + SottoConto) IN (SELECT Conto + SottoConto FROM BilanciRigheTemp WHERE StatoAggiornamento = " & StatoAggiornamento.Nuovo & ")"

        Dim NewCmd As New AppDb.AppDbCommand(AppEnv.EnvConnLocal.Conn.ProviderType)
        NewCmd.Connection = AppEnv.EnvConnLocal.Conn
        NewCmd.CommandText = SQLStr
        NewCmd.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Applies the three steps of SetDeleteTraduzioni to formulas, matching stored and staged rows
    ''' on BilancioID, Conto, SottoConto and Tipo instead of CodTraduzione. In PrepareUpdate it runs
    ''' after SetUpdateFormule. The Cancellato and CancellatoInfo rows it adds are therefore never
    ''' seen by the update passes, which look only at Invariato.
    ''' </summary>
    Private Sub SetDeleteFormule()
        Dim NewCmd As New AppDb.AppDbCommand(AppEnv.EnvConnLocal.Conn.ProviderType)
        NewCmd.Connection = AppEnv.EnvConnLocal.Conn

        '-----------------------------------------------------------------
        'Inserisco Quei Conti Che Sono Stati Cancellati Dal Conto Origine Nel Quale 
        'Sono Presenti Formule Che Vengono Cancellate
        Dim SQLStr As String
        SQLStr = "INSERT INTO BilanciFormuleTemp (BilancioID, Conto, SottoConto, Tipo, Formula, StatoAggiornamento) " _
            & "SELECT BilancioID, Conto, SottoConto, Tipo, Formula, " & AggiornaBilancio.StatoAggiornamento.Cancellato _
            & " AS StatoAggiornamento FROM BilanciFormule "
        SQLStr = SQLStr & "WHERE BilancioID = " & prvCodiceBilancio.ToString() _
            & " AND " _
            & "(Conto + SottoConto) " _
            & "IN (SELECT Conto + SottoConto FROM BilanciRigheTemp WHERE StatoAggiornamento = " & AggiornaBilancio.StatoAggiornamento.Cancellato & " OR StatoAggiornamento = " & AggiornaBilancio.StatoAggiornamento.CancellatoValorizzato & ")"
        NewCmd.CommandText = SQLStr
        NewCmd.ExecuteNonQuery()
        '-----------------------------------------------------------------

        '-----------------------------------------------------------------
        'Inserisco Quei Conti Che Non Esistono Neanche Nella Tabella Origine Che Non Hanno 
        'Formule Collegate, Ed Esistono Nel Bilancio Templates,
        'Ed Esistono Nel Bilancio Attuale
        SQLStr = "INSERT INTO BilanciFormuleTemp (BilancioID, Conto, SottoConto, Tipo, Formula, StatoAggiornamento) " _
            & "SELECT BilanciFormule.BilancioID, BilanciFormule.Conto, BilanciFormule.SottoConto, BilanciFormule.Tipo, BilanciFormule.Formula, " & AggiornaBilancio.StatoAggiornamento.CancellatoInfo & "  AS StatoAggiornamento "
        SQLStr = SQLStr & "FROM BilanciFormule LEFT OUTER JOIN BilanciFormuleTemp ON " _
            & "BilanciFormule.BilancioID = BilanciFormuleTemp.BilancioID AND BilanciFormule.Conto = BilanciFormuleTemp.Conto AND " _
            & "BilanciFormule.SottoConto = BilanciFormuleTemp.SottoConto AND BilanciFormule.Tipo = BilanciFormuleTemp.Tipo "
        SQLStr = SQLStr & "WHERE BilanciFormule.BilancioID = " & prvCodiceBilancio.ToString() & " AND BilanciFormuleTemp.BilancioID IS NULL"
        NewCmd.CommandText = SQLStr
        NewCmd.ExecuteNonQuery()
        '-----------------------------------------------------------------

        '-----------------------------------------------------------------
        'Modifico Lo Stato Della Tabella Bilanci Righe Per Quei Conti Che Non Sono Valorizzati
        'E Cancellati Ma Con Formule Collegate
        SQLStr = "UPDATE BilanciRigheTemp SET StatoAggiornamento = " & AggiornaBilancio.StatoAggiornamento.Modificato
        ' Example: a stored formula of some Tipo on an account still in the template, but missing
        ' from the template, becomes CancellatoInfo above. ExecuteUpdate leaves it out, and its
        ' account is set to Modificato here.
        SQLStr = SQLStr & " WHERE (Conto + SottoConto) IN (SELECT Conto + SottoConto FROM BilanciFormuleTemp WHERE StatoAggiornamento = " & AggiornaBilancio.StatoAggiornamento.CancellatoInfo & ")"
        NewCmd.CommandText = SQLStr
        NewCmd.ExecuteNonQuery()
        '-----------------------------------------------------------------

    End Sub

    ''' <summary>
    ''' Mirrors SetUpdateTraduzioni for formulas. Staged Invariato rows with a stored match and a
    ''' different Formula become Modificato, and unmatched rows become NuovoInfo. Each time, the
    ''' owning account row is set to Modificato.
    ''' </summary>
    Private Sub SetUpdateFormule()

        ' Comando per il MoveTo della tabella Chk
        Dim ChkBilanciFormuleTemp As ChkBilanciFormuleTemp
        Dim NewCmd As New AppDb.AppDbCommand(AppEnv.EnvConnLocal.Conn.ProviderType)
        NewCmd.Connection = AppEnv.EnvConnLocal.Conn

        ChkBilanciFormuleTemp = New ChkBilanciFormuleTemp(AppEnv.EnvConnLocal.Conn, "ChkBilanciRigheTemp", prvCodiceBilancio)
        ChkBilanciFormuleTemp.WhereString = "BilanciFormuleTemp.StatoAggiornamento = " & AggiornaBilancio.StatoAggiornamento.Invariato _
            & " AND NOT BilanciFormule.BilancioID IS NULL"
        ChkBilanciFormuleTemp.GetTable()
        ChkBilanciFormuleTemp.MoveToFirst()
        Do While Not ChkBilanciFormuleTemp.NoMoreRows

            ' Verifico se sono cambiate righe
            If ChkFields("Formula", ChkBilanciFormuleTemp.GetCurrentRow()) Then
                ChkBilanciFormuleTemp.Item("StatoAggiornamento") = AggiornaBilancio.StatoAggiornamento.Modificato
                NewCmd.CommandText = "UPDATE BilanciRigheTemp SET StatoAggiornamento = " & AggiornaBilancio.StatoAggiornamento.Modificato _
                    & " WHERE Conto = " & "'" & SqlStringa(ChkBilanciFormuleTemp.Item("Conto")) & "'" _
                    & " AND " _
                    & "SottoConto = " & "'" & SqlStringa(ChkBilanciFormuleTemp.Item("SottoConto")) & "'"
                NewCmd.ExecuteNonQuery()
            End If

            ChkBilanciFormuleTemp.GetNextRow()
        Loop

        ChkBilanciFormuleTemp.Update()

        ' Verifico quali informazioni Formule sono nuove
        ChkBilanciFormuleTemp.WhereString = "BilanciFormuleTemp.StatoAggiornamento = " & AggiornaBilancio.StatoAggiornamento.Invariato _
            & " AND BilanciFormule.BilancioID IS NULL"
        ChkBilanciFormuleTemp.GetTable()
        ChkBilanciFormuleTemp.MoveToFirst()
        Do While Not ChkBilanciFormuleTemp.NoMoreRows

            ChkBilanciFormuleTemp.Item("StatoAggiornamento") = AggiornaBilancio.StatoAggiornamento.NuovoInfo
            NewCmd.CommandText = "UPDATE BilanciRigheTemp SET StatoAggiornamento = " & AggiornaBilancio.StatoAggiornamento.Modificato _
                    & " WHERE Conto = " & "'" & SqlStringa(ChkBilanciFormuleTemp.Item("Conto")) & "'" _
                    & " AND " _
                    & "SottoConto = " & "'" & SqlStringa(ChkBilanciFormuleTemp.Item("SottoConto")) & "'"
            NewCmd.ExecuteNonQuery()
            ChkBilanciFormuleTemp.GetNextRow()

        Loop

        ChkBilanciFormuleTemp.Update()

    End Sub

    ''' <summary>
    ''' Turns a field value into text by concatenating it with an empty string, then doubles every
    ''' single quote so the result can sit inside a quoted SQL literal; a Conto of 10'A becomes
    ''' 10''A.
    ''' </summary>
    Private Function SqlStringa(ByVal Valore As Object) As String
        Return Replace(Valore & "", "'", "''")
    End Function

    ''' <summary>
    ''' Returns True as soon as one listed field differs from its Chk-prefixed twin in the same row,
    ''' and False when none differ or the list is empty. Names are split on commas without trimming,
    ''' so the list must have no spaces after the commas. The row must hold both the Name and the
    ''' ChkName column for each entry.
    ''' </summary>
    Private Function ChkFields(ByVal FieldsList As String, ByVal Row As DataRow) As Boolean
        If Not FieldsList = "" Then
            Dim ListItems() As String
            ListItems = Split(FieldsList, ",")
            Dim X As Integer
            For X = ListItems.GetLowerBound(0) To ListItems.GetUpperBound(0)
                ' If exactly one side is DBNull, the field counts as changed; if both are DBNull,
                ' it counts as equal and the loop goes on. Example: NULL against NULL gives no
                ' change, while NULL against 'x' returns True.
                If Row(ListItems(X)) Is DBNull.Value Or Row("Chk" & ListItems(X)) Is DBNull.Value Then
                    If Not (Row(ListItems(X)) Is DBNull.Value And Row("Chk" & ListItems(X)) Is DBNull.Value) Then
                        Return True
                    End If
                Else
                    ' Both sides are non-null here, so <> compares the two Object values with late
                    ' binding.
                    If Row(ListItems(X)) <> Row("Chk" & ListItems(X)) Then
                        Return True
                    End If
                End If
            Next
        End If
        Return False
    End Function

#End Region

#Region " Public Method "

    ''' <summary>
    ''' Order matters. SetDelete and SetInsert set the account tags, SetUpdate and SetCancVal refine
    ''' them, and the formula and translation steps read those tags. Within each of those two
    ''' groups, Insert precedes Update so that new rows leave the Invariato set, and Delete runs
    ''' last so its added rows are not revisited. Call it after the three SetTemplate methods and
    ''' before ExecuteUpdate.
    ''' </summary>
    Public Sub PrepareUpdate()
        SetDelete()
        SetInsert()
        SetUpdate()
        SetCancVal()
        SetInsertFormule()
        SetUpdateFormule()
        SetDeleteFormule()
        SetInsertTraduzioni()
        SetUpdateTraduzioni()
        SetDeleteTraduzioni()
    End Sub

    ''' <summary>
    ''' Empties BilanciRigheTemp and refills it from the NomeTabella rows matching Filtro, stamping
    ''' this balance's ID. Importo, ImportoSD, Cambio, Percentuale and StatoAggiornamento are forced
    ''' to 0, so every template account starts Invariato with no amounts. Layout columns are copied
    ''' as they are.
    ''' </summary>
    Public Sub SetTemplate( _
                ByRef SorgenteConn As AppDb.AppDbConnection, ByRef DestinazioneConn As AppDb.AppDbConnection, _
                ByVal NomeTabella As String, ByVal Filtro As String)

        ' pulizia tabella templates
        Dim NewCmd As New AppDb.AppDbCommand(DestinazioneConn.ProviderType)
        NewCmd.Connection = DestinazioneConn
        NewCmd.CommandText = "DELETE FROM BilanciRigheTemp"
        NewCmd.ExecuteNonQuery()

        Dim SorgenteLGTbl As AppDb.AppDbLGTable ' Tabella di appoggio per costruire l'SQL
        Dim DestinazLGTbl As AppDb.AppDbLGTable ' Tabella di appoggio per ottenere i Types dei campi

        ' Creazione Tabella Sorgente
        SorgenteLGTbl = New AppDb.AppDbLGTable(SorgenteConn, "Sorgente")
        With SorgenteLGTbl
            .FromString = NomeTabella
            .FieldsNameList = prvCodiceBilancio.ToString() & " As BilancioID, Conto, Sottoconto, NaturaConto, TipoConto, Parametro, " _
                & "0 AS Importo, " _
                & "0 AS ImportoSD, 0 AS Cambio, Decimali, DecimaliSD, 0 AS Percentuale, Escludi, Rettifiche, Somma, CodStile, ContoEsterno, ColonnaStampa, GruppoStampa, VediInConsolid, 0 AS StatoAggiornamento"
            .WhereString = Filtro
        End With

        ' Creazione Tabella Destinazione
        DestinazLGTbl = New AppDb.AppDbLGTable(DestinazioneConn, "Destinazione")
        DestinazLGTbl.FromString = "BilanciRigheTemp" ' ha il nome della tabella Destinazione
        DestinazLGTbl.AppendFrom(SorgenteLGTbl)

        SorgenteLGTbl.Dispose()
        SorgenteLGTbl = Nothing

        DestinazLGTbl.Dispose()
        DestinazLGTbl = Nothing

    End Sub

    ''' <summary>
    ''' Replaces this balance's stored data with the staged data, table by table. For each table it
    ''' deletes all rows for the BilancioID, then inserts every staged row not tagged Cancellato or
    ''' CancellatoInfo. Nuovo, Modificato, Invariato, CancellatoValorizzato and NuovoInfo rows are
    ''' all kept, so here the tags only decide inclusion.
    ''' </summary>
    Public Sub ExecuteUpdate()

        Dim NewCmd As New AppDb.AppDbCommand(AppEnv.EnvConnLocal.Conn.ProviderType)
        NewCmd.Connection = AppEnv.EnvConnLocal.Conn

        ' cancellazione BilanciRighe
        NewCmd.CommandText = "DELETE FROM BilanciRighe WHERE BilancioID = " & prvCodiceBilancio
        NewCmd.ExecuteNonQuery()

        Dim SQLStr As String
        ' No BilancioID filter is applied to the staged rows. They carry this balance's ID because
        ' SetTemplate stamped it and SetDelete copied only this balance's rows.
        SQLStr = "INSERT INTO BilanciRighe " _
            & "(BilancioID, Conto, Sottoconto, NaturaConto, TipoConto, Parametro, " _
            & "Importo, ImportoSD, Cambio, Decimali, DecimaliSD, " _
            & "Percentuale, Escludi, Rettifiche, Somma, CodStile, ContoEsterno, ColonnaStampa, GruppoStampa, VediInConsolid) " _
            & "SELECT BilancioID, Conto, Sottoconto, NaturaConto, TipoConto, Parametro, " _
            & "Importo, ImportoSD, Cambio, Decimali, DecimaliSD, " _
            & "Percentuale, Escludi, Rettifiche, Somma, CodStile, ContoEsterno, ColonnaStampa, GruppoStampa, VediInConsolid " _
            & "FROM BilanciRigheTemp WHERE StatoAggiornamento <> " & AggiornaBilancio.StatoAggiornamento.Cancellato _
            & " AND StatoAggiornamento <> " & AggiornaBilancio.StatoAggiornamento.CancellatoInfo
        NewCmd.CommandText = SQLStr
        NewCmd.ExecuteNonQuery()

        ' cancellazione Traduzioni
        NewCmd.CommandText = "DELETE FROM BilanciTraduzioni WHERE BilancioID = " & prvCodiceBilancio
        NewCmd.ExecuteNonQuery()

        SQLStr = "INSERT INTO BilanciTraduzioni " _
            & "(BilancioID, Conto, Sottoconto, CodTraduzione, Descrizione) " _
            & "SELECT BilancioID, Conto, Sottoconto, CodTraduzione, Descrizione " _
            & "FROM BilanciTraduzioniTemp WHERE StatoAggiornamento <> " & AggiornaBilancio.StatoAggiornamento.Cancellato _
            & " AND StatoAggiornamento <> " & AggiornaBilancio.StatoAggiornamento.CancellatoInfo
        NewCmd.CommandText = SQLStr
        NewCmd.ExecuteNonQuery()

        ' cancellazione Formule
        NewCmd.CommandText = "DELETE FROM BilanciFormule WHERE BilancioID = " & prvCodiceBilancio
        NewCmd.ExecuteNonQuery()

        SQLStr = "INSERT INTO BilanciFormule " _
            & "(BilancioID, Conto, Sottoconto, Tipo, Formula) " _
            & "SELECT BilancioID, Conto, Sottoconto, Tipo, Formula " _
            & "FROM BilanciFormuleTemp WHERE StatoAggiornamento <> " & AggiornaBilancio.StatoAggiornamento.Cancellato _
            & " AND StatoAggiornamento <> " & AggiornaBilancio.StatoAggiornamento.CancellatoInfo
        NewCmd.CommandText = SQLStr
        NewCmd.ExecuteNonQuery()

    End Sub

#End Region

End Class
End Namespace
