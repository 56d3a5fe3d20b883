' Manages adjustment headers, either for one balance or in general, and recomputes the four effect
' totals of the current header from its lines. CalcoloTotali loads every RettificheRighe row of
' the header's BilancioID and sums them by account type for the given adjustment number. It then
' writes the results into the current row and saves them through the base Update.
Imports AppDb

Public Class RettificheTeste
    Inherits AppDbTable

    ''' <summary>
    ''' Connection reused by CalcoloTotali to open the lines table.
    ''' </summary>
    Private _DataAdapterConn As AppDbConnection

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, _
            ByVal BilancioID As Integer)
        MyBase.New(DataAdapterConn, Name)

        ' Imposta parametri specifici della classe
        MyBase.FromString = "RettificheTeste"
        KeyFieldsList = "BilancioID,Numero"
        FieldsNameList = "BilancioID,Numero,Tipo,Descrizione,TotaleDare,TotaleAvere," & _
                            "EffettoSuPN,EffettoSuU,EffettoSuPNTotale,EffettoSuUTotale,Abilita,Note"

        WhereString = "BilancioID = ?"
        Param(0) = BilancioID
        ' Ottiene solo la struttura della tabella
        MyBase.GetTableSchema()

        _DataAdapterConn = DataAdapterConn
    End Sub

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)

        ' Imposta parametri specifici della classe
        MyBase.FromString = "RettificheTeste"
        KeyFieldsList = "BilancioID,Numero"
        FieldsNameList = "BilancioID,Numero,Tipo,Descrizione,TotaleDare,TotaleAvere," & _
                            "EffettoSuPN,EffettoSuU,EffettoSuPNTotale,EffettoSuUTotale,Abilita,Note"

        ' Ottiene solo la struttura della tabella
        MyBase.GetTableSchema()

        _DataAdapterConn = DataAdapterConn
    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

    ''' <summary>
    ''' Saves only when Validating returns True, which this class always does.
    ''' </summary>
    Public Function Update()

        If Validating() Then
            MyBase.Update()
        End If
    End Function

    Public Function GetDataTable() As DataTable

        Return Me.GetIntDataTable()

    End Function

    Public Sub GetTableSchema()

        MyBase.GetTableSchema()

    End Sub

    Public Overrides Function Validating()
        Return True
    End Function

    ''' <summary>
    ''' Rettifica is appended to each filter text as is, so it must be a literal the filter can
    ''' compare with Numero, such as "3". When there is no current row, nothing is computed or
    ''' saved.
    ''' </summary>
    Public Sub CalcoloTotali(ByVal Rettifica As String)
        Dim RighEffSuPN As RettificheRighe
        Dim EffettoSuPNTotale As Decimal, EffettoSuPN As Decimal, _
            EffettoSuUTotale As Decimal, EffettoSuU As Decimal

        If GetCurrentRow() Is Nothing Then
            Exit Sub
        End If

        ' Lines are loaded for the whole balance, and each sum below then restricts them to Numero
        ' = Rettifica.
        RighEffSuPN = New RettificheRighe(_DataAdapterConn, "RigheRettificate", Item("BilancioID"))

        EffettoSuPNTotale = 0
        EffettoSuUTotale = 0
        EffettoSuPN = 0
        EffettoSuU = 0

        RighEffSuPN.GetTable()
        ' With no lines, all four effects stay 0 and are still written and saved.
        If RighEffSuPN.RecordCount > 0 Then
            Dim TotMovimDarePNTotale As Decimal, _
                TotMovimAverePNTotale As Decimal, _
                TotMovimDarePN As Decimal, _
                TotMovimAvere As Decimal, _
                TotMovimDare As Decimal, _
                TotMovimAVe3 As Decimal, _
                TotMovimDare3 As Decimal, _
                TotMovimAVeU As Decimal, _
                TotMovimAVe4 As Decimal, _
                TotMovimDare4 As Decimal, _
                TotMovimAVe5 As Decimal, _
                TotMovimDare5 As Decimal

            TotMovimDarePNTotale = 0 : TotMovimAverePNTotale = 0
            TotMovimDarePN = 0 : TotMovimAvere = 0
            TotMovimDare = 0
            TotMovimAVe3 = 0 : TotMovimDare3 = 0
            TotMovimAVeU = 0
            TotMovimAVe4 = 0 : TotMovimDare4 = 0
            TotMovimAVe5 = 0 : TotMovimDare5 = 0

            ' Effetto su PN
            TotMovimDarePNTotale = RighEffSuPN.GetTotaleDare _
                ("(TipoConto = 'A' OR TipoConto = 'P' OR TipoConto = 'N') AND Numero = " & Rettifica)
            TotMovimAverePNTotale = RighEffSuPN.GetTotaleAvere _
                ("(TipoConto = 'A' OR TipoConto = 'P' OR TipoConto = 'N') AND Numero = " & Rettifica)

            ' Subtracting the net of N lines with Escludi = 'F' leaves in EffettoSuPN any N line
            ' marked otherwise or left null.
            TotMovimDarePN = RighEffSuPN.GetTotaleDare _
                               ("(TipoConto = 'N' AND Escludi = 'F') AND Numero = " & Rettifica)
            TotMovimAvere = RighEffSuPN.GetTotaleAvere _
                ("(TipoConto = 'N' AND Escludi = 'F') AND Numero = " & Rettifica)

            TotMovimDare = RighEffSuPN.GetTotaleDare _
                ("TipoConto = 'N' AND Numero = " & Rettifica)
            TotMovimAVe3 = RighEffSuPN.GetTotaleAvere _
                ("TipoConto = 'N' AND Numero = " & Rettifica)
            ' Effetto su U
            TotMovimDare3 = RighEffSuPN.GetTotaleDare _
                ("(TipoConto = 'C' OR TipoConto = 'R') AND Escludi = 'F' AND Numero = " & Rettifica)
            TotMovimAVeU = RighEffSuPN.GetTotaleAvere _
                ("(TipoConto = 'C' OR TipoConto = 'R') AND Escludi = 'F' AND Numero = " & Rettifica)

            TotMovimDare4 = RighEffSuPN.GetTotaleDare _
                                ("(TipoConto = 'C' OR TipoConto = 'R') AND Numero = " & Rettifica)
            TotMovimAVe4 = RighEffSuPN.GetTotaleAvere _
                ("(TipoConto = 'C' OR TipoConto = 'R') AND Numero = " & Rettifica)

            TotMovimDare5 = RighEffSuPN.GetTotaleDare("Numero = " & Rettifica)
            TotMovimAVe5 = RighEffSuPN.GetTotaleAvere("Numero = " & Rettifica)


            ' The N-type net cancels out of the combined A, P and N net, leaving only A and P. For
            ' example, Dare 100 on A, Avere 40 on P and Dare 30 on N give (130 - 40) - 30 = 60.
            EffettoSuPNTotale = (TotMovimDarePNTotale - TotMovimAverePNTotale) - _
                                    (TotMovimDare - TotMovimAVe3)
            ' Both U effects are Avere minus Dare over C and R lines. The total counts only lines
            ' with Escludi = 'F', while EffettoSuU counts all of them.
            EffettoSuUTotale = TotMovimAVeU - TotMovimDare3
            EffettoSuPN = (TotMovimDarePNTotale - TotMovimAverePNTotale) - _
                                    (TotMovimDarePN - TotMovimAvere)
            EffettoSuU = TotMovimAVe4 - TotMovimDare4

        End If
        ' Writes into the current row, then calls the base Update directly instead of this class's
        ' Validating-gated Update.
        Item("EffettoSuPNTotale") = EffettoSuPNTotale
        Item("EffettoSuUTotale") = EffettoSuUTotale
        Item("EffettoSuPN") = EffettoSuPN
        Item("EffettoSuU") = EffettoSuU

        ' Aggiorna sul database
        MyBase.Update()

    End Sub

End Class
