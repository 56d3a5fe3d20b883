' Reads the rows of one balance that carry a nonzero parameter number and indexes them by that
' number. Each constructor sets the query, binds the balance id and then calls GetParam. GetParam
' walks the rows once and stores each matched row's Conto and SottoConto in a two-column array
' indexed by the parameter. Callers then look up an account pair through the default property,
' take the whole array, or get the full row through GetInfoParametro. The second constructor also
' joins the rectified amounts.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports AppDb


Namespace AppBase
Public Class ParametriRigheBilancio
    Inherits AppDbTable
    Public Const OFFSET_INDICE_PARAMETRO_ARROTONDAMENTI As Integer = 9

    ''' <summary>
    ''' The values are the numbers stored in BilanciRighe.Parametro; 0 and Null rows are excluded by
    ''' the WHERE strings.
    ''' </summary>
    Public Enum IndiceParametro
        Totale_Attività = 1
        Totale_Passività = 2
        Utile_Perdita_PN = 3
        Totale_Reddito = 4
        Totale_Patrimonio = 5
        Risultato_Esercizio = 6
        Risultato_Utile_CE = 7
        Risultato_Perdita_CE = 8
        Capitale_Terzi = 9
        Utile_Perdita_Terzi_SP = 10
        Utile_Terzi_CE = 11
        Perdita_Terzi_CE = 12
        Utile_Terzi_SP = 13
        Perdite_Terzi_SP = 14
        Utile_PN = 15
        Perdita_PN = 16
        Arrotondamenti_Dare_CE = 17
        Arrotondamenti_Avere_CE = 18
        Arrotondamenti_Dare_SP = 19
        Arrotondamenti_Avere_SP = 20
        Differenza_Cambi_Dare_SP = 21
        Differenza_Cambi_Avere_SP = 22
        Differenza_Cambi_Dare_CE = 23
        Differenza_Cambi_Avere_CE = 24
        Utile_Perdita_Terzi_CE = 25
        Arrotondamenti_Dare_CE_Aggregato = 26
        Arrotondamenti_Avere_CE_Aggregato = 27
        Arrotondamenti_Dare_SP_Aggregato = 28
        Arrotondamenti_Avere_SP_Aggregato = 29
        Squadratura_PI_Conti_SP = 30
        Squadratura_PI_Conti_CE = 31
        Effetto_Cambio_Storico = 32
    End Enum

    ''' <summary>
    ''' This is one more than the highest enum value, 32, so the array runs from 0 to 32 and slot 0
    ''' is never filled.
    ''' </summary>
    Private Const NUM_PARAMETRI As Integer = 33
    ''' <summary>
    ''' The row index is the parameter number. Column 0 holds Conto and column 1 holds SottoConto,
    ''' and a slot stays Nothing where no row carried that parameter.
    ''' </summary>
    Private prvParametri(,) As String

    ' Costruttore 
    Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal BilancioID As Integer)
        MyBase.New(DataAdapterConn, Name)

        MyBase.FromString = "BilanciRighe"
        MyBase.KeyFieldsList = "BilancioID"
        MyBase.WhereString = "BilancioID = ? AND NOT (Parametro IS NULL) AND Parametro <> 0"

        ' The id must be bound before GetParam runs, because GetParam reads the table and the
        ' query's ? needs this value.
        MyBase.Param(0) = BilancioID

        Me.GetParam()

    End Sub

    Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal BilancioID As Integer, ByVal LeggiRettificato As Boolean)

        MyBase.New(DataAdapterConn, Name)

        ' The outer join keeps every balance row. BR's Importo and ImportoSD keep their names, and
        ' the rectified values sit beside them as ImportoRett and ImportoSDRett, which are Null
        ' where no rectified row exists for that account.
        MyBase.FromString = "BilanciRighe BR LEFT OUTER JOIN BilanciRigheRettificate BRR ON BR.BilancioID=BRR.BilancioID AND BR.Conto=BRR.Conto AND BR.Sottoconto=BRR.Sottoconto"

        MyBase.FieldsNameList = "BR.BilancioID AS BilancioID,BR.Conto AS Conto,BR.Sottoconto AS Sottoconto," & _
                                "NaturaConto,TipoConto,Parametro,BR.Importo AS Importo,BR.ImportoSD AS ImportoSD,Cambio," & _
                                "Decimali,DecimaliSD,BR.Percentuale AS Percentuale,Escludi,Rettifiche,Somma,CodStile," & _
                                "ContoEsterno,ColonnaStampa,GruppoStampa,VediInConsolid,BRR.Importo AS ImportoRett,BRR.ImportoSD AS ImportoSDRett"

        MyBase.KeyFieldsList = "BR.BilancioID"
        ' Columns are prefixed with BR here because BRR also has a BilancioID column.
        MyBase.WhereString = "BR.BilancioID = ? AND NOT (Parametro IS NULL) AND Parametro <> 0"

        MyBase.Param(0) = BilancioID

        Me.GetParam()

    End Sub

    ''' <summary>
    ''' Exposes the base class FROM text to callers as read-only.
    ''' </summary>
    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

    ''' <summary>
    ''' Reloads the table and passes an expression such as "Parametro = 4" (for Totale_Reddito) to
    ''' SelectRow. Returns the first matching row, or Nothing when the balance has none; any further
    ''' matches are ignored.
    ''' </summary>
    Public Function GetInfoParametro(ByVal IndiceParametro As ParametriRigheBilancio.IndiceParametro) As DataRow

        Dim m_ParametroWhere As String
        Dim GetInfoParametroRows() As DataRow

        MyBase.GetTable()

        m_ParametroWhere = "Parametro = " & CType(IndiceParametro, Integer)
        GetInfoParametroRows = MyBase.SelectRow(m_ParametroWhere)
        If GetInfoParametroRows.Length > 0 Then
            Return GetInfoParametroRows(0)
        Else
            Return Nothing
        End If

    End Function

    ' Semplifica lettura parametri bilancio
    Private Function GetParam()

        ' ReDim discards the earlier contents, so each call starts from an array of Nothing.
        ReDim prvParametri(NUM_PARAMETRI - 1, 1)

        ' Rows are then read one at a time: Item reads the current row, and GetNextRow moves on
        ' until NoMoreRows.
        MyBase.GetTable()

        Dim Parametro As Object

        While Not MyBase.NoMoreRows

            ' Parametro is held as Object, so each comparison below is late-bound against the
            ' Integer value.
            Parametro = Me.Item("Parametro")

            ' Only the parameter numbers tested in this chain are stored. Rows carrying any other
            ' number, such as 5 (Totale_Patrimonio), leave their slot Nothing. When two rows share
            ' a number, the one read later overwrites the earlier one.
            If Parametro = CInt(IndiceParametro.Totale_Attività) Then
                prvParametri(IndiceParametro.Totale_Attività, 0) = Me.Item("Conto")
                prvParametri(IndiceParametro.Totale_Attività, 1) = Me.Item("SottoConto")

            ElseIf Parametro = CInt(IndiceParametro.Totale_Passività) Then
                prvParametri(IndiceParametro.Totale_Passività, 0) = Me.Item("Conto")
                prvParametri(IndiceParametro.Totale_Passività, 1) = Me.Item("SottoConto")
            ElseIf Parametro = CInt(IndiceParametro.Utile_Perdita_PN) Then
                prvParametri(IndiceParametro.Utile_Perdita_PN, 0) = Me.Item("Conto")
                prvParametri(IndiceParametro.Utile_Perdita_PN, 1) = Me.Item("SottoConto")
            ElseIf Parametro = CInt(IndiceParametro.Totale_Reddito) Then
                prvParametri(IndiceParametro.Totale_Reddito, 0) = Me.Item("Conto")
                prvParametri(IndiceParametro.Totale_Reddito, 1) = Me.Item("SottoConto")
            ElseIf Parametro = CInt(IndiceParametro.Risultato_Esercizio) Then
                prvParametri(IndiceParametro.Risultato_Esercizio, 0) = Me.Item("Conto")
                prvParametri(IndiceParametro.Risultato_Esercizio, 1) = Me.Item("SottoConto")
            ElseIf Parametro = CInt(IndiceParametro.Utile_PN) Then
                prvParametri(IndiceParametro.Utile_PN, 0) = Me.Item("Conto")
                prvParametri(IndiceParametro.Utile_PN, 1) = Me.Item("SottoConto")
            ElseIf Parametro = CInt(IndiceParametro.Perdita_PN) Then
                prvParametri(IndiceParametro.Perdita_PN, 0) = Me.Item("Conto")
                prvParametri(IndiceParametro.Perdita_PN, 1) = Me.Item("SottoConto")
            ElseIf Parametro = CInt(IndiceParametro.Arrotondamenti_Dare_CE) Then
                prvParametri(IndiceParametro.Arrotondamenti_Dare_CE, 0) = Me.Item("Conto")
                prvParametri(IndiceParametro.Arrotondamenti_Dare_CE, 1) = Me.Item("SottoConto")
            ElseIf Parametro = CInt(IndiceParametro.Arrotondamenti_Avere_CE) Then
                prvParametri(IndiceParametro.Arrotondamenti_Avere_CE, 0) = Me.Item("Conto")
                prvParametri(IndiceParametro.Arrotondamenti_Avere_CE, 1) = Me.Item("SottoConto")
            ElseIf Parametro = CInt(IndiceParametro.Arrotondamenti_Dare_SP) Then
                prvParametri(IndiceParametro.Arrotondamenti_Dare_SP, 0) = Me.Item("Conto")
                prvParametri(IndiceParametro.Arrotondamenti_Dare_SP, 1) = Me.Item("SottoConto")
            ElseIf Parametro = CInt(IndiceParametro.Arrotondamenti_Avere_SP) Then
                prvParametri(IndiceParametro.Arrotondamenti_Avere_SP, 0) = Me.Item("Conto")
                prvParametri(IndiceParametro.Arrotondamenti_Avere_SP, 1) = Me.Item("SottoConto")
            ElseIf Parametro = CInt(IndiceParametro.Differenza_Cambi_Dare_SP) Then
                prvParametri(IndiceParametro.Differenza_Cambi_Dare_SP, 0) = Me.Item("Conto")
                prvParametri(IndiceParametro.Differenza_Cambi_Dare_SP, 1) = Me.Item("SottoConto")
            ElseIf Parametro = CInt(IndiceParametro.Differenza_Cambi_Avere_SP) Then
                prvParametri(IndiceParametro.Differenza_Cambi_Avere_SP, 0) = Me.Item("Conto")
                prvParametri(IndiceParametro.Differenza_Cambi_Avere_SP, 1) = Me.Item("SottoConto")
            ElseIf Parametro = CInt(IndiceParametro.Differenza_Cambi_Dare_CE) Then
                prvParametri(IndiceParametro.Differenza_Cambi_Dare_CE, 0) = Me.Item("Conto")
                prvParametri(IndiceParametro.Differenza_Cambi_Dare_CE, 1) = Me.Item("SottoConto")
            ElseIf Parametro = CInt(IndiceParametro.Differenza_Cambi_Avere_CE) Then
                prvParametri(IndiceParametro.Differenza_Cambi_Avere_CE, 0) = Me.Item("Conto")
                prvParametri(IndiceParametro.Differenza_Cambi_Avere_CE, 1) = Me.Item("SottoConto")
            ElseIf Parametro = CInt(IndiceParametro.Arrotondamenti_Dare_CE_Aggregato) Then
                prvParametri(IndiceParametro.Arrotondamenti_Dare_CE_Aggregato, 0) = Me.Item("Conto")
                prvParametri(IndiceParametro.Arrotondamenti_Dare_CE_Aggregato, 1) = Me.Item("SottoConto")
            ElseIf Parametro = CInt(IndiceParametro.Arrotondamenti_Avere_CE_Aggregato) Then
                prvParametri(IndiceParametro.Arrotondamenti_Avere_CE_Aggregato, 0) = Me.Item("Conto")
                prvParametri(IndiceParametro.Arrotondamenti_Avere_CE_Aggregato, 1) = Me.Item("SottoConto")
            ElseIf Parametro = CInt(IndiceParametro.Arrotondamenti_Dare_SP_Aggregato) Then
                prvParametri(IndiceParametro.Arrotondamenti_Dare_SP_Aggregato, 0) = Me.Item("Conto")
                prvParametri(IndiceParametro.Arrotondamenti_Dare_SP_Aggregato, 1) = Me.Item("SottoConto")
            ElseIf Parametro = CInt(IndiceParametro.Arrotondamenti_Avere_SP_Aggregato) Then
                prvParametri(IndiceParametro.Arrotondamenti_Avere_SP_Aggregato, 0) = Me.Item("Conto")
                prvParametri(IndiceParametro.Arrotondamenti_Avere_SP_Aggregato, 1) = Me.Item("SottoConto")
            ElseIf Parametro = CInt(IndiceParametro.Squadratura_PI_Conti_SP) Then
                prvParametri(IndiceParametro.Squadratura_PI_Conti_SP, 0) = Me.Item("Conto")
                prvParametri(IndiceParametro.Squadratura_PI_Conti_SP, 1) = Me.Item("SottoConto")
            ElseIf Parametro = CInt(IndiceParametro.Squadratura_PI_Conti_CE) Then
                prvParametri(IndiceParametro.Squadratura_PI_Conti_CE, 0) = Me.Item("Conto")
                prvParametri(IndiceParametro.Squadratura_PI_Conti_CE, 1) = Me.Item("SottoConto")
            ElseIf Parametro = CInt(IndiceParametro.Effetto_Cambio_Storico) Then
                prvParametri(IndiceParametro.Effetto_Cambio_Storico, 0) = Me.Item("Conto")
                prvParametri(IndiceParametro.Effetto_Cambio_Storico, 1) = Me.Item("SottoConto")
            End If

            MyBase.GetNextRow()

        End While

    End Function

    ''' <summary>
    ''' Returns the field itself, so any change a caller makes to the array is seen by this object.
    ''' </summary>
    Public ReadOnly Property GetParametri() As String(,)
        Get
            Return prvParametri
        End Get
    End Property

    ''' <summary>
    ''' As the default property, obj(IndiceParametro.Utile_PN, 0) gives the Conto of the row with
    ''' parameter 15, and position 1 gives its SottoConto. A position other than 0 or 1 throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Default Public ReadOnly Property GetParametro(ByVal Indice As ParametriRigheBilancio.IndiceParametro, ByVal Posizione As Integer) As String
        Get
            Return prvParametri(Indice, Posizione)
        End Get
    End Property

End Class
End Namespace
