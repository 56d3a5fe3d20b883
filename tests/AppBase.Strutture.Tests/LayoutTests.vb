''' <summary>
''' The print layouts of a structure (Layout di stampa) on the base archives alone, before any company exists.
''' </summary>
Partial Public Class StruttureTests

    ''' <summary>
    ''' A new layout's text: Inserisci › Formula opens the formula window, whose CONTO takes the
    ''' structure's account 01 from Selezione conto and goes into the text.
    ''' </summary>
    <Fact>
    Public Sub FormulaDiUnLayoutSenzaSocieta()
        Assert.Equal({"0"}, Programma.Righe(Programma.Catalogo, "SELECT COUNT(*) FROM Aziende"))
        Prg.Env.Path = Prg.Cartella
        Directory.CreateDirectory(Path.Combine(Prg.Cartella, "Strutture Base", "Strutture Nota"))
        Clicca(ApriStrutture(), "Layout di stampa")
        Dim l As AppBase.Nota = Figlia(Of AppBase.Nota)(Principale)
        Clicca(l, "Inserisci")
        Scrivi(l, "txtDescrizione", "Relazione")
        Clicca(l, "Conferma")
        Clicca(l, "Testo")
        Dim Editor As frmNota = Figlia(Of frmNota)(Principale)
        AlProssimo("FormulaSintassi", Sub(fs)
                                          Dim Funzioni As DevExpress.XtraGrid.Views.Grid.GridView = CType(Campo(fs, "ZoomGrid"), AppComponents.AppGrid).GridView2
                                          For i As Integer = 0 To Funzioni.RowCount - 1
                                              If Funzioni.GetDataRow(i)("Sintassi") = "CONTO(Conto)" Then Funzioni.FocusedRowHandle = i
                                          Next
                                          AlProssimo("SelezionaConto", Sub(c) Invoca(c, "ViewConti_DoubleClick", CType(c, SelezionaConto).ListGrid.GridView2, EventArgs.Empty))
                                          Invoca(fs, "RepositoryItemConto_ButtonPressed", Nothing, Nothing)
                                          CType(Campo(fs, "Button1"), Button).PerformClick()
                                          CType(Campo(fs, "Button3"), Button).PerformClick()
                                      End Sub)
        Dim Voce As Object = CType(Campo(Editor, "Formula"), DorleMex.XtraBars.BarItem).Links(0)
        Voce.GetType.GetMethod("OnLinkClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Voce, Nothing)
        Assert.Equal("< Formula : CONTO('01') >", Editor.rtPad.Text.Trim)
        Assert.Empty(Eccezioni)
        Rispondi(DialogResult.No)
        Editor.Close()
    End Sub
End Class
