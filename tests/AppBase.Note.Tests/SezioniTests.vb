''' <summary>
''' The sections window (Capitoli) of the editor frmNota, on the note that EditorTests sets up.
''' </summary>
Partial Public Class EditorTests

    ''' <summary>
    ''' A section, once renamed, changed to a number another section has gets the window's message
    ''' and stays in edit; Annulla then leaves both sections as they were.
    ''' </summary>
    <Fact>
    Public Sub Sezioni_NumeroGiaUsato()
        Dim Env As AppEnv = Amb.NuovoAppEnv()
        Dim Messaggio As String = ""
        Using Note As Nota = ApriNote(Env)
            Clicca(Note, "Testo")
            Dim Editor As frmNota = Application.OpenForms.OfType(Of frmNota).Single
            Clicca(Voce(Of DorleMex.XtraBars.BarItem)(Editor, "GestioneCapitoli"))
            Dim Sezioni As Capitoli = Application.OpenForms.OfType(Of Capitoli).Single
            Attendi()
            Clicca(Sezioni, "Modifica")
            Scrivi(Campo(Of DorleMex.XtraEditors.BaseEdit)(Sezioni, "Descrizione"), "Premessa generale")
            Clicca(Sezioni, "Conferma")
            Clicca(Sezioni, "Modifica")
            Scrivi(Campo(Of DorleMex.XtraEditors.BaseEdit)(Sezioni, "Capitolo"), "2")
            AllaProssima("MessageBox", Sub(f)
                                           Messaggio = TestoMessaggio(f)
                                           f.DialogResult = DialogResult.OK
                                       End Sub)
            Clicca(Sezioni, "Conferma")
            Assert.True(Voce(Of ToolBar)(Sezioni, "ConfToolBar").Visible)
            Clicca(Sezioni, "Annulla")
            Sezioni.Close()
            Editor.Close()
        End Using
        Assert.Equal("Violazione di indice, valore già utilizzato. Controllare campo [Sezione]. Impossibile salvare.", Messaggio)
        Assert.Equal({"1 Premessa generale", "2 Criteri"}, Ambiente.Righe(Ambiente.Azienda, "SELECT Capitolo, Descrizione FROM NotaCapitoli WHERE NotaID = 700 ORDER BY Capitolo"))
    End Sub

End Class
