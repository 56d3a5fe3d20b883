' Keeps a table of account mappings (transcodings) in step with a chart of accounts and with
' account and sub-account row sets that carry a "missing data" flag. Insert and Delete each build
' a row-change event and pass it to UpdateDatiBil, which sets or clears the DatiAssenti flag and
' adds or removes the chart entry. Update re-checks the flag before writing. Validating rejects
' head-account ("T") mappings whose ContoDatiBil overlaps another one by prefix.
Namespace AppBase
Public Class DETrascodifica
    Inherits TrascodificaValorizzata

    ''' <summary>
    ''' The constructor supplies these four collaborators. UpdateDatiBil does nothing while the
    ''' chart is Nothing. prvConti holds flags per account, and prvSottoConti holds them per account
    ''' and sub-account pair.
    ''' </summary>
    Dim prvPianoConti As DEPianoConti
    Dim prvPianoContiTrans As DEPianoContiTrans
    Dim prvConti As TrasRigheBilancio
    Dim prvSottoConti As TrasRigheBilancio

    Dim prvVediSoloDaTrascod As Boolean = False

    Public Shadows ReadOnly Property FromString() As String
        Get
            FromString = MyBase.FromString
        End Get
    End Property

    Public Property VediSoloDaTrascodificare As Boolean
        Get
            Return prvVediSoloDaTrascod
        End Get
        Set(ByVal value As Boolean)
            prvVediSoloDaTrascod = value
        End Set
    End Property

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal CodiceBilancio As Integer, ByRef PianoConti As DEPianoConti, ByRef PianoContiTrans As DEPianoContiTrans, Conti As TrasRigheBilancio, SottoConti As TrasRigheBilancio)
        MyBase.New(DataAdapterConn, Name, CodiceBilancio)
        prvPianoConti = PianoConti
        prvPianoContiTrans = PianoContiTrans
        prvConti = Conti
        prvSottoConti = SottoConti
    End Sub

    Public Overrides Function Delete() As Object
        ' The event runs before the base delete so that the row's Conto, SottoConto and
        ' DatiAssenti can still be read. A DataRow that has been deleted throws when its current
        ' values are read.
        UpdateDatiBil(New DataRowChangeEventArgs(MyBase.GetCurrentRow, DataRowAction.Delete))
        MyBase.Delete()
    End Function

    Public Overrides Function Insert() As Object
        ' The row is captured before MyBase.Insert, so the flags and the chart entry apply to the
        ' row that was current when Insert was called.
        Dim row As DataRow = MyBase.GetCurrentRow
        MyBase.Insert()
        UpdateDatiBil(New DataRowChangeEventArgs(row, DataRowAction.Add))
    End Function

    Public Overrides Function Update() As Object
        Dim row As DataRow = MyBase.GetCurrentRow

        ' A missing statement entry stores the account in DatiAssenti and flags both the
        ' sub-account and the account. Otherwise the row's flag is cleared, and the sub-account's
        ' and the account's once no other mapping of theirs still lacks its data. With no current
        ' row, as after the last row is deleted, only the pending changes are written.
        If Not row Is Nothing AndAlso Not EsisteDatoBilancio(row.Item("ContoDatiBil"), row.Item("CapoConto") = "T") Then
            row("DatiAssenti") = row.Item("Conto")
            prvSottoConti.ImpostaDatoAssente(row.Item("Conto"), row.Item("SottoConto"))
            prvConti.ImpostaDatoAssente(row.Item("Conto"))
        ElseIf Not row Is Nothing Then
            row("DatiAssenti") = System.DBNull.Value
            ' The row was just cleared, so it is no longer counted. For example, if two mappings
            ' of account 100, sub-account 01 were both flagged and this one is now cleared, the
            ' count is 1 and the sub-account flag stays.
            If MyBase.GetIntDataTable.Compute("COUNT(DatiAssenti)", "Conto='" & row.Item("Conto") & "' And SottoConto='" & row.Item("SottoConto") & "' And Not DatiAssenti Is Null") = 0 Then
                prvSottoConti.AnnullaDatoAssente(row.Item("Conto"), row.Item("SottoConto"))
            End If
            If MyBase.GetIntDataTable.Compute("COUNT(DatiAssenti)", "Conto='" & row.Item("Conto") & "' And Not DatiAssenti Is Null") = 0 Then
                prvConti.AnnullaDatoAssente(row.Item("Conto"))
            End If
        End If
        MyBase.Update()
    End Function

    Private Function UpdateDatiBil(e As DataRowChangeEventArgs)
        If prvPianoConti Is Nothing Then Exit Function

        Dim row As DataRow = e.Row
        If e.Action = DataRowAction.Add Then
            ' A new mapping with no matching statement data flags its own row, its sub-account and
            ' its account. Only non-head rows go into the chart.
            If Not EsisteDatoBilancio(row.Item("ContoDatiBil"), row.Item("CapoConto") = "T") Then
                row("DatiAssenti") = row.Item("Conto")
                prvSottoConti.ImpostaDatoAssente(row.Item("Conto"), row.Item("SottoConto"))
                prvConti.ImpostaDatoAssente(row.Item("Conto"))
            End If
            If row.Item("CapoConto") <> "T" Then
                prvPianoConti.AggiornaPianoConti(row)
            End If
        ElseIf e.Action = DataRowAction.Delete Then
            ' The chart entry is removed whether or not the row is a head account. The boolean
            ' tells the chart which case it is handling.
            prvPianoConti.CancellaPianoConti(e.Row, row.Item("CapoConto") = "T")
            If row.Item("CapoConto") <> "T" Then
                If Not row.Item("DatiAssenti") Is DBNull.Value Then
                    ' The row being deleted is still in the table and still flagged, so it counts
                    ' itself. A result of 1 or less means no other flagged mapping remains for the
                    ' pair. For example, one flagged row for 100/01 gives num=1, so the flag is
                    ' cleared. The account-level check below follows the same rule.
                    Dim num As Integer = MyBase.GetIntDataTable.Compute("COUNT(DatiAssenti)", "Conto='" & row.Item("Conto") & "' And SottoConto='" & row.Item("SottoConto") & "' And Not DatiAssenti Is Null")
                    If num <= 1 Then
                        prvSottoConti.AnnullaDatoAssente(row.Item("Conto"), row.Item("SottoConto"))
                        If MyBase.GetIntDataTable.Compute("COUNT(DatiAssenti)", "Conto='" & row.Item("Conto") & "' And Not DatiAssenti Is Null") <= 1 Then
                            prvConti.AnnullaDatoAssente(row.Item("Conto"))
                        End If
                    End If
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Warns the user when the table already holds a mapping with this balance code, ContoDatiBil
    ''' and rule. It does not block the entry.
    ''' </summary>
    Public Function ContrContoTras(ByRef Conto As String, regola As Integer) As Boolean
        Dim obj As Object
        Dim col As String = "COUNT(ContoDatiBil)"
        obj = MyBase.GetIntDataTable.Compute(col, "CodiceBilancio=" & prvCodiceBilancio & " And ContoDatiBil='" & Conto & "' And Regola=" & regola)
        If Not obj Is DBNull.Value AndAlso obj > 0 Then
            MsgBox("Attenzione! Questo conto è già stato trascodifcato!", MsgBoxStyle.Information)
        End If
    End Function

    Public Overrides Function Validating() As Object
        ' ErrorCode 1 means a prefix overlap among head mappings. The value is reset on each call.
        ErrorCode = 0
        Validating = True
        If Item("CapoConto") = "T" Then
            Dim obj As Object
            Dim col As String = "COUNT(ContoDatiBil)"
            If Item("Regola") = 0 Then 'regola=0 è quella dell'uguaglianza
                ' Rule 0 checks against head mappings under every rule. The first count finds
                ' other codes that start with this one, such as existing '101' against new '10'.
                ' The second finds codes this one starts with, such as existing '101' against new
                ' '1015'. Identical codes are excluded by the <> test.
                obj = MyBase.GetIntDataTable.Compute(col, "CapoConto='T' And ContoDatiBil<>'" & Item("ContoDatiBil") & "' And ContoDatiBil like '" & Item("ContoDatiBil") & "%'") _
                    + MyBase.GetIntDataTable.Compute(col, "CapoConto='T' And ContoDatiBil<>'" & Item("ContoDatiBil") & "' And '" & Item("ContoDatiBil") & "' like ContoDatiBil+'%'")
                If obj > 0 Then
                    ErrorCode = 1
                    Validating = False
                End If
            Else
                ' For any other rule, only head mappings with the same rule are compared.
                obj = MyBase.GetIntDataTable.Compute(col, "CapoConto='T' And Regola=" & Item("Regola").ToString & " And ContoDatiBil<>'" & Item("ContoDatiBil") & "' And ContoDatiBil like '" & Item("ContoDatiBil") & "%'") _
                    + MyBase.GetIntDataTable.Compute(col, "CapoConto='T' And Regola=" & Item("Regola").ToString & " And ContoDatiBil<>'" & Item("ContoDatiBil") & "' And '" & Item("ContoDatiBil") & "' like ContoDatiBil+'%'")
                If obj > 0 Then
                    ErrorCode = 1
                    Validating = False
                End If
            End If
        End If
    End Function
End Class
End Namespace
