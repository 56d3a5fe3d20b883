''' <summary>
''' A company balance written by the test into the company database: accounts and sub-accounts of
''' the five kinds (A, P, N, C, R), the rounding rows the balance parameters name, four total rows
''' computed by formulas, and the source figures with their transcoding onto the sub-accounts.
''' </summary>
Public Class Bilancio

    ''' <summary>Rows: Conto, Sottoconto, TipoConto, Parametro, Somma, Descrizione.</summary>
    Public Shared ReadOnly Righe(,) As String = {
        {"10", "000", "A", "0", "+", "Crediti"},
        {"10", "001", "A", "0", "+", "Crediti verso clienti"},
        {"10", "002", "A", "0", "+", "Crediti diversi"},
        {"15", "000", "A", "0", "+", "Arrotondamenti attivi"},
        {"15", "001", "A", "19", "+", "Arrotondamento dare SP"},
        {"16", "000", "A", "0", "+", "Differenze cambio attive SP"},
        {"16", "001", "A", "21", "+", "Differenza cambi dare SP"},
        {"20", "000", "P", "0", "+", "Debiti"},
        {"20", "001", "P", "0", "+", "Debiti verso fornitori"},
        {"25", "000", "P", "0", "+", "Arrotondamenti passivi"},
        {"25", "001", "P", "20", "+", "Arrotondamento avere SP"},
        {"26", "000", "P", "0", "+", "Differenze cambio passive SP"},
        {"26", "001", "P", "22", "+", "Differenza cambi avere SP"},
        {"30", "000", "N", "0", "+", "Patrimonio netto"},
        {"30", "001", "N", "0", "+", "Capitale"},
        {"30", "002", "N", "15", "+", "Utile d'esercizio"},
        {"30", "003", "N", "16", "-", "Perdita d'esercizio"},
        {"40", "000", "C", "0", "+", "Costi"},
        {"40", "001", "C", "0", "+", "Acquisti"},
        {"45", "000", "C", "0", "+", "Arrotondamenti passivi CE"},
        {"45", "001", "C", "17", "+", "Arrotondamento dare CE"},
        {"46", "000", "C", "0", "+", "Differenze cambio passive"},
        {"46", "001", "C", "23", "+", "Differenza cambi dare CE"},
        {"50", "000", "R", "0", "+", "Ricavi"},
        {"50", "001", "R", "0", "+", "Vendite"},
        {"55", "000", "R", "0", "+", "Arrotondamenti attivi CE"},
        {"55", "001", "R", "18", "+", "Arrotondamento avere CE"},
        {"56", "000", "R", "0", "+", "Differenze cambio attive"},
        {"56", "001", "R", "24", "+", "Differenza cambi avere CE"},
        {"91", "000", "A", "1", "+", "Totale attività"},
        {"92", "000", "P", "2", "+", "Totale passività"},
        {"93", "000", "R", "6", "+", "Risultato d'esercizio"},
        {"94", "000", "R", "4", "+", "Totale reddito"},
        {"95", "000", "N", "3", "+", "Utile/perdita"}}

    ''' <summary>
    ''' Each entry is a total account of Righe and the formula written for its sub-account 000.
    ''' Formulas name accounts as CONTO('code') and sub-accounts as
    ''' SOTTOCONTO('account';'sub-account'). 91 adds accounts 10, 15 and 16; 92 adds 20, 25, 26 and
    ''' 30; 93 and 94 share one text, accounts 50, 55 and 56 less 40, 45 and 46; 95 is 30/002 less
    ''' 30/003. The quotes are doubled when the formula is written.
    ''' </summary>
    Public Shared ReadOnly Formule(,) As String = {
        {"91", "CONTO('10')+CONTO('15')+CONTO('16')"},
        {"92", "CONTO('20')+CONTO('25')+CONTO('26')+CONTO('30')"},
        {"93", "CONTO('50')+CONTO('55')+CONTO('56')-CONTO('40')-CONTO('45')-CONTO('46')"},
        {"94", "CONTO('50')+CONTO('55')+CONTO('56')-CONTO('40')-CONTO('45')-CONTO('46')"},
        {"95", "SOTTOCONTO('30';'002')-SOTTOCONTO('30';'003')"}}

    ''' <summary>Source figures: account of the source data, amount, sub-account it is transcoded on.</summary>
    Public Shared ReadOnly Dati(,) As String = {
        {"C101", "100.40", "10", "001"},
        {"C102", "200.40", "10", "002"},
        {"F201", "180.30", "20", "001"},
        {"K301", "100.00", "30", "001"},
        {"K302", "20.50", "30", "002"},
        {"E401", "60.25", "40", "001"},
        {"R501", "80.75", "50", "001"}}

    ''' <summary>
    ''' Writes balance Codice of the company database Db: rounding ArrotondaPD on DecimaliPD
    ''' decimals in the first currency, the same settings in the second currency SecondaDivisa.
    ''' </summary>
    Public Shared Sub Crea(ByVal Db As String, ByVal Codice As Integer, ByVal ArrotondaPD As Integer, ByVal DecimaliPD As Integer, ByVal SecondaDivisa As String)
        ' The statements are collected in order and run together by Programma.Esegui at the end.
        Dim Sql As New ArrayList
        Dim C As String = Codice.ToString
        ' Every row of the balance is deleted first, so Crea can be run again for the same code.
        ' Tables name the balance code differently: Codice, BilancioID, CodiceBilancio or
        ' CodDefinizione.
        Sql.Add("DELETE FROM BilanciTeste WHERE Codice = " & C)
        For Each T As String In New String() {"BilanciRighe", "BilanciTraduzioni", "BilanciFormule", "BilanciDatiBilancio", "Intercompany", "RettificheTeste", "RettificheRighe"}
            Sql.Add("DELETE FROM " & T & " WHERE BilancioID = " & C)
        Next
        Sql.Add("DELETE FROM Trascodifica WHERE CodiceBilancio = " & C)
        Sql.Add("DELETE FROM DatiBilancio WHERE CodDefinizione = " & C)
        ' The first currency is always EUR; ArrotondaPD and DecimaliPD are written for both
        ' currencies, and DecimaliPD for both account and sub-account decimals. Only SecondaDivisa
        ' is put inside quotes; the numbers are written as they stand.
        Sql.Add("INSERT INTO BilanciTeste (Codice, DescBilancio, CodStruttura, CodTradDef, Tipo, Periodo, CodPrimaDivisa, ArrotondaPD, DecimaliContoPD, DecimaliSottocontoPD, " &
                "CodSecondaDivisa, ArrotondaSD, DecimaliContoSD, DecimaliSottocontoSD, DivisaPercRif, DecimaliPerc, Intercompany, SommaIntercompany, Origine, Ambito, BloccaBilancio, Predefinito, PerConsolidare) VALUES (" &
                C & ", 'Bilancio " & C & "', 1, 1, 1, 1, 'EUR', " & ArrotondaPD & ", " & DecimaliPD & ", " & DecimaliPD & ", '" & SecondaDivisa & "', " & ArrotondaPD & ", " & DecimaliPD & ", " & DecimaliPD & ", 1, 2, 'F', 'F', 0, 0, 'F', 'F', 'F')")
        ' One BilanciRighe row and one BilanciTraduzioni row per entry of Righe, 34 of each.
        ' Amounts and exchange rate start at 0 and decimals at -1. Parametro goes in unquoted as a
        ' number, and Somma takes the sign of column 4.
        For i As Integer = 0 To Righe.GetUpperBound(0)
            Sql.Add("INSERT INTO BilanciRighe (BilancioID, Conto, Sottoconto, NaturaConto, TipoConto, Parametro, Importo, ImportoSD, Cambio, Decimali, DecimaliSD, Percentuale, Escludi, Rettifiche, Somma, CodStile, RettificaImporto, RettificaImportoSD) VALUES (" &
                    C & ", '" & Righe(i, 0) & "', '" & Righe(i, 1) & "', 'S', '" & Righe(i, 2) & "', " & Righe(i, 3) & ", 0, 0, 0, -1, -1, 0, 'F', 'F', '" & Righe(i, 4) & "', 0, 0, 0)")
            ' Apostrophes in descriptions are doubled: "Utile d'esercizio" is written as 'Utile
            ' d''esercizio'.
            Sql.Add("INSERT INTO BilanciTraduzioni (BilancioID, Conto, SottoConto, CodTraduzione, Descrizione) VALUES (" & C & ", '" & Righe(i, 0) & "', '" & Righe(i, 1) & "', 1, '" & Righe(i, 5).Replace("'", "''") & "')")
        Next
        For i As Integer = 0 To Formule.GetUpperBound(0)
            ' Every formula goes on sub-account '000' of its account.
            Sql.Add("INSERT INTO BilanciFormule (BilancioID, Conto, SottoConto, Tipo, Formula) VALUES (" & C & ", '" & Formule(i, 0) & "', '000', 1, '" & Formule(i, 1).Replace("'", "''") & "')")
        Next
        ' The balance is linked to the source data set of the same code, the one the DatiBilancio
        ' rows below are written under.
        Sql.Add("INSERT INTO BilanciDatiBilancio (BilancioID, DatiBilancioID) VALUES (" & C & ", " & C & ")")
        For i As Integer = 0 To Dati.GetUpperBound(0)
            ' CodInterno is the 1-based position in Dati: C101 gets 1 and R501 gets 7. The amount
            ' goes in unquoted, with a dot before the decimals.
            Sql.Add("INSERT INTO DatiBilancio (CodDefinizione, CodInterno, CodConto, Descrizione, Importo) VALUES (" & C & ", " & (i + 1) & ", '" & Dati(i, 0) & "', 'Dato " & Dati(i, 0) & "', " & Dati(i, 1) & ")")
            ' Each source account is transcoded onto the sub-account in columns 2 and 3: C101 onto
            ' 10/001, R501 onto 50/001.
            Sql.Add("INSERT INTO Trascodifica (CodiceBilancio, ContoDatiBil, Conto, SottoConto, CapoConto, Segno, Regola, AppRegolaSuSottoConto) VALUES (" & C & ", '" & Dati(i, 0) & "', '" & Dati(i, 2) & "', '" & Dati(i, 3) & "', 'F', 1, 0, 'T')")
        Next
        ' ToArray with a type returns an Array, so it is cast to String() before being passed as
        ' the list of statements.
        Programma.Esegui(Db, CType(Sql.ToArray(GetType(String)), String()))
    End Sub

    ''' <summary>The number of accounts (rows of sub-account 000).</summary>
    Public Shared Function Conti() As Integer
        ' Rows with sub-account "000" are the accounts 10, 15, 16, 20, 25, 26, 30, 40, 45, 46, 50,
        ' 55 and 56 plus the totals 91 to 95, 18 in all.
        Dim n As Integer
        For i As Integer = 0 To Righe.GetUpperBound(0)
            If Righe(i, 1) = "000" Then n += 1
        Next
        Return n
    End Function

    ''' <summary>Importo and ImportoSD of one row, as "Importo ImportoSD" with two decimals.</summary>
    Public Shared Function Importi(ByVal Db As String, ByVal Codice As Integer, ByVal Conto As String, ByVal Sottoconto As String) As String
        ' Conto and Sottoconto are compared as text, so they must be given in the same form as in
        ' Righe, e.g. "10" and "001"; the casts fix two decimals, and the first row returned is
        ' the answer.
        Return Programma.Righe(Db, "SELECT CAST(Importo AS DECIMAL(19,2)), CAST(ImportoSD AS DECIMAL(19,2)) FROM BilanciRighe WHERE BilancioID = " & Codice & " AND Conto = '" & Conto & "' AND Sottoconto = '" & Sottoconto & "'")(0)
    End Function
End Class
