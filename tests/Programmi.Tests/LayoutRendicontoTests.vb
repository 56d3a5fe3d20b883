''' <summary>
''' Rendiconto.NET behind the licence check: a print layout of the statement structure made on the
''' Strutture screen (Layout di stampa) is offered by Stampe of the Rendiconto Rettificato screen,
''' which opens the funds' layout parameters.
''' </summary>
<Collection("Programma")>
Public Class LayoutRendicontoTests

    Public Sub New(ByVal Prg As Programma)
    End Sub

    <Fact>
    Public Sub Rendiconto_LayoutDellaStrutturaNelleStampe()
        ' A statement of the fund on structure 1 in the period, taken away again at the end.
        Programma.Dati(Programma.Fondo, "INSERT INTO BilanciTeste (Codice, DescBilancio, CodStruttura, CodTradDef, Tipo, Periodo, CodPrimaDivisa, CodSecondaDivisa, Origine, Ambito, PerConsolidare) VALUES (90, 'Rendiconto per le stampe', 1, 1, 1, 501, 'EUR', 'EUR', 0, 0, 'F')")
        Try
            ' The scenario is the shared method LayoutNelleStampe, run inside the started program.
            Programma.Esegui("Rendiconto", "Rendiconto.NET.exe", GetType(LayoutRendicontoTests), "LayoutNelleStampe")
        Finally
            ' Removes statement 90 and the Nota rows of Tipo 2 whether or not the run passed.
            Programma.Dati(Programma.Fondo, "DELETE FROM BilanciTeste WHERE Codice = 90")
            Programma.Dati(Programma.Catalogo, "DELETE FROM Nota WHERE Tipo = 2")
        End Try
    End Sub

    Public Shared Sub LayoutNelleStampe()
        Programma.Impostazioni("Rendiconto.NET")
        Guida.AccediComeAdmin("LoginRend")
        Guida.Quando("AppMainRend", Sub(Principale As Object)
                                        Guida.Scegli(Principale._AppMenu.GetBarItem("Strutture_Rendiconto"))
                                        ' btnLayout on the structures screen opens the layout
                                        ' window, and its class name is checked next.
                                        Guida.Premi(Principale.ActiveMdiChild, "btnLayout")
                                        Dim Layout As Object = Principale.ActiveMdiChild
                                        Assert.Equal("Nota", Layout.GetType.Name)
                                        Guida.Premi(Layout, "Inserisci")
                                        Dim Descrizione As Object = Guida.Controllo(Layout, "txtDescrizione")
                                        ' Focus moves to the editor before its value is set, as
                                        ' when a user types into it.
                                        Layout.ActiveControl = Descrizione
                                        Descrizione.EditValue = "Rendiconto per il consiglio"
                                        Guida.Premi(Layout, "Conferma")
                                        ' An empty Guida.Messaggi means no message box appeared
                                        ' while the layout was saved.
                                        Assert.Empty(Guida.Messaggi)
                                        Guida.Scegli(Principale._AppMenu.GetBarItem("Rendiconto_Rettificato"))
                                        Dim Rettificato As Object = Principale.ActiveMdiChild
                                        ' Focuses the row whose Codice is 90, the statement the
                                        ' test inserted. If no row matches, the focus stays where
                                        ' it was.
                                        For i As Integer = 0 To Rettificato.ListGrid.GridView2.RowCount - 1
                                            If Rettificato.ListGrid.GridView2.GetDataRow(i)("Codice") = 90 Then Rettificato.ListGrid.GridView2.FocusedRowHandle = i
                                        Next
                                        Guida.Premi(Rettificato, "btnStampe")
                                    End Sub)
        Guida.Quando("ZoomForm", Sub(Zoom As Object)
                                     ' Exactly one layout is offered: the one saved on the
                                     ' structures screen above.
                                     Assert.Equal(1, Zoom.ZoomGrid.GridView2.RowCount)
                                     Assert.Equal("Rendiconto per il consiglio", Zoom.ZoomGrid.GridView2.GetDataRow(0)("Descrizione"))
                                     ' SelectFocusedRow is deferred with Dopo so that this step
                                     ' returns first. Guida counts a step as busy until its action
                                     ' returns, so a modal window opened inside the step would
                                     ' keep the ParametriLayout step from ever being taken.
                                     Guida.Dopo(Zoom, Sub() Zoom.GetType.GetMethod("SelectFocusedRow", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Zoom, Nothing))
                                 End Sub)
        Guida.Quando("ParametriLayout", Sub(Parametri)
                                           ' Quando also matches a window whose class or base
                                           ' class is named ParametriLayout, so this pins the
                                           ' exact class, ParametriLayoutRend.
                                           Assert.Equal("ParametriLayoutRend", Parametri.GetType.Name)
                                           Parametri.Close()
                                       End Sub)
        ' A second step on the main window, taken only after the parameters window has been
        ' closed. Being the last step, it lets Guida record Esito "OK".
        Guida.Quando("AppMainRend", Sub(Principale) Principale.Close())
    End Sub

End Class
