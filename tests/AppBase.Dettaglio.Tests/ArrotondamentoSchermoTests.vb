''' <summary>
''' A balance rounded on each sub-account squares: generated from the Bilancio Società screen, what
''' the roundings take away goes to the rounding rows.
''' </summary>
<Collection("Programma")>
Public Class ArrotondamentoSchermoTests
    Private ReadOnly Prg As Programma

    Public Sub New(ByVal Prg As Programma)
        Me.Prg = Prg
    End Sub

    ''' <summary>
    ''' Figures 1000.60 and 249.70 (assets), 700.10, 300.00 and the profit 250.20 (liabilities),
    ''' costs 400.40 and revenues 650.60, rounded to units on each sub-account: assets 1251 against
    ''' liabilities 1250 and a result of 251 against the profit of 250 take +1 on the credit rounding
    ''' row of the balance sheet and on the debit (cost) rounding row of the income statement.
    ''' </summary>
    <Fact>
    Public Sub SuSottoconto_IlBilancioQuadra()
        Dim Db As String = Programma.Database(Programma.Azienda)
        Bilancio.Crea(Db, 33, TipoArrotondamento.Su_Sottoconto, 0, "EUR")
        Dim Importi As String() = {"C101", "1000.60", "C102", "249.70", "F201", "700.10", "K301", "300.00", "K302", "250.20", "E401", "400.40", "R501", "650.60"}
        For i As Integer = 0 To Importi.Length - 1 Step 2
            Programma.Esegui(Db, "UPDATE DatiBilancio SET Importo = " & Importi(i + 1) & " WHERE CodDefinizione = 33 AND CodConto = '" & Importi(i) & "'")
        Next
        Dim Env As AppEnv = Prg.NuovoAppEnv(Programma.Azienda)
        Dim Main As Form = FinestraPrincipale()
        Try
            Env.ApplContainer = Main
            Dim f As New GestioneBilancioForm(Env.EnvLanguage)
            f.MdiParent = Main
            f.AppEnv = Env
            f.Show()
            Attendi()
            Dim Elenco As DevExpress.XtraGrid.Views.Grid.GridView = f.ListGrid.MasterView
            For h As Integer = 0 To Elenco.RowCount - 1
                If CInt(Elenco.GetDataRow(h)("Codice")) = 33 Then Elenco.FocusedRowHandle = h
            Next
            Attendi()
            Premi(f, "CmdToolBar", Membro(f, "btnGenera"))

            Assert.Equal("1251.00 0.00", Bilancio.Importi(Db, 33, "91", "000"))
            Assert.Equal("1251.00 0.00", Bilancio.Importi(Db, 33, "92", "000"))
            Assert.Equal("1.00 0.00", Bilancio.Importi(Db, 33, "25", "001"))
            Assert.Equal("250.00 0.00", Bilancio.Importi(Db, 33, "93", "000"))
            Assert.Equal("250.00 0.00", Bilancio.Importi(Db, 33, "30", "002"))
            Assert.Equal("1.00 0.00", Bilancio.Importi(Db, 33, "45", "001"))
        Finally
            Main.Close()
            Main.Dispose()
            Attendi()
        End Try
    End Sub
End Class
