' Computes a percentage for each account row of one financial statement by evaluating formula rows
' and writing the rounded results into the statement's row table. The constructor stores the
' settings and loads the formulas. CalcolaPercentuale then evaluates each formula against the rows
' chosen by the statement category and writes back only the Percentuale column.
Namespace AppBase
    Public Class BilancioPercentuale
        ''' <summary>
        ''' Neither row table is set inside this class, so the caller must assign the one matching
        ''' the statement category before calling CalcolaPercentuale. Otherwise the seek raises on a
        ''' null reference.
        ''' </summary>
        Public RigheConti As DEBilanciConti
        Public RigheContiRett As DEBilanciRigheRettificate

        Private AppEnv As AppObject.AppEnv
        Private AnalizzatorePercentuali As AppObject.Analizzatore
        Private BilanciFormule As AppDBBaseClass.BilanciFormule
        Private prvTipoImporto As AppObject.Analizzatore.TipiImporto
        Private prvTipoBilancio As AppObject.CategoriaBilancio
        Private prvDecimali As Integer
        Private prvBilancioID As Integer

        Sub New(ByVal BilancioID As Integer, ByVal TipoBilancio As AppObject.CategoriaBilancio, _
                ByVal TipoImporto As AppObject.Analizzatore.TipiImporto, ByVal Decimali As Integer, ByRef MyEnv As AppObject.AppEnv)
            AppEnv = MyEnv
            prvBilancioID = BilancioID
            prvTipoBilancio = TipoBilancio
            prvTipoImporto = TipoImporto
            prvDecimali = Decimali
            ' Loads only the percentage formulas of this statement.
            BilanciFormule = New AppDBBaseClass.BilanciFormule(AppEnv.EnvConnLocal.Conn, "BilanciFormule", BilancioID, _
                                                               AppDBBaseClass.BilanciFormule.TipoFormula.Percentuale)
            BilanciFormule.GetTable()
        End Sub

        Public Sub CalcolaPercentuale()
            Dim key(1) As Object
            Dim formula As String
            Dim valore As Decimal

            ' A new evaluator is built on every call, so the amount type, statement ID, decimals
            ' and category in effect are the ones given to the constructor.
            AnalizzatorePercentuali = New AppObject.Analizzatore(AppEnv)
            AnalizzatorePercentuali.TipoImporto = prvTipoImporto
            AnalizzatorePercentuali.Parameter("BilanciTeste.Codice") = prvBilancioID
            AnalizzatorePercentuali.Parameter("Percentuale.Decimali") = prvDecimali
            AnalizzatorePercentuali.Parameter("TesteTabelle.TipoBilRif") = prvTipoBilancio

            While Not BilanciFormule.NoMoreRows
                ' The two-element key means the target table must be keyed on Conto and Sottoconto
                ' alone.
                key(0) = BilanciFormule("Conto")
                key(1) = BilanciFormule("Sottoconto")
                formula = BilanciFormule("Formula")
                Try
                    valore = AnalizzatorePercentuali.Analizza(formula)
                Catch
                    valore = 0
                End Try
                ' Only the plain and the rectified categories write anything. With any other
                ' category, formulas are evaluated but nothing is stored or updated.
                Select Case prvTipoBilancio
                    Case AppObject.CategoriaBilancio.BILANCIO
                        RigheConti.SeekRow(key)
                        If Not (RigheConti.GetCurrentRow Is Nothing) Then
                            RigheConti("Percentuale") = AppEnv.Arrotonda(AppEnv.EnvCriterioArrotondamento, valore, prvDecimali)
                        End If
                    Case AppObject.CategoriaBilancio.BILANCIO_RETTIFICATO
                        RigheContiRett.SeekRow(key)
                        If Not (RigheContiRett.GetCurrentRow Is Nothing) Then
                            RigheContiRett("Percentuale") = AppEnv.Arrotonda(AppEnv.EnvCriterioArrotondamento, valore, prvDecimali)
                        End If
                End Select
                BilanciFormule.GetNextRow()
            End While

            ' Only the Percentuale field is sent back to the database, so other columns edited in
            ' memory are not persisted here.
            Select Case prvTipoBilancio
                Case AppObject.CategoriaBilancio.BILANCIO
                    RigheConti.UpdateFieldsList("Percentuale")
                Case AppObject.CategoriaBilancio.BILANCIO_RETTIFICATO
                    RigheContiRett.UpdateFieldsList("Percentuale")
            End Select
        End Sub
    End Class
End Namespace
