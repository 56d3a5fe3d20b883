''' <summary>
''' The picker of the extra data linked to a balance, as the formula editor opens it: definitions
''' with their items, an item taken by a double click.
''' </summary>
<Collection("Programma")>
Public Class SelezionaDatiExtraTests
    ''' <summary>
    ''' Fixture of the "Programma" collection, shared by its tests; here only its NuovoAppEnv is
    ''' used, while Database and Esegui are called on the type.
    ''' </summary>
    Private ReadOnly Prg As Programma

    Public Sub New(ByVal Prg As Programma)
        Me.Prg = Prg
    End Sub

    <Fact>
    Public Sub DoppioClicSuUnDato_LoRestituisce()
        Dim Db As String = Programma.Database(Programma.Azienda)
        ' The deletes clear rows left under the same codes by an earlier run, so the inserts do
        ' not collide and balance 40 is linked to a single definition, 41, with its two items DIP
        ' and ORE.
        Programma.Esegui(Db, "DELETE FROM DefinizioneDatiExt WHERE Codice = 41", "DELETE FROM DatiExtra WHERE CodDefinizione = 41", "DELETE FROM BilanciDatiExtra WHERE BilancioID = 40",
                   "INSERT INTO DefinizioneDatiExt (Codice, Descrizione, Tipo) VALUES (41, 'Dipendenti', 1)",
                   "INSERT INTO DatiExtra (CodDefinizione, CodInterno, Codice, Descrizione, Valore) VALUES (41, 1, 'DIP', 'Numero dipendenti', 12)",
                   "INSERT INTO DatiExtra (CodDefinizione, CodInterno, Codice, Descrizione, Valore) VALUES (41, 2, 'ORE', 'Ore lavorate', 20000)",
                   "INSERT INTO BilanciDatiExtra (BilancioID, DatiExtraID) VALUES (40, 41)")
        Dim Env As AppEnv = Prg.NuovoAppEnv(Programma.Azienda)
        Dim Scelti As New List(Of String)
        Dim s As New SelezionaDatiExtra
        ' Each row the picker raises adds "Codice Descrizione", so the final assertion also proves
        ' that exactly one row came out.
        AddHandler s.SelectedRow, Sub(ByRef Riga As DataRow) Scelti.Add(Riga("Codice") & " " & Riga("Descrizione"))
        s.AppEnv = Env
        s.BilancioID = 40
        ' Registered before ShowDialog, which blocks; the callback drives the open form. Expanding
        ' master row 0 shows the items of definition 41, and child handle 1 is the one the double
        ' click takes, ORE by the assertion.
        QuandoAperta(Of SelezionaDatiExtra)(Sub(f)
                                                Assert.Equal(1, f.ListGrid.MasterView.RowCount)
                                                f.ListGrid.MasterView.SetMasterRowExpanded(0, True)
                                                Attendi()
                                                f.ListGrid.ChildView("DatiExtraTeste_DatiExtra").FocusedRowHandle = 1
                                                Focus(f.ListGrid, 1)
                                                DoppioClic(f.ListGrid, 1)
                                            End Sub)
        s.ShowDialog()

        Assert.Equal({"ORE Ore lavorate"}, Scelti)
    End Sub
End Class
