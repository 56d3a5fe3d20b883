''' <summary>
''' The import of a program started as its start script starts it (the locale the script gives the
''' process), behind the licence check.
''' </summary>
<Collection("Programma")>
Public Class ImportazioneTests

    ''' <summary>
    ''' Taking the Programma fixture lets xUnit hand this class the instance shared by the
    ''' "Programma" collection. The parameter itself is not kept.
    ''' </summary>
    Public Sub New(ByVal Prg As Programma)
    End Sub

    ''' <summary>
    ''' Rendiconto.NET: Dati Bilancio of a new statement imports a file through a layout whose
    ''' decimal separator is "," and thousands separator ".", with the amounts exact.
    ''' </summary>
    <Fact>
    Public Sub Rendiconto_ImportiConISeparatoriDelTracciato()
        ' Layout 961 splits fields on ';', reads ',' as the decimal separator and '.' as the
        ' thousands separator. It maps field 1 to CodInterno (the key), field 2 to CodConto and
        ' field 3 to Importo.
        Programma.Dati(Programma.Catalogo, _
            "INSERT INTO Tracciati_Teste (Codice, Sequenza, Descrizione, NomeTabella, TipoFileExt, TipoFlusso, SeparatoreCampo, SeparatoreDecimali, SeparatoreMigliaia, NonImportareRigaSeErrore, TabellaLocale) " & _
            "VALUES (961, 1, 'Saldi', 'DatiBilancio', 0, 0, ';', ',', '.', 'F', 'T')", _
            "INSERT INTO Tracciati_Righe_Parametri (Codice, Sequenza, NomeCampoInt) VALUES (961, 1, 'CodDefinizione')", _
            "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, NomeCampoInt, TipoCampoInt, Chiave) VALUES (961, 1, '01', 1, 'CodInterno', 1, 'T')", _
            "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, NomeCampoInt, TipoCampoInt, Chiave) VALUES (961, 1, '02', 2, 'CodConto', 10, 'F')", _
            "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, NomeCampoInt, TipoCampoInt, Chiave) VALUES (961, 1, '04', 3, 'Importo', 1, 'F')")
        ' Under layout 961, "1;C01;1.000,40" gives CodInterno 1, CodConto C01 and Importo 1000.40,
        ' and "2;F01;200,60" gives 200.60. Step 241 points the import at this same file through
        ' Application.StartupPath.
        File.WriteAllLines(Programma.Percorso("Rendiconto", "Saldi.csv"), {"1;C01;1.000,40", "2;F01;200,60"})
        Try
            ' The program is started with this type and the name DatiBilancio, the shared method
            ' that queues the steps the user takes.
            Programma.Esegui("Rendiconto", "Rendiconto.NET.exe", GetType(ImportazioneTests), "DatiBilancio")
        Finally
            ' The rows are removed whether or not the run passed: the rows first, then the
            ' parameters, then the header of layout 961.
            Programma.Dati(Programma.Catalogo, "DELETE FROM Tracciati_Righe WHERE Codice = 961", "DELETE FROM Tracciati_Righe_Parametri WHERE Codice = 961", "DELETE FROM Tracciati_Teste WHERE Codice = 961")
            ' The fund's statement tables are emptied so that the collection's other tests find no
            ' statement or imported amounts left by this one.
            Programma.Dati(Programma.Fondo, "DELETE FROM DatiBilancio", "DELETE FROM BilanciDatiBilancio", "DELETE FROM DefinizioneDatiExt", "DELETE FROM BilanciRighe", "DELETE FROM BilanciTeste")
        End Try
    End Sub

    ''' <summary>
    ''' Only queues steps through Guida; each is taken in order once its window shows.
    ''' </summary>
    Public Shared Sub DatiBilancio()
        Programma.Impostazioni("Rendiconto.NET")
        ' Queued first, so the main window's step below can only be taken after the login.
        Guida.AccediComeAdmin("LoginRend")
        ' Principale is declared As Object so that _AppMenu and the other members the program's
        ' window adds are reached by late binding.
        Guida.Quando("AppMainRend", Sub(Principale As Object)
                                        ' The layouts' screen, in the screens' language, as where the user made the layout.
                                        Guida.Scegli(Principale._AppMenu.GetBarItem("Tracciati"))
                                        ' Only opening the layouts' screen matters here. Closing
                                        ' it keeps it from being the child that ActiveMdiChild
                                        ' returns in the lines below.
                                        Principale.ActiveMdiChild.Close()
                                        Dim Gestione As Object = Guida.NuovoPredefinito(Principale, Principale._AppMenu.GetBarItem("Rendiconto_Societa"))
                                        ' btnDatiBilancio of the new statement opens the import
                                        ' window as the active child, and the type name is checked
                                        ' next.
                                        Guida.Premi(Gestione, "btnDatiBilancio")
                                        Dim Importa As Form = Principale.ActiveMdiChild
                                        Assert.Equal("ImportaDatiExtRend", Importa.GetType.Name)
                                        ' Selects layout 961, the one the test inserted.
                                        CType(Guida.Controllo(Importa, "LookUpTracciato"), DorleMex.XtraEditors.LookUpEdit).EditValue = 961
                                        Guida.Controllo(Importa, "ButtonEditFile").Text = Path.Combine(Application.StartupPath, "Saldi.csv")
                                        Guida.Controllo(Importa, "txtDescrizione").Text = "Saldi"
                                        ' A message box shown during the import is answered by
                                        ' Guida's timer, which keeps ticking while this step runs.
                                        CType(Guida.Controllo(Importa, "btnImporta"), Button).PerformClick()

                                        ' The check reads through the program's own session
                                        ' connection, so it sees what the import wrote there.
                                        Dim Cmd As New AppDbCommand(Guida.Sessione.EnvConnLocal.Conn.ProviderType)
                                        Cmd.Connection = Guida.Sessione.EnvConnLocal.Conn
                                        Cmd.CommandText = "SELECT CodConto, Importo FROM DatiBilancio ORDER BY CodInterno"
                                        Dim Importati As New List(Of String)
                                        Dim Lettore As IDataReader = Cmd.ExecuteReader
                                        Do While Lettore.Read
                                            ' The invariant culture writes the amount with '.',
                                            ' whatever locale the start script gave the process.
                                            Importati.Add(Lettore(0) & " " & Convert.ToString(Lettore(1), Globalization.CultureInfo.InvariantCulture))
                                        Loop
                                        Lettore.Close()
                                        ' Rows come in CodInterno order (1, then 2): C01 with
                                        ' 1.000,40 read as 1000.40 and F01 with 200,60 read as
                                        ' 200.60, shown with the digits the stored value carries.
                                        Assert.Equal({"C01 1000.40000", "F01 200.60000"}, Importati.ToArray)
                                        ' This is the last queued step, so once it returns no
                                        ' steps are left and Guida sets Esito to "OK".
                                        Principale.Close()
                                    End Sub)
    End Sub

End Class
