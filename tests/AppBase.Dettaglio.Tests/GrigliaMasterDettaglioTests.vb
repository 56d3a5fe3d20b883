''' <summary>
''' The accounts and sub-accounts grid of the balance detail as a user meets it: the cells show
''' their text, a click on an account's "+" opens its sub-accounts, an amount entered there is saved.
''' </summary>
<Collection("Programma")>
Public Class GrigliaMasterDettaglioTests
    Private ReadOnly Prg As Programma

    Public Sub New(ByVal Prg As Programma)
        Me.Prg = Prg
    End Sub

    ''' <summary>The colours painted inside a cell of a view of the grid: one for a blank cell.</summary>
    Private Shared Function Colori(ByVal Dgv As DataGridView, ByVal Riga As Integer, ByVal Campo As String) As Integer
        Dim Cella As Drawing.Rectangle = Dgv.GetCellDisplayRectangle(Dgv.Columns(Campo).Index, Riga, False)
        Dim Trovati As New HashSet(Of Integer)
        Using Immagine As New Drawing.Bitmap(Dgv.Width, Dgv.Height)
            Dgv.DrawToBitmap(Immagine, New Drawing.Rectangle(0, 0, Dgv.Width, Dgv.Height))
            For x As Integer = Cella.Left + 2 To Cella.Right - 3
                For y As Integer = Cella.Top + 2 To Cella.Bottom - 3
                    Trovati.Add(Immagine.GetPixel(x, y).ToArgb)
                Next
            Next
        End Using
        Return Trovati.Count
    End Function

    <Fact>
    Public Sub ContiScritti_IlPiuApreISottoconti_ImportoSalvato()
        Dim Db As String = Programma.Database(Programma.Azienda)
        Bilancio.Crea(Db, 40, TipoArrotondamento.Su_Conto, 0, "EUR")
        Dim Env As AppEnv = Prg.NuovoAppEnv(Programma.Azienda)
        GeneraBilancioTests.Genera(Env, 40)
        Dim Main As Form = FinestraPrincipale()
        Dim f As DettaglioBilancio = DettaglioBilancioTests.Apri(Env, Main, 40)
        Dim Conti As DataGridView = Vista(f.ListGrid, 0)
        Assert.True(Colori(Conti, 1, "Descrizione") > 1, "Descrizione of an account is blank")

        Premi(f, "CmdToolBar", Membro(f, "Modifica"))
        ' A click on the "+" in the indicator of account 10.
        Dim Piu As Drawing.Rectangle = Conti.GetCellDisplayRectangle(-1, 0, False)
        GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Conti,
            {New MouseEventArgs(MouseButtons.Left, 1, Piu.X + Piu.Width \ 2, Piu.Y + Piu.Height \ 2, 0)})
        Attendi()
        Dim Sottoconti As DevExpress.XtraGrid.Views.Grid.GridView = Membro(f.ListGrid.MasterView, "expandedDetail")
        Assert.Equal({"001", "002"}, From i In Enumerable.Range(0, Sottoconti.RowCount) Select CStr(Sottoconti.GetRowCellValue(i, "Sottoconto")))
        Assert.True(Colori(Vista(f.ListGrid, 1), 0, "Descrizione") > 1, "Descrizione of a sub-account is blank")

        Sottoconti.FocusedColumn = Sottoconti.Columns("Importo")
        Sottoconti.ShowEditor()
        Sottoconti.ActiveEditor.EditValue = "500"
        Sottoconti.CloseEditor()
        Premi(f, "ConfToolBar", Membro(f, "Conferma"))
        Assert.Equal("500.00 0.00", Bilancio.Importi(Db, 40, "10", "001"))
        Assert.Equal("700.00 0.00", Bilancio.Importi(Db, 40, "10", "000"))
        f.Close()
        Main.Close()
    End Sub
End Class
