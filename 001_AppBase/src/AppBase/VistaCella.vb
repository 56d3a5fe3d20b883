' Evaluates the cells of a table, each held as a DataRow, and produces their display text. The
' AnalizzatoreTabelle passed to the constructor does all formula evaluation. Before each Analizza
' call its CurrCell is set to the row, and its TipoImporto is switched to SECONDA_DIVISA around
' second-currency evaluations and set back to PRIMA_DIVISA afterwards. CalcolaCella writes
' computed values into PValore1, PValore2 or Contenuto, and AggiornaVistaCella formats those
' columns, calling CalcolaCella first when asked. ControllaCella compares the computed values with
' a check formula within a tolerance, and the analyzer's error state is reset after each display.
Option Explicit On 
Imports AppDBBaseClass
Imports VB = Microsoft.VisualBasic

Namespace AppBase
Public Class VistaCella

    ''' <summary>
    ''' Results of ControllaCella. ENTRAMBE_DIVISE is reached only when the first-currency check
    ''' fails and then the second one fails too. VALUTAZIONE_FORMULA is returned for any exception
    ''' during the check.
    ''' </summary>
    Public Enum ErroreFormulaControllo
        NESSUNO = 0
        PRIMA_DIVISA = 1
        SECONDA_DIVISA = 2
        ENTRAMBE_DIVISE = 3
        VALUTAZIONE_FORMULA = 4
    End Enum

    
    ''' <summary>
    ''' Shared analyzer whose CurrCell, TipoImporto and error state this class changes on every
    ''' evaluation.
    ''' </summary>
    Private prvAnaliz As AnalizzatoreTabelle
    Private wRighe As AppDBBaseClass.TabelleRigheCol
    Private wCol As AppDBBaseClass.TabelleRigheCol
    Private prvAppEnv As AppObject.AppEnv
    ''' <summary>
    ''' Chooses whether AggiornaVistaCella formats PValore1 or PValore2 for amount cells. It is
    ''' separate from the analyzer's own TipoImporto.
    ''' </summary>
    Private prvTipoImporto As AppObject.Analizzatore.TipiImporto

    '******************************************************************
    'Ver: 2.00.01 del 08.11.2007
    '******************************************************************
    Public Sub New(ByRef AppEnv As AppObject.AppEnv, ByRef Analizzatore As AnalizzatoreTabelle, ByRef prvRighe As AppDBBaseClass.TabelleRigheCol, ByRef prvCol As AppDBBaseClass.TabelleRigheCol)
        prvAnaliz = Analizzatore
        wRighe = prvRighe
        wCol = prvCol
        prvAppEnv = AppEnv
    End Sub

    '******************************************************************
    'Ver: 2.00.01 del 08.11.2007
    'Restituisce/Imposta il tipo di importo da utilizzare per il calcolo
    'Es: TIPO_IMPORTO_PRIMA_DIVISA o TIPO_IMPORTO_SECONDA_DIVISA
    '******************************************************************
    Public Property TipoImporto() As AppObject.Analizzatore.TipiImporto
        Get
            Return prvTipoImporto
        End Get
        Set(ByVal Value As AppObject.Analizzatore.TipiImporto)
            prvTipoImporto = Value
        End Set
    End Property

    '******************************************************************
    'Ver: 1.00.09 del 10.09.2005
    'Valuzta la cella e restituisce il risultato dell'analisi tabelle
    '******************************************************************
    Public Function AggiornaVistaCella(ByRef Cella As DataRow, ByVal RiduzioneCifre As Integer, ByVal CalcolaCelle As Boolean) As String
        Dim str As String
        Dim strFormula As String

        ' Any exception raised while recomputing becomes the display text "#Error", and no
        ' formatting is done.
        If CalcolaCelle Then
            Try
                CalcolaCella(Cella, RiduzioneCifre)

            Catch Err As Exception
                Return "#Error"
            End Try
        End If
        If prvAnaliz.Errore = AppObject.Analizzatore.ErrorType.NO_ERROR Then
            prvAnaliz.SetError(AppObject.Analizzatore.ErrorType.NO_ERROR)
        End If
        If prvAnaliz.Errore = AppObject.Analizzatore.ErrorType.NO_ERROR Then
            ' TipoContenuto 1 shows Contenuto as text, 2 shows PValore1 as text and 3 shows an
            ' amount formatted with FormatoValuta. Any other type leaves str unassigned, so
            ' Nothing is returned.
            Select Case Cella("TipoContenuto")
                '*** cella str
                Case 1
                    str = IIf(IsDBNull(Cella("Contenuto")), "", Cella("Contenuto"))
                    '*** cella formula - txt
                Case 2
                    str = Cella("PValore1").ToString
                    '*** cella formula - imp
                Case 3
                    ' Any TipoImporto other than PRIMA_DIVISA shows the second-currency value.
                    If prvTipoImporto = AppObject.Analizzatore.TipiImporto.PRIMA_DIVISA Then
                        If IsDBNull(Cella("PValore1")) Then
                            str = ""
                        Else
                            str = Format(Cella("PValore1"), prvAppEnv.FormatoValuta)
                        End If
                    Else
                        If IsDBNull(Cella("PValore2")) Then
                            str = ""
                        Else
                            str = Format(Cella("PValore2"), prvAppEnv.FormatoValuta)
                        End If
                    End If
            End Select
        Else
            ' Only a circular reference is reported to the user. Other analyzer errors return
            ' Nothing, and in every case the error is cleared so the next cell starts clean.
            If prvAnaliz.Errore = AppObject.Analizzatore.ErrorType.CYCLICAL_FORMULA Then
                MsgBox("Errore riferimento circolare su cella (" & Cella("PosRiga") & "," & Cella("PosCol") & ")", MsgBoxStyle.Critical)
            End If
            prvAnaliz.SetError(AppObject.Analizzatore.ErrorType.NO_ERROR)
        End If
        Return str
    End Function

    ''' <summary>
    ''' Recomputes one cell in place from its stored values and formulas, and lets evaluation
    ''' exceptions reach the caller. It must run before the P-value columns are displayed or
    ''' checked.
    ''' </summary>
    Public Sub CalcolaCella(ByRef Cella As DataRow, ByVal RiduzioneCifre As Integer)
        Dim objVal As Object
        Dim strTmp1 As String
        Dim strFormula As String

        Select Case Cella("TipoContenuto")
            '*** cella str
            Case 1
                ' A missing or empty formula leaves Contenuto untouched, and a Nothing result is
                ' stored as DBNull.
                If Not (IsDBNull(Cella("Formula")) OrElse Cella("Formula") = "") Then
                    strFormula = Cella("Formula")
                    prvAnaliz.CurrCell = Cella
                    Try
                        objVal = prvAnaliz.Analizza(strFormula)
                    Catch Err As Exception
                        objVal = Nothing
                        Throw Err
                    End Try

                    Cella("Contenuto") = IIf(IsNothing(objVal), DBNull.Value, objVal)
                End If
                '*** cella formula - txt
            Case 2
                ' The stored Valore1 is the starting value, so a cell without a formula shows what
                ' was entered.
                Cella("PValore1") = Cella("Valore1")

                If Not (IsDBNull(Cella("Formula")) OrElse Cella("Formula") = "") Then
                    strFormula = Cella("Formula")
                    prvAnaliz.CurrCell = Cella
                    Try
                        objVal = prvAnaliz.Analizza(strFormula)
                    Catch Err As Exception
                        objVal = Nothing
                        Throw Err
                    End Try
                    ' When the analyzer reports FUNCTION_NOT_AVAIBLE the method returns at once.
                    ' PValore1 keeps Valore1, no rounding is done, PValore2 is not set and
                    ' AcceptChanges is skipped.
                    If prvAnaliz.Errore = AppObject.Analizzatore.ErrorType.FUNCTION_NOT_AVAIBLE Then
                        Exit Sub
                    End If

                    Cella("PValore1") = IIf(IsNothing(objVal), DBNull.Value, objVal)
                End If

                '****
                If Cella("NumeroDecimali") > -1 And Not IsDBNull(Cella("PValore1")) Then
                    Cella("PValore1") = prvAppEnv.Arrotonda(prvAppEnv.EnvCriterioArrotondamento, CDec(Cella("PValore1")), Cella("NumeroDecimali"))
                End If

                ' Text cells keep the second value equal to the first.
                Cella("PValore2") = Cella("PValore1")

                '*** cella formula - importo
            Case 3
                Cella("PValore1") = Cella("Valore1")

                If Not (IsDBNull(Cella("Formula")) OrElse Cella("Formula") = "") Then
                    strFormula = Cella("Formula")
                    prvAnaliz.CurrCell = Cella
                    Try
                        objVal = prvAnaliz.Analizza(strFormula)
                    Catch Err As Exception
                        objVal = Nothing
                        Throw Err
                    End Try
                    Cella("PValore1") = IIf(IsNothing(objVal), DBNull.Value, objVal)
                End If

                ' The second value comes from Valore2, or from the computed first value when
                ' Valore2 is null. The formula below can still replace it.
                Cella("PValore2") = IIf(IsDBNull(Cella("Valore2")), Cella("PValore1"), Cella("Valore2"))

                If Not (IsDBNull(Cella("Formula")) OrElse Cella("Formula") = "") Then
                    ' The same formula is evaluated a second time in second-currency mode. The
                    ' mode is set back to PRIMA_DIVISA afterwards, also when it fails, so later
                    ' evaluations use the first currency.
                    prvAnaliz.TipoImporto = AppObject.Analizzatore.TipiImporto.SECONDA_DIVISA
                    strFormula = Cella("Formula")
                    prvAnaliz.CurrCell = Cella
                    Try
                        objVal = prvAnaliz.Analizza(strFormula)
                    Catch Err As Exception
                        objVal = Nothing
                        prvAnaliz.TipoImporto = AppObject.Analizzatore.TipiImporto.PRIMA_DIVISA
                        Throw Err
                    End Try
                    Cella("PValore2") = IIf(IsNothing(objVal), DBNull.Value, objVal)
                    prvAnaliz.TipoImporto = AppObject.Analizzatore.TipiImporto.PRIMA_DIVISA

                End If

                ' With AppCambioRidDec "T" the second value is derived again from the first,
                ' overriding anything set above. For example, PValore1 100 with FormulaCambio
                ' evaluating to 1.2 gives PValore2 120; with no FormulaCambio it is a copy of
                ' PValore1.
                If Cella("AppCambioRidDec") = "T" Then
                    If Not (IsDBNull(Cella("FormulaCambio")) OrElse Cella("FormulaCambio") = "") Then
                        strFormula = Cella("FormulaCambio")
                        prvAnaliz.CurrCell = Cella
                        Try
                            objVal = prvAnaliz.Analizza(strFormula)
                        Catch Err As Exception
                            objVal = 0
                            Throw Err
                        End Try
                        Cella("PValore2") = Cella("PValore1") * objVal
                    Else
                        Cella("PValore2") = Cella("PValore1")
                    End If
                End If

                ' Rounding happens before the digit reduction below, so both currency values are
                ' rounded to NumeroDecimali first.
                If Cella("NumeroDecimali") > -1 Then
                    Cella("PValore1") = prvAppEnv.Arrotonda(prvAppEnv.EnvCriterioArrotondamento, CDec(Cella("PValore1")), Cella("NumeroDecimali"))
                    Cella("PValore2") = prvAppEnv.Arrotonda(prvAppEnv.EnvCriterioArrotondamento, CDec(Cella("PValore2")), Cella("NumeroDecimali"))
                End If

                ' Divides both values by a power of ten. For example, RiduzioneCifre 3 turns
                ' 1234500 into 1234.5.
                If RiduzioneCifre > 0 Then
                    Cella("PValore1") = Cella("PValore1") / (10 ^ RiduzioneCifre)
                    Cella("PValore2") = Cella("PValore2") / (10 ^ RiduzioneCifre)
                End If

        End Select

        ' Computed columns are committed so that recalculation does not leave the row marked as
        ' modified. Rows not attached to a table are skipped.
        If Not (Cella.RowState = DataRowState.Detached) Then
            Cella.AcceptChanges()
        End If
    End Sub

    '******************************************************************
    'Ver: 1.00.00 del 25.7.2003
    '  added Sub-Extent: Consistency_Check (not in Versione 3.0)
    '******************************************************************
    '******************************************************************
    'VALUTAZIONE DI CONTROLLO DEL CONTENUTO DI UNA CELLA NELLA RELATIVA RIGA
    'VALORE 1:  0 = FORMULA OK
    '           1 = FORMULA KO PRIMA DIVISA
    'VALORE 2:  0 = FORMULA OK
    '           1 = FORMULA KO SECONDA DIVISA
    '******************************************************************

    Public Function ControllaCella(ByRef Cella As DataRow, ByVal Tolleranza As Single, ByVal CalcolaCelle As Boolean) As VistaCella.ErroreFormulaControllo
        ' Starts at NESSUNO (0) and is set to 1, 2 or 3 as the checks below fail.
        Dim Consistency_Check As VistaCella.ErroreFormulaControllo
        Dim strFormula As String
        Dim objVal As Object

        ' Without recalculation nothing is checked, and the function returns the default NESSUNO.
        If Not CalcolaCelle Then
            Exit Function
        End If

        Try
            Select Case Cella("TipoContenuto")
                '*** cella formula - txt
                Case 2
                    ' The check is skipped when there is no check formula or PValore1 is null, so
                    ' such cells count as correct.
                    If Not (IsDBNull(Cella("FormulaControllo")) OrElse Not (Cella("FormulaControllo") <> "") OrElse IsDBNull(Cella("PValore1"))) Then
                        strFormula = Cella("FormulaControllo")
                        prvAnaliz.CurrCell = Cella
                        objVal = prvAnaliz.Analizza(strFormula)
                        ' The value fails when it lies outside the range from the check result
                        ' minus Tolleranza to the check result plus Tolleranza. For example,
                        ' PValore1 100 with a check result of 99.5 and tolerance 0.3 exceeds 99.8,
                        ' so the result is 1.
                        If Cella("PValore1") > objVal + Tolleranza Or Cella("PValore1") < objVal - Tolleranza Then
                            Consistency_Check = 1
                        End If
                    End If
                    '*** cella formula - importo
                Case 3
                    ' Both currency values must be present before either one is checked.
                    If Not (IsDBNull(Cella("FormulaControllo")) OrElse Not (Cella("FormulaControllo") <> "") OrElse IsDBNull(Cella("PValore1")) OrElse IsDBNull(Cella("PValore2"))) Then
                        '*** test prima divisa
                        strFormula = Cella("FormulaControllo")
                        prvAnaliz.CurrCell = Cella
                        objVal = prvAnaliz.Analizza(strFormula)
                        If Cella("PValore1") > objVal + Tolleranza Or Cella("PValore1") < objVal - Tolleranza Then
                            Consistency_Check = 1
                        End If
                        '*** test second divisa
                        prvAnaliz.TipoImporto = AppObject.Analizzatore.TipiImporto.SECONDA_DIVISA
                        ' The same check formula is evaluated again, this time in second-currency
                        ' mode, to test PValore2.
                        prvAnaliz.CurrCell = Cella
                        strFormula = Cella("FormulaControllo")
                        objVal = prvAnaliz.Analizza(strFormula)
                        If Cella("PValore2") > objVal + Tolleranza Or Cella("PValore2") < objVal - Tolleranza Then
                            ' A second-currency failure after a first-currency failure (1) gives
                            ' 3; a second-currency failure alone gives 2.
                            If Consistency_Check = 1 Then
                                Consistency_Check = 3
                            Else
                                Consistency_Check = 2
                            End If
                        End If
                        prvAnaliz.TipoImporto = AppObject.Analizzatore.TipiImporto.PRIMA_DIVISA
                    End If
            End Select

        Catch Err As Exception
            ' Any exception replaces the flags already set with 4 and puts the analyzer back in
            ' first-currency mode.
            Consistency_Check = 4
            prvAnaliz.TipoImporto = AppObject.Analizzatore.TipiImporto.PRIMA_DIVISA
        End Try

        Return Consistency_Check
    End Function

    '******************************************************************
    'Ver: 2.00.01 del 08.11.2007
    'Reinserisce lo stack che contiene i valori temporanei della cella
    '******************************************************************
    Public Sub PopTempCellValue(ByVal Riga As Integer, ByVal Colonna As Integer)
        ' Passes the row and column straight to the analyzer, which keeps the stack of temporary
        ' cell values.
        prvAnaliz.PopTempCellValue(Riga, Colonna)
    End Sub

End Class
End Namespace
