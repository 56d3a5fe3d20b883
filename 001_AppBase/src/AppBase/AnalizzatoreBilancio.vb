' AnalizzatoreBilancio extends the base expression evaluator with balance-sheet functions that
' read values from tables bound by the caller. Before evaluating, the caller must set
' BilanciFormule, RigheConti, RigheSottoConti, CodiceBilancio and FieldName. CONTO and SOTTOCONTO
' first look for a stored formula for the account; if one exists it is evaluated recursively, so a
' formula can refer to other accounts. Otherwise the FieldName column of the matching row is
' returned. BILANCIO instead queries the rows of another balance directly, and SEPOSITIVO and
' SENEGATIVO clamp a value to one sign.
Namespace AppBase
'@Description Gestisce l'analisi di un bilancio
Public Class AnalizzatoreBilancio
    Inherits AppObject.Analizzatore
    Public BilanciFormule As AppDBBaseClass.BilanciFormule
    Public RigheConti As Object
    Public RigheSottoConti As Object
    Public CodiceBilancio As Integer
    Public FieldName As String
    Public UsaValoriContoManuali As Boolean = False
    Private AppEnv As AppObject.AppEnv

    ''' <summary>
    ''' Formula text is parsed with the currency decimal separator of the current culture, so a
    ''' formula such as 1,5 parses as a number only where the comma is that separator.
    ''' </summary>
    Sub New(ByVal CurrAppEnv As AppObject.AppEnv)
        MyBase.New(CurrAppEnv)
        MyBase.DecimalSeparator = System.Windows.Forms.Application.CurrentCulture.NumberFormat.CurrencyDecimalSeparator
        AppEnv = CurrAppEnv
    End Sub

    ''' <summary>
    ''' Each argument is read by dropping the first character of the remaining expression (the
    ''' opening bracket or separator) and then parsing the next value from the shortened text with
    ''' Analizza.
    ''' </summary>
    Protected Overrides Function CustomFunction(ByRef curr_token As AppObject.Analizzatore.Token, ByRef Expression As String) As Object
        Dim Ris
        Select Case UCase(curr_token.token_item)
            Case "CONTO"
                Dim Args(1)
                ' The formula key is bilancio, conto, sottoconto and formula type; CONTO always
                ' uses sottoconto "000", which marks the account row itself.
                Dim Parametri(3)
                Expression = Expression.Remove(0, 1)
                Dim Conto As String = Analizza(Expression)
                Parametri(0) = Me.CodiceBilancio
                Parametri(1) = Conto
                Parametri(2) = "000"
                Parametri(3) = AppDBBaseClass.BilanciFormule.TipoFormula.Conto
                Me.BilanciFormule.SeekRow(Parametri)
                ' With no formula, the value comes from the account row bound to the grid.
                If BilanciFormule.GetCurrentRow() Is Nothing Then
                    Args(0) = Conto
                    Args(1) = "000"
                    Me.RigheConti.SeekRow(Args)
                    If Not Me.RigheConti.GetCurrentRow Is Nothing Then
                        'Non vi è nessuna formula quindi pongo la cella della grid uguale alla cella della tabella agganciata alla grid da cui la formula è stata reperita
                        Ris = Me.RigheConti.Item(FieldName)
                        Return Ris
                    End If
                Else
                    ' When manual values are allowed, a nonzero, non-null adjustment column wins
                    ' over the formula; for example, with FieldName "Importo" a RettificaImporto
                    ' of 10 returns the stored Importo rather than recomputing it.
                    If UsaValoriContoManuali Then
                        Args(0) = Conto
                        Args(1) = "000"
                        Me.RigheConti.SeekRow(Args)
                        If Not Me.RigheConti.GetCurrentRow Is Nothing Then
                            If Me.RigheConti.Item("Rettifica" & FieldName) IsNot DBNull.Value AndAlso Me.RigheConti.Item("Rettifica" & FieldName) <> 0 Then
                                Ris = Me.RigheConti.Item(FieldName)
                                Return Ris
                            Else
                                ' The formula is copied to a local before evaluation, because
                                ' nested CONTO or SOTTOCONTO calls seek BilanciFormule again and
                                ' move its current row.
                                Dim ParamStr As String = Me.BilanciFormule.Item("Formula")
                                Ris = MyBase.Analizza(ParamStr)
                                Return Ris
                            End If
                        End If
                    Else
                        Dim ParamStr As String = Me.BilanciFormule.Item("Formula")
                        Ris = MyBase.Analizza(ParamStr)
                        Return Ris
                    End If
                End If
            ' Same lookup as CONTO with an explicit sottoconto, but there is no manual-adjustment
            ' check and the row is read from RigheSottoConti.
            Case "SOTTOCONTO"
                Dim Args(1)
                Dim Parametri(3)
                Expression = Expression.Remove(0, 1)
                Dim Conto As String = Analizza(Expression)
                Expression = Expression.Remove(0, 1)
                Dim Sottoconto As String = Analizza(Expression)
                Parametri(0) = Me.CodiceBilancio
                Parametri(1) = Conto
                Parametri(2) = Sottoconto
                Parametri(3) = AppDBBaseClass.BilanciFormule.TipoFormula.Conto
                Me.BilanciFormule.SeekRow(Parametri)
                If BilanciFormule.GetCurrentRow Is Nothing Then
                    Args(0) = Conto
                    Args(1) = Sottoconto
                    Me.RigheSottoConti.SeekRow(Args)
                    If Not Me.RigheSottoConti.GetCurrentRow Is Nothing Then
                        Ris = Me.RigheSottoConti.Item(FieldName)
                        Return Ris
                    End If
                Else
                    Dim ParamStr As String = Me.BilanciFormule.Item("Formula")
                    Ris = MyBase.Analizza(ParamStr)
                    Return Ris
                End If
            Case "SEPOSITIVO"
                Dim Val As String
                Dim Param As String
                Expression = Expression.Remove(0, 1)
                ' get_param isolates the single argument, and livello1 evaluates it starting from
                ' its first token.
                Param = get_param(Expression)
                Val = livello1(get_token(Param), Param)
                If IsNumeric(Val) Then
                    ' A value of 7 returns 7 and -3 returns 0; non-numeric results set
                    ' TYPE_MISMATCH instead.
                    Return IIf(Val > 0, Val, 0)
                Else
                    prvErrore = AppObject.Analizzatore.ErrorType.TYPE_MISMATCH
                End If
            Case "SENEGATIVO"
                Dim Val As String
                Dim Param As String
                Expression = Expression.Remove(0, 1)
                Param = get_param(Expression)
                Val = livello1(get_token(Param), Param)
                If IsNumeric(Val) Then
                    ' Mirror of SEPOSITIVO: -3 returns -3 and 7 returns 0.
                    Return IIf(Val < 0, Val, 0)
                Else
                    prvErrore = AppObject.Analizzatore.ErrorType.TYPE_MISMATCH
                End If
            ' Arguments are the balance ID, account, sub-account and a flag choosing the opening
            ' or closing amount, read in that order.
            Case "BILANCIO"
                Dim fRigheBilancio As AppDBBaseClass.BilanciRighe
                Dim CodBilancio As Integer
                Dim CodConto As String
                Dim Sottoconto As String
                Dim IsSaldoDiChiusura As Integer
                'Primo parametro: Codice del bilancio
                Expression = Expression.Remove(0, 1)
                CodBilancio = Analizza(Expression)
                'Secondo parametro: ID Conto
                Expression = Expression.Remove(0, 1)
                CodConto = Analizza(Expression)
                'Terzo parametro: ID Sottoconto
                Expression = Expression.Remove(0, 1)
                Sottoconto = Analizza(Expression)
                Expression = Expression.Remove(0, 1)
                IsSaldoDiChiusura = Analizza(Expression)

                'Recupero il saldo dal bilancio in oggetto
                fRigheBilancio = New AppDBBaseClass.BilanciRighe(AppEnv.EnvConnLocal.Conn, "AnalizzatoreBilanciRighe")
                ' Single quotes are doubled so that account codes containing an apostrophe stay
                ' inside their SQL string literal.
                fRigheBilancio.WhereString = "BilancioID=" & CodBilancio.ToString & " And Conto='" & Replace(CodConto, "'", "''") & "' And Sottoconto='" & Replace(Sottoconto, "'", "''") & "'"
                fRigheBilancio.GetTable()
                If Not fRigheBilancio.NoMoreRows Then
                    ' A flag of 0 returns Importo; any other value, such as 1, returns ImportoSD.
                    Return fRigheBilancio.Item(IIf(IsSaldoDiChiusura = 0, "Importo", "ImportoSD"))
                End If

            Case Else
                MyBase.CustomFunction(curr_token, Expression)
        End Select

    End Function

End Class
End Namespace
