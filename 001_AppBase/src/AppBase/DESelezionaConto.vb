' Builds the query for the account rows of one balance or one structure. Each row is joined with
' its description in a given translation and with any account-type formula, and the rows are
' filtered to header accounts, sub-accounts or both. The constructors only set the FROM, WHERE,
' field, key and order strings and the two positional parameters on the base table; the rows are
' read later through GetDataTable. The two seven-argument overloads narrow the rows in different
' ways: one by a single account-type text, the other by a comma list of parameter numbers that
' FilroSwitch turns into SQL.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports AppDb

Namespace AppBase
Public Class DESelezionaConto
    Inherits AppDbTable

    ''' <summary>
    ''' Conto selects header rows, the ones whose Sottoconto is '000', and SottoConto selects every
    ''' other row. Any other value cast to this enum keeps all rows of the balance.
    ''' </summary>
    Public Enum TipoConto
        Conto = 0
        SottoConto = 1
    End Enum

    Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal CodiceBilancio As Integer, ByVal CodTraduzione As Integer, ByVal TipoConto As TipoConto)
        ' Reads balance rows, not structure rows, and applies no account-type filter.
        Me.new(DataAdapterConn, Name, False, CodiceBilancio, CodTraduzione, TipoConto, Nothing)

    End Sub
    Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal Struttura As Boolean, ByVal Codice As Integer, ByVal CodTraduzione As Integer, ByVal TipoConto As TipoConto)
        ' Works like the first overload but lets the caller choose structure rows.
        Me.new(DataAdapterConn, Name, Struttura, Codice, CodTraduzione, TipoConto, Nothing)

    End Sub

    Public Function GetDataTable() As DataTable
        Return MyBase.GetIntDataTable
    End Function

    ''' <summary>
    ''' When Struttura is True, this reads StruttureRighe keyed by Codice instead of BilanciRighe
    ''' keyed by BilancioID. Both branches emit the same column names, so callers do not need to
    ''' know which source was used.
    ''' </summary>
    Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal Struttura As Boolean, ByVal Codice As Integer, ByVal CodTraduzione As Integer, ByVal TipoConto As TipoConto, ByVal TipoContoParametro As String)

        MyBase.New(DataAdapterConn, Name)

        If Not Struttura Then
            ' The translation subquery holds the first ? and the WHERE string holds the second, so
            ' Param(0) must be CodTraduzione and Param(1) the balance id. ThereIsTrad and
            ' ThereIsFor come back Null when no translation or formula row matches.
            Me.FromString = "((BilanciRighe BR LEFT OUTER JOIN  (SELECT * FROM BilanciTraduzioni WHERE CodTraduzione = ?) BT ON (BR.BilancioID=BT.BilancioID AND BR.Conto=BT.Conto AND BR.SottoConto=BT.SottoConto)) LEFT OUTER JOIN (SELECT * FROM BilanciFormule WHERE Tipo = " & CType(AppDBBaseClass.BilanciFormule.TipoFormula.Conto, Integer) & ") BF ON (BR.BilancioID=BF.BilancioID AND BR.Conto=BF.Conto AND BR.SottoConto=BF.SottoConto))"

            MyBase.KeyFieldsList = "Conto,Sottoconto"
            MyBase.FieldsNameList = "BR.BilancioID AS BilancioID,BR.Conto AS Conto,BR.Sottoconto AS Sottoconto,BT.Descrizione AS Descrizione,CodTraduzione,TipoConto,Parametro,Importo,Cambio,ImportoSD,Decimali,DecimaliSD,Escludi,Rettifiche,Somma,CodStile,ContoEsterno,ColonnaStampa,GruppoStampa,Formula,BT.BilancioID AS ThereIsTrad,BF.BilancioID AS ThereIsFor"

            If TipoConto = TipoConto.Conto Then
                MyBase.WhereString = "BR.BilancioID=? AND BR.Sottoconto='000'"
            ElseIf TipoConto = TipoConto.SottoConto Then
                MyBase.WhereString = "BR.BilancioID=? AND BR.Sottoconto<>'000'"
            Else
                MyBase.WhereString = "BR.BilancioID=?"
            End If

            If TipoContoParametro IsNot Nothing Then
                ' Single quotes in the value are doubled so the text stays inside the SQL string
                ' literal; for example, O'X becomes 'O''X'.
                MyBase.WhereString = MyBase.WhereString + " And BR.TipoConto='" + Replace(TipoContoParametro, "'", "''") + "'"
            End If

            MyBase.OrderFieldsList = "Conto,Sottoconto"

            Me.Param(0) = CodTraduzione
            MyBase.Param(1) = Codice

        Else
            Me.FromString = "((StruttureRighe BR LEFT OUTER JOIN  (SELECT * FROM StruttureRigheTrad WHERE CodTraduzione = ?) BT ON (BR.Codice=BT.Codice AND BR.Conto=BT.Conto AND BR.SottoConto=BT.SottoConto)) LEFT OUTER JOIN (SELECT * FROM StruttureRigheForm WHERE Tipo = " & CType(AppDBBaseClass.BilanciFormule.TipoFormula.Conto, Integer) & ") BF ON (BR.Codice=BF.Codice AND BR.Conto=BF.Conto AND BR.SottoConto=BF.SottoConto))"
            MyBase.KeyFieldsList = "Conto,Sottoconto"
            ' Structure rows carry no amounts, so Importo, Cambio and ImportoSD are selected as
            ' the constant 0 to keep the same columns as the balance branch.
            MyBase.FieldsNameList = "BR.Codice AS BilancioID,BR.Conto AS Conto,BR.Sottoconto AS Sottoconto,BT.Descrizione AS Descrizione,CodTraduzione,TipoConto,Parametro,0 AS Importo,0 AS Cambio,0 AS ImportoSD,Decimali,DecimaliSD,Escludi,Rettifiche,Somma,CodStile,ContoEsterno,ColonnaStampa,GruppoStampa,Formula,BT.Codice AS ThereIsTrad,BF.Codice AS ThereIsFor"
            If TipoConto = TipoConto.Conto Then
                MyBase.WhereString = "BR.Codice=? AND BR.Sottoconto='000'"
            ElseIf TipoConto = TipoConto.SottoConto Then
                MyBase.WhereString = "BR.Codice=? AND BR.Sottoconto<>'000'"
            Else
                MyBase.WhereString = "BR.Codice=?"
            End If
            If TipoContoParametro IsNot Nothing Then
                MyBase.WhereString = MyBase.WhereString + " And BR.TipoConto='" + Replace(TipoContoParametro, "'", "''") + "'"
            End If
            MyBase.OrderFieldsList = "Conto,Sottoconto"

            Me.Param(0) = CodTraduzione
            MyBase.Param(1) = Codice

        End If
    End Sub

    ''' <summary>
    ''' Differs from the overload above in argument order and in filtering on Parametro numbers
    ''' instead of TipoConto text. An empty SwitchParametro means no parameter filter at all.
    ''' </summary>
    Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal Struttura As Boolean, ByVal Codice As Integer, ByVal CodTraduzione As Integer, ByVal SwitchParametro As String, ByVal TipoConto As TipoConto)
        MyBase.New(DataAdapterConn, Name)

        If Not Struttura Then
            Me.FromString = "((BilanciRighe BR LEFT OUTER JOIN  (SELECT * FROM BilanciTraduzioni WHERE CodTraduzione = ?) BT ON (BR.BilancioID=BT.BilancioID AND BR.Conto=BT.Conto AND BR.SottoConto=BT.SottoConto)) LEFT OUTER JOIN (SELECT * FROM BilanciFormule WHERE Tipo = " & CType(AppDBBaseClass.BilanciFormule.TipoFormula.Conto, Integer) & ") BF ON (BR.BilancioID=BF.BilancioID AND BR.Conto=BF.Conto AND BR.SottoConto=BF.SottoConto))"

            MyBase.FieldsNameList = "BR.BilancioID AS BilancioID,BR.Conto AS Conto,BR.Sottoconto AS Sottoconto,BT.Descrizione AS Descrizione,CodTraduzione,TipoConto,Parametro,Importo,Cambio,ImportoSD,Decimali,DecimaliSD,Escludi,Rettifiche,Somma,CodStile,ContoEsterno,ColonnaStampa,GruppoStampa,Formula,BT.BilancioID AS ThereIsTrad,BF.BilancioID AS ThereIsFor"
            MyBase.KeyFieldsList = "Conto,Sottoconto"

            ' With a parameter list, a Conto header is kept when some row of the same balance with
            ' that Conto carries one of the listed parameters. A SottoConto row is kept only if it
            ' carries one itself.
            If Not SwitchParametro = "" Then

                If TipoConto = TipoConto.Conto Then
                    ' With the list "3,17", the subquery condition becomes Parametro = 3 OR
                    ' Parametro = 17. If TipoConto is neither Conto nor SottoConto, the list is
                    ' ignored and every row of the balance is kept.
                    MyBase.WhereString = "BR.BilancioID=?  AND (BR.Conto IN (SELECT Conto FROM BilanciRighe WHERE BilancioID = BR.BilancioID AND (" & FilroSwitch(SwitchParametro) & "))) AND (BR.SottoConto = '000')"
                ElseIf TipoConto = TipoConto.SottoConto Then
                    MyBase.WhereString = "BR.BilancioID=?  AND (" & FilroSwitch(SwitchParametro) & ") AND BR.SottoConto <> '000'"
                Else
                    MyBase.WhereString = "BR.BilancioID=?"
                End If

            Else

                If TipoConto = TipoConto.Conto Then
                    MyBase.WhereString = "BR.BilancioID=?  AND BR.SottoConto='000'"
                ElseIf TipoConto = TipoConto.SottoConto Then
                    MyBase.WhereString = "BR.BilancioID=?  AND BR.SottoConto<>'000'"
                Else
                    MyBase.WhereString = "BR.BilancioID=?"
                End If

            End If

            MyBase.OrderFieldsList = "Conto,Sottoconto"

            Me.Param(0) = CodTraduzione
            MyBase.Param(1) = Codice

        Else
            Me.FromString = "((StruttureRighe BR LEFT OUTER JOIN  (SELECT * FROM StruttureRigheTrad WHERE CodTraduzione = ?) BT ON (BR.Codice=BT.Codice AND BR.Conto=BT.Conto AND BR.SottoConto=BT.SottoConto)) LEFT OUTER JOIN (SELECT * FROM StruttureRigheForm WHERE Tipo = " & CType(AppDBBaseClass.BilanciFormule.TipoFormula.Conto, Integer) & ") BF ON (BR.Codice=BF.Codice AND BR.Conto=BF.Conto AND BR.SottoConto=BF.SottoConto))"
            MyBase.FieldsNameList = "BR.Codice AS BilancioID,BR.Conto AS Conto,BR.Sottoconto AS Sottoconto,BT.Descrizione AS Descrizione,CodTraduzione,TipoConto,Parametro,0 AS Importo,0 AS Cambio,0 AS ImportoSD,Decimali,DecimaliSD,Escludi,Rettifiche,Somma,CodStile,ContoEsterno,ColonnaStampa,GruppoStampa,Formula,BT.Codice AS ThereIsTrad,BF.Codice AS ThereIsFor"
            MyBase.KeyFieldsList = "Conto,Sottoconto"

            If Not SwitchParametro = "" Then

                If TipoConto = TipoConto.Conto Then
                    ' Follows the same rules as the balance branch, with the correlation made on
                    ' Codice within StruttureRighe.
                    MyBase.WhereString = "BR.Codice=?  AND (BR.Conto IN (SELECT Conto FROM StruttureRighe WHERE Codice = BR.Codice AND (" & FilroSwitch(SwitchParametro) & "))) AND (BR.SottoConto = '000')"
                ElseIf TipoConto = TipoConto.SottoConto Then
                    MyBase.WhereString = "BR.Codice=?  AND (" & FilroSwitch(SwitchParametro) & ") AND BR.SottoConto <> '000'"
                Else
                    MyBase.WhereString = "BR.Codice=?"
                End If

            Else

                If TipoConto = TipoConto.Conto Then
                    MyBase.WhereString = "BR.Codice=?  AND BR.SottoConto='000'"
                ElseIf TipoConto = TipoConto.SottoConto Then
                    MyBase.WhereString = "BR.Codice=?  AND BR.SottoConto<>'000'"
                Else
                    MyBase.WhereString = "BR.Codice=?"
                End If

            End If

            MyBase.OrderFieldsList = "Conto,Sottoconto"

            Me.Param(0) = CodTraduzione
            MyBase.Param(1) = Codice

        End If

    End Sub

    ''' <summary>
    ''' Builds an OR chain of Parametro tests from a comma list. Each item goes through Val and
    ''' CLng, so only its numeric value reaches the SQL: "3, 17" gives "Parametro = 3 OR Parametro =
    ''' 17", a non-numeric item such as "x" gives "Parametro = 0", and "2.5" becomes 2 under CLng's
    ''' round-to-even rule.
    ''' </summary>
    Private Function FilroSwitch(ByVal SwitchParametro As String) As String
        Dim Parametri() As String
        Dim i As Integer

        Parametri = Split(SwitchParametro, ",")

        For i = 0 To Parametri.Length - 1
            ' The return variable starts as Nothing, which VB compares equal to "", so the first
            ' item gets no leading OR.
            FilroSwitch += IIf(FilroSwitch = "", "Parametro = ", " OR Parametro = ") + CStr(CLng(Val(Parametri(i))))
        Next
    End Function

End Class
End Namespace
