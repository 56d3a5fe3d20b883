' Builds a reclassified statement from a source statement by following a list of mapping rows.
' Each mapping adds a signed amount from a source account row onto a destination account row, and
' copies the related intercompany rows. Callers must set the four public tables and Riclassifica
' before calling ValorizzaRiclassificato. The source table supplies amounts and the destination
' tables are changed in memory. Both destination tables are written back only after every mapping
' is processed.
Option Strict Off
Option Explicit On
Namespace AppBase
    Public Class BilancioRiclassificato
        ''' <summary>
        ''' Each mapping row supplies ContoSrc, SottocontoSrc, ContoDest, SottocontoDest, Regola and
        ''' Segno. A null array makes the loop raise.
        ''' </summary>
        Dim prvRiclassifica() As DataRow
        Public RigheSottoContiSorgente As AppDBBaseClass.BilanciRigheRettificate
        Public RigheSottoConti As AppDBBaseClass.BilanciRighe
        Public IntercompanySorgente As AppDBBaseClass.Intercompany
        Public Intercompany As AppDBBaseClass.Intercompany
        Public Property Riclassifica() As DataRow()
            Get
                Riclassifica = prvRiclassifica
            End Get
            Set(ByVal Value As DataRow())
                prvRiclassifica = Value
            End Set
        End Property
        Public Sub ValorizzaRiclassificato(ByVal BilancioID As Integer, ByVal BilancioIDSrc As Integer, ByVal UsaValoriRettificati As Boolean, ByVal UsaSecondaDivisa As Boolean)
            Dim DestRow As DataRow
            Dim srcRow As DataRow
            Dim righeIntercompanySrc() As DataRow
            Dim FindIntercompany As Boolean
            Dim ImportoRigaSorgente As Decimal
            Dim SelFieldSuf As String = "Importo"
            Dim Rigido As Integer = 0
            Dim key(2) As Object
            Dim Sel As String
            Dim r As DataRow
            Dim rows() As DataRow

            ' The source column is picked by name. Second currency and rectified give
            ' ImportoSDRett, second currency alone gives ImportoSD, and neither gives Importo.
            If UsaSecondaDivisa Then
                SelFieldSuf = SelFieldSuf & "SD"
            End If
            If UsaValoriRettificati Then
                SelFieldSuf = SelFieldSuf & "Rett"
                ' Rectified values take source intercompany rows of TipoIntercompany 1, plain
                ' values take type 0. Destination rows are always written as type 0.
                Rigido = 1
            End If
            For Each srcRow In prvRiclassifica
                key(0) = BilancioID
                key(1) = srcRow("ContoDest")
                key(2) = srcRow("SottocontoDest")
                RigheSottoConti.SeekRow(key)
                ' A mapping whose destination or source row is missing is skipped entirely, so no
                ' amount and no intercompany rows are carried.
                If Not (RigheSottoConti.GetCurrentRow Is Nothing) Then
                    'Trovata la chiave nella tabella di destinazione
                    key(0) = BilancioIDSrc
                    key(1) = srcRow("ContoSrc")
                    key(2) = srcRow("SottocontoSrc")
                    RigheSottoContiSorgente.SeekRow(key)
                    If Not (RigheSottoContiSorgente.GetCurrentRow Is Nothing) Then
                        '----------------------------------------------------------------
                        'Individuo la linea sorgente dei dati da scrivere in quella di destinazione.
                        ImportoRigaSorgente = 0
                        FindIntercompany = False
                        ' Regola 0 takes the amount whatever its sign, with null read as 0. Regola
                        ' 1 keeps only positive amounts and -1 keeps only negative ones. For
                        ' example, a source of -500 with Regola -1 and Segno -1 adds 500. With
                        ' Regola 1 it adds 0 and intercompany is skipped. Any other Regola adds
                        ' nothing.
                        Select Case srcRow("Regola")
                            Case 0
                                If Not IsDBNull(RigheSottoContiSorgente(SelFieldSuf)) Then
                                    ImportoRigaSorgente = RigheSottoContiSorgente(SelFieldSuf)
                                End If
                                FindIntercompany = True
                            Case 1
                                If Not IsDBNull(RigheSottoContiSorgente(SelFieldSuf)) _
                                    AndAlso RigheSottoContiSorgente(SelFieldSuf) > 0 Then
                                    ImportoRigaSorgente = RigheSottoContiSorgente(SelFieldSuf)
                                    FindIntercompany = True
                                End If
                            Case -1
                                If Not IsDBNull(RigheSottoContiSorgente(SelFieldSuf)) _
                                    AndAlso RigheSottoContiSorgente(SelFieldSuf) < 0 Then
                                    ImportoRigaSorgente = RigheSottoContiSorgente(SelFieldSuf)
                                    FindIntercompany = True
                                End If
                        End Select
                        ' The amount is added to the existing value, so several mappings onto the
                        ' same destination account sum together.
                        RigheSottoConti("Importo") = RigheSottoConti("Importo") + _
                                                     ImportoRigaSorgente * srcRow("Segno")
                        If FindIntercompany Then
                            ' Intercompany rows are copied only when the rule actually accepted
                            ' the source amount.
                            Sel = "Conto='" & srcRow("ContoSrc") & _
                                "' AND Sottoconto='" & srcRow("SottocontoSrc") & _
                                "' AND TipoIntercompany=" & CStr(Rigido)
                            righeIntercompanySrc = IntercompanySorgente.GetDataTable().Select(Sel)
                            For Each r In righeIntercompanySrc
                                Sel = "BilancioID = " & CStr(BilancioID) & _
                                  " AND Conto = " & srcRow("ContoDest") & _
                                  " AND SottoConto = " & srcRow("SottocontoDest") & _
                                  " AND AziendaSrcID=" & r("AziendaSrcID") & _
                                  " AND AziendaDestID=" & r("AziendaDestID") & _
                                  " AND TipoIntercompany = " & CStr(0) & _
                                  " AND Origine = 1"
                                ' The destination row is identified by statement, destination
                                ' account, the same company pair, type 0 and Origine 1. Repeated
                                ' mappings therefore accumulate into one row per company pair.
                                rows = Intercompany.SelectRow(Sel)
                                If rows.Length > 0 Then
                                    rows(0)("Importo") = rows(0)("Importo") + _
                                        r("Importo") * srcRow("Segno")
                                    If Not IsDBNull(r("ImportoInValuta")) Then
                                        ' A null foreign-currency amount on the existing row is
                                        ' set to 0 first, so adding the source value yields a
                                        ' number.
                                        If IsDBNull(rows(0)("ImportoInValuta")) Then
                                            rows(0)("ImportoInValuta") = 0
                                        End If
                                        rows(0)("ImportoInValuta") = rows(0)("ImportoInValuta") + _
                                            r("ImportoInValuta") * srcRow("Segno")
                                    End If
                                Else
                                    DestRow = Intercompany.GetDataTable().NewRow
                                    ' Copying the whole ItemArray needs both intercompany tables
                                    ' to share the same column layout. The fields set after it
                                    ' override the key, type and sign.
                                    DestRow.ItemArray = r.ItemArray
                                    DestRow("BilancioID") = BilancioID
                                    DestRow("Conto") = srcRow("ContoDest")
                                    DestRow("Sottoconto") = srcRow("SottocontoDest")
                                    DestRow("TipoIntercompany") = 0
                                    DestRow("Importo") = r("Importo") * srcRow("Segno")
                                    DestRow("Origine") = 1
                                    ' When the source foreign-currency amount is null, the copied
                                    ' null is kept and no sign is applied.
                                    If Not IsDBNull(r("ImportoInValuta")) Then
                                        DestRow("ImportoInValuta") = r("ImportoInValuta") * srcRow("Segno")
                                    End If
                                    Intercompany.GetDataTable().Rows.Add(DestRow)
                                End If
                            Next
                        End If
                    End If
                End If
            Next
            ' Only the Importo column of the destination rows is written back, using the internal
            ' parameter mode.
            RigheSottoConti.ParameterType = AppDb.AppDbTable.ParameterTypeAvaiable.INTERNAL
            RigheSottoConti.FieldsNameList = "Importo"
            RigheSottoConti.Update(RigheSottoConti.GetDataTable(), False, AppDb.AppDbTable.AvaiableOperationType.DB_UPDATE)
            ' Persists the intercompany rows added or changed in memory during the loop.
            Intercompany.Update()
        End Sub
    End Class
End Namespace
