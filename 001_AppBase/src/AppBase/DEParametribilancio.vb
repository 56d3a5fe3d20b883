' Edits balance-sheet parameters for each company. The edit view is a join of Aziende with
' ParametriBilancio, and writes go through a separate ParametriBilancio table object fed by
' explicit parameters. The ThereIsRecord column records whether a parameters row already exists
' for the company, and Update uses it to choose between insert and update. Update handles modified
' rows first, then deleted rows, then added rows, calling AcceptChanges on each row once its
' command has run. Validating checks the current record for the required fields and for decimal
' counts in the range 0 to 5.
Imports AppDb
Imports AppDb.AppDbTable
Imports AppDb.AppDbConnection
Imports AppDBBaseClass
Imports System.Globalization

Namespace AppBase
Public Class DEParametriBilancio
    Inherits AppDb.AppDbTable

    ''' <summary>
    ''' Second table object used only for writing; the joined view itself is never written back
    ''' directly.
    ''' </summary>
    Private wParametriBilancio As AppDBBaseClass.ParametriBilancio

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        ' The left join keeps companies that have no parameters row; for those, every PB column,
        ' including ThereIsRecord, comes back as DBNull.
        MyBase.FromString = "Aziende A LEFT OUTER JOIN ParametriBilancio PB ON A.Codice = PB.AziendaID"
        Me.FieldsNameList = "A.Codice,A.CodAzienda,A.RagioneSociale,PB.Codice AS ParametriBilancioID,PB.AziendaID,PB.Descrizione,PB.StrutturaBilancio,PB.PrimaDivisa,PB.ArrotondaPD,PB.DecimaliContoPD,PB.DecimaliSottocontoPD,PB.SecondaDivisa,PB.ArrotondaSD,PB.DecimaliContoSD,PB.DecimaliSottocontoSD,PB.Intercompany,PB.SommaIntercompany,PB.TabellaGlobale,PB.AziendaID AS ThereIsRecord"
        Me.OrderFieldsList = "RagioneSociale"

        Me.wParametriBilancio = New AppDBBaseClass.ParametriBilancio(DataAdapterConn, "ParametriBilancio")
        ' The 15 fields here match, in order, Param slots 0 to 14 filled in Update.
        Me.wParametriBilancio.FieldsNameList = "Codice,AziendaID,Descrizione,StrutturaBilancio,PrimaDivisa,ArrotondaPD,DecimaliContoPD,DecimaliSottocontoPD,SecondaDivisa,ArrotondaSD,DecimaliContoSD,DecimaliSottocontoSD,Intercompany,SommaIntercompany,TabellaGlobale"

        Me.LoadDefaultValue = True
        Me.DefaultValues("ArrotondaPD") = 1
        Me.DefaultValues("DecimaliContoPD") = 0
        Me.DefaultValues("DecimaliSottocontoPD") = 0
        Me.DefaultValues("ArrotondaSD") = 1
        Me.DefaultValues("DecimaliContoSD") = 0
        Me.DefaultValues("DecimaliSottocontoSD") = 0
        Me.DefaultValues("Intercompany") = "F"
        Me.DefaultValues("SommaIntercompany") = "F"
        Me.DefaultValues("TabellaGlobale") = "T"

    End Sub

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, _
                    ByVal Name As String, _
                    ByVal UserID As String)

        ' Runs the base constructor first so the write table and defaults are set, then narrows
        ' the query to one user.
        Me.New(DataAdapterConn, Name)
        ' Parsing UserID as a Long means only digits reach the SQL text: "007" becomes "7", and
        ' non-numeric or oversized input throws before any query is built.
        Dim UserIDValue As String = Long.Parse(UserID, NumberStyles.Integer, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)
        MyBase.FromString = "Aziende INNER JOIN (SELECT AziendaID FROM UtentiAziende WHERE UtentiAziende.UserID = " & UserIDValue & ") UA ON Aziende.Codice = UA.AziendaID LEFT OUTER JOIN ParametriBilancio PB ON Aziende.Codice = PB.AziendaID"
        ' The FROM clause here no longer defines alias A, so the field list has to be rewritten
        ' with the Aziende prefix.
        Me.FieldsNameList = "Aziende.Codice,Aziende.CodAzienda,Aziende.RagioneSociale,PB.Codice AS ParametriBilancioID,PB.AziendaID,PB.Descrizione,PB.StrutturaBilancio,PB.PrimaDivisa,PB.ArrotondaPD,PB.DecimaliContoPD,PB.DecimaliSottocontoPD,PB.SecondaDivisa,PB.ArrotondaSD,PB.DecimaliContoSD,PB.DecimaliSottocontoSD,PB.Intercompany,PB.SommaIntercompany,PB.TabellaGlobale,PB.AziendaID AS ThereIsRecord"

    End Sub

    ''' <summary>
    ''' Returns whichever FROM clause the constructor left in place, either the all-companies join
    ''' or the one filtered by user.
    ''' </summary>
    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

    Public Overrides Function Update() As Object
        Dim ciclo As Integer

        ' With EXTERNAL parameters, the values come from the Param slots set below and not from
        ' the write table's own rows.
        Me.wParametriBilancio.ParameterType = ParameterTypeAvaiable.EXTERNAL

        Dim rows As DataRow() = Me.SelectRowChanged(DataRowState.Modified)

        For ciclo = 0 To rows.GetUpperBound(0)
            Me.wParametriBilancio.Param(0) = rows(ciclo)("ParametriBilancioID")
            Me.wParametriBilancio.Param(1) = rows(ciclo)("AziendaID")
            Me.wParametriBilancio.Param(2) = rows(ciclo)("Descrizione")
            Me.wParametriBilancio.Param(3) = rows(ciclo)("StrutturaBilancio")
            Me.wParametriBilancio.Param(4) = rows(ciclo)("PrimaDivisa")
            Me.wParametriBilancio.Param(5) = rows(ciclo)("ArrotondaPD")
            Me.wParametriBilancio.Param(6) = rows(ciclo)("DecimaliContoPD")
            Me.wParametriBilancio.Param(7) = rows(ciclo)("DecimaliSottocontoPD")
            Me.wParametriBilancio.Param(8) = rows(ciclo)("SecondaDivisa")
            Me.wParametriBilancio.Param(9) = rows(ciclo)("ArrotondaSD")
            Me.wParametriBilancio.Param(10) = rows(ciclo)("DecimaliContoSD")
            Me.wParametriBilancio.Param(11) = rows(ciclo)("DecimaliSottocontoSD")
            Me.wParametriBilancio.Param(12) = rows(ciclo)("Intercompany")
            Me.wParametriBilancio.Param(13) = rows(ciclo)("SommaIntercompany")
            Me.wParametriBilancio.Param(14) = rows(ciclo)("TabellaGlobale")
            ' Slots 15 and 16 take the key values the row was loaded with, not the edited ones.
            Me.wParametriBilancio.Param(15) = rows(ciclo)("ParametriBilancioID", DataRowVersion.Original)
            Me.wParametriBilancio.Param(16) = rows(ciclo)("AziendaID", DataRowVersion.Original)
            ' A modified row whose company had no parameters row needs an insert, not an update.
            If rows(ciclo)("ThereIsRecord") Is DBNull.Value Then
                Me.wParametriBilancio.ExecDirectCommand(AvaiableOperationType.DB_INSERT)
                ' Marking the row as existing means a later edit in the same session goes through
                ' DB_UPDATE.
                rows(ciclo)("ThereIsRecord") = rows(ciclo)("AziendaID")
            Else
                Me.wParametriBilancio.ExecDirectCommand(AvaiableOperationType.DB_UPDATE)
            End If
            ' AcceptChanges clears the row state so that a later Update does not send the same row
            ' again.
            rows(ciclo).AcceptChanges()

        Next

        rows = Me.SelectRowChanged(DataRowState.Deleted)
        For ciclo = 0 To rows.GetUpperBound(0)
            ' A deleted row can only be read through its Original version; reading the current
            ' version would throw.
            Me.wParametriBilancio.Param(0) = rows(ciclo)("ParametriBilancioID", DataRowVersion.Original)
            Me.wParametriBilancio.Param(1) = rows(ciclo)("AziendaID", DataRowVersion.Original)
            Me.wParametriBilancio.ExecDirectCommand(AvaiableOperationType.DB_DELETE)
            rows(ciclo).AcceptChanges()
        Next

        ' Added rows have no earlier database row, so they always insert and leave slots 15 and 16
        ' unset.
        rows = Me.SelectRowChanged(DataRowState.Added)
        For ciclo = 0 To rows.GetUpperBound(0)
            Me.wParametriBilancio.Param(0) = rows(ciclo)("ParametriBilancioID")
            Me.wParametriBilancio.Param(1) = rows(ciclo)("AziendaID")
            Me.wParametriBilancio.Param(2) = rows(ciclo)("Descrizione")
            Me.wParametriBilancio.Param(3) = rows(ciclo)("StrutturaBilancio")
            Me.wParametriBilancio.Param(4) = rows(ciclo)("PrimaDivisa")
            Me.wParametriBilancio.Param(5) = rows(ciclo)("ArrotondaPD")
            Me.wParametriBilancio.Param(6) = rows(ciclo)("DecimaliContoPD")
            Me.wParametriBilancio.Param(7) = rows(ciclo)("DecimaliSottocontoPD")
            Me.wParametriBilancio.Param(8) = rows(ciclo)("SecondaDivisa")
            Me.wParametriBilancio.Param(9) = rows(ciclo)("ArrotondaSD")
            Me.wParametriBilancio.Param(10) = rows(ciclo)("DecimaliContoSD")
            Me.wParametriBilancio.Param(11) = rows(ciclo)("DecimaliSottocontoSD")
            Me.wParametriBilancio.Param(12) = rows(ciclo)("Intercompany")
            Me.wParametriBilancio.Param(13) = rows(ciclo)("SommaIntercompany")
            Me.wParametriBilancio.Param(14) = rows(ciclo)("TabellaGlobale")
            Me.wParametriBilancio.ExecDirectCommand(AvaiableOperationType.DB_INSERT)
            rows(ciclo)("ThereIsRecord") = rows(ciclo)("AziendaID")
            rows(ciclo).AcceptChanges()
        Next


    End Function

    Public Overrides Function Validating() As Object
        Dim ReturnValue As Object
        ReturnValue = False
        ' Missing required fields are checked first, so a record that lacks SecondaDivisa and also
        ' has 7 decimals reports ErrorCode 1.
        If Me.Item("StrutturaBilancio") Is DBNull.Value Or Me.Item("PrimaDivisa") Is DBNull.Value Or Me.Item("SecondaDivisa") Is DBNull.Value Then
            Me.ErrorCode = 1

        ElseIf Me.Item("DecimaliContoPD") > 5 Or Me.Item("DecimaliContoPD") < 0 Then 'Il numero di decimali non può essere maggiore di 5
            ' For example, DecimaliContoPD = 6 sets ErrorCode 2 and returns False; the values 0 to
            ' 5 are accepted.
            Me.ErrorCode = 2

        ElseIf Me.Item("DecimaliContoSD") > 5 Or Me.Item("DecimaliContoSD") < 0 Then 'Il numero di decimali non può essere maggiore di 5
            Me.ErrorCode = 2

        ElseIf Me.Item("DecimaliSottocontoPD") > 5 Or Me.Item("DecimaliSottocontoPD") < 0 Then 'Il numero di decimali non può essere maggiore di 5
            Me.ErrorCode = 2

        ElseIf Me.Item("DecimaliSottocontoSD") > 5 Or Me.Item("DecimaliSottocontoSD") < 0 Then 'Il numero di decimali non può essere maggiore di 5
            Me.ErrorCode = 2

        Else
            ' ErrorCode 0 together with True is the only success result.
            Me.ErrorCode = 0
            ReturnValue = True
        End If
        Return ReturnValue
    End Function


End Class
End Namespace
