''' <summary>
''' The style picker of the lines of a structure, on the structure that StruttureTests sets up.
''' </summary>
Partial Public Class StruttureTests

    ''' <summary>
    ''' On a fresh install (only the shipped styles, code 0 or less) an account's Stile button opens
    ''' the picker on an empty list.
    ''' </summary>
    <Fact>
    Public Sub StileDiUnContoSenzaStili()
        Programma.Esegui(Programma.Catalogo, "DELETE FROM Stili WHERE Codice > 0")
        Dim r As AppBase.StruttureRighe = ApriRighe()
        Clicca(r, "Modifica")
        Invoca(r, "CodStile_ButtonClick", r, New DorleMex.XtraEditors.Controls.ButtonClickEventArgs(0, 0, 0))
        Dim s As AppBase.Stili = Campo(r, "prvWStili")
        Assert.Equal(0, s.ListGrid.GridView2.RowCount)
        s.Close()
        Clicca(r, "Annulla")
        Assert.Empty(Inattesi)
        Assert.Empty(Eccezioni)
    End Sub

    ''' <summary>
    ''' A style stored without a text colour (shown black by the list) opens the font dialog of its
    ''' font button on black.
    ''' </summary>
    <Fact>
    Public Sub FontDiUnoStileSenzaColore()
        Programma.Esegui(Programma.Catalogo, "DELETE FROM Stili WHERE Codice > 0", _
                 "INSERT INTO Stili (Codice, Nome, NomeFont, SizeFont, Grassetto, Corsivo, Sottolineato, Barrato, BackColor, ForeColor) VALUES (1, 'Nota', 'Microsoft Sans Serif', 8.25, 'F', 'F', 'F', 'F', NULL, NULL)")
        Invoca(Principale, "F7")
        Dim s As AppBase.Stili = Figlia(Of AppBase.Stili)(Principale)
        Dim Colore As Color = Color.White
        AlProssimo("DialogForm", Sub(d As Form)
                                     Colore = CType(Campo(s, "FontDialog1"), FontDialog).Color
                                     d.DialogResult = DialogResult.Cancel
                                 End Sub)
        Invoca(s, "Font_ButtonClick", s, New DorleMex.XtraEditors.Controls.ButtonClickEventArgs(0, 0, 0))
        Assert.Equal(Color.Black.ToArgb, Colore.ToArgb)
        s.Close()
        Assert.Empty(Eccezioni)
    End Sub

End Class
