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

End Class
