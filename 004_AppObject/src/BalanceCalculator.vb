Public Class BalanceCalculator

    Public Shared Function TotaleCapoConto(ByRef Dati As DataTable, ByVal CampoImporto As String, ByVal CapoConto As String, ByVal ApplicaRegolaSuCapoConto As Boolean) As Decimal
        Dim TotaleFiltrato As Decimal

        ' When the flag is False the total stays 0.
        If ApplicaRegolaSuCapoConto Then
            ' Quotes are doubled so the prefix stays a literal in the filter. For example, prefix
            ' "01" sums every row whose CodConto starts with "01". With no such row the sum is
            ' DBNull and the total stays 0.
            Dim Somma As Object = Dati.Compute("SUM(" & CampoImporto & ")", "CodConto LIKE '" & Replace(CapoConto, "'", "''") & "%'")
            If Not IsDBNull(Somma) Then TotaleFiltrato = Somma
        Else

        End If

        Return TotaleFiltrato
    End Function

End Class
