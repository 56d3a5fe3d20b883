' Builds a print layout for structure 1 on the Strutture screen, then prints the adjusted balance
' through it and reads the resulting Word file. Database rows, the notes folder and a template
' file are prepared first. The layout, its text and a CONTO formula are then entered through Nota,
' frmNota and FormulaSintassi. Each QuandoAperta handler is registered before the click that opens
' its window, so the nested dialogs are answered as they appear. The test ends by checking the
' printed amount in the document's XML and deleting the layout row.
Imports System.IO.Compression

''' <summary>
''' A Word print layout of the balance's structure made on the Strutture screen (Layout di stampa)
''' and printed through Stampe of the Bilancio Rettificato screen.
''' </summary>
<Collection("Programma")>
Public Class LayoutStrutturaTests
    Private ReadOnly Prg As Programma
    ''' <summary>
    ''' Resolves to the company database for Programma.Azienda, built with PadLeft.
    ''' </summary>
    Private ReadOnly Db As String = Programma.Database(Programma.Azienda)

    Public Sub New(ByVal Prg As Programma)
        Me.Prg = Prg
    End Sub

    <Fact>
    Public Sub Strutture_LayoutDiStampaFattoEStampatoDaDocumentoWord()
        ' Balance 32 gets generated figures and one enabled adjustment, which the print later
        ' reads.
        Rettificato.Crea(Prg, Db, 32)
        ' Each row is deleted before it is inserted, so a rerun starts from the same single-line
        ' structure on account 10/000.
        Programma.Esegui(Programma.Catalogo, "DELETE FROM StruttureTeste WHERE Codice = 1",
                   "INSERT INTO StruttureTeste (Codice, CodStruttura, DescStruttura, TipoCE, CodTradDef, TabellaGlobale, EntitaLocale, TipoStruttura) VALUES (1, 'BASE', 'Struttura base', 0, 1, 'T', 'T', 0)",
                   "DELETE FROM StruttureRighe WHERE Codice = 1",
                   "INSERT INTO StruttureRighe (Codice, Conto, Sottoconto, NaturaConto, TipoConto, Parametro, Escludi, Rettifiche, Somma, CodStile, Decimali, DecimaliSD, VediInConsolid) VALUES (1, '10', '000', 'C', 'A', 0, 'F', 'F', '+', 0, -1, -1, 'F')")
        ' The program's folders of the structures' notes and of the company's Word template.
        Directory.CreateDirectory(Path.Combine(Prg.Cartella, "Strutture Base", "Strutture Nota"))
        Directory.CreateDirectory(Path.Combine(Prg.Cartella, "Documenti", "A781"))
        ' The template is plain RTF text saved under the .Dotx name, in the folder named after the
        ' company's CodAzienda.
        File.WriteAllText(Path.Combine(Prg.Cartella, "Documenti", "A781", "Layout.Dotx"), "{\rtf1\ansi Alfa Spa\par}")
        Dim Main As Form = FinestraPrincipale()
        Dim Env As AppEnv = Prg.NuovoAppEnv(Programma.Azienda)
        Env.ApplContainer = Main
        ' The administrator, to whom the formula window offers every company.
        Env.EnvLogin.UserName = "admin"
        Env.EnvLogin.Password = "admin"
        ' Logging in as admin is what lets the formula window offer every company.
        Env.EnvLogin.GetLogin(Env.EnvConnGlobal.Conn, Env.CodiceApplicazione)

        ' Strutture › Layout di stampa: a new layout of structure 1, its text typed in the editor, the
        ' formula made in the formula window on the account 10 picked among the structure's.
        Dim s As New StruttureTeste With {.MdiParent = Main, .AppEnv = Env}
        s.Show()
        Attendi()
        DoppioClicRiga(s.ListGrid.GridView2, "Codice", 1)
        Premi(s, "CmdToolBar", Membro(s, "btnLayout"))
        ' Single also asserts that exactly one Nota window opened.
        Dim l As Nota = Main.MdiChildren.OfType(Of Nota).Single
        Premi(l, "CmdToolBar", Membro(l, "Inserisci"))
        Scrivi(Membro(l, "txtDescrizione"), "Relazione della struttura")
        Premi(l, "ConfToolBar", Membro(l, "Conferma"))
        Premi(l, "CmdToolBar", Membro(l, "btnTesto"))
        Dim Editor As frmNota = Main.MdiChildren.OfType(Of frmNota).Single
        Assert.Equal("Dettaglio Layout di stampa", Editor.Text)
        Editor.rtPad.SelectedText = "Crediti: "
        QuandoAperta(Of FormulaSintassi)(Sub(fs)
                                             Dim Funzioni As DevExpress.XtraGrid.Views.Grid.GridView = CType(Membro(fs, "ZoomGrid"), AppComponents.AppGrid).GridView2
                                             For i As Integer = 0 To Funzioni.RowCount - 1
                                                 ' Null rows are skipped, and if several rows
                                                 ' matched, the last one would keep the focus.
                                                 If Funzioni.GetDataRow(i) IsNot Nothing AndAlso Funzioni.GetDataRow(i)("Sintassi") = "CONTO(Conto)" Then Funzioni.FocusedRowHandle = i
                                             Next
                                             ' Structure 1 has only account 10, so row 0 of the
                                             ' account picker is that account, giving CONTO('10')
                                             ' below.
                                             QuandoAperta(Of SelezionaConto)(Sub(c)
                                                                                 Focus(c.ListGrid, 0)
                                                                                 DoppioClic(c.ListGrid, 0)
                                                                             End Sub)
                                             ' The conto button's private handler is invoked
                                             ' through reflection, which opens SelezionaConto and
                                             ' fires the handler registered above.
                                             GetType(FormulaSintassi).GetMethod("RepositoryItemConto_ButtonPressed", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(fs, {Nothing, Nothing})
                                             CType(Membro(fs, "CheckEdit3"), DorleMex.XtraEditors.BaseEdit).EditValue = True
                                             CType(Membro(fs, "Button1"), Button).PerformClick()
                                             CType(Membro(fs, "Button3"), Button).PerformClick()
                                         End Sub)
        Dim Formula As Object = Membro(Editor, "Formula")
        Dim Voce As Object = Formula.Links(0)
        ' Invoking the link's private click handler inserts the built formula at the caret after
        ' "Crediti: ".
        Voce.GetType.GetMethod("OnLinkClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Voce, Nothing)
        Assert.Equal("Crediti: < Formula : Valuta;CONTO('10') >", Editor.rtPad.Text.Trim)
        ' Closed, its text saved at the question.
        RispondiAlMessaggio(DialogResult.Yes)
        Editor.Close()
        l.Close()
        s.Close()

        ' Stampe › Documento Word of the adjusted balance lists it and prints through it.
        Dim f As GestioneRettificato = Rettificato.Apri(Prg.NuovoAppEnv(Programma.Azienda), Main, 32)
        Rettificato.Genera(f)
        Dim Documento As String = Path.Combine(Prg.Cartella, "Documenti", "A781", "2023 12", "Bilancio 32 (32).Docx")
        ' A leftover file would let the assertion pass on an old print.
        If File.Exists(Documento) Then File.Delete(Documento)
        ' Inside the layout list, the parameters window is confirmed and the message answered
        ' before the new layout's row is double-clicked.
        QuandoAperta(Of AppWindows.ZoomForm)(Sub(z)
                                                  QuandoAperta(Of ParametriLayout)(Sub(p) CType(Membro(p, "Button1"), Button).PerformClick())
                                                  RispondiAlMessaggio(DialogResult.OK)
                                                  DoppioClicRiga(z.ZoomGrid.GridView2, "Descrizione", "Relazione della struttura")
                                              End Sub)
        Clicca(Membro(f, "MenuItem1"))
        ' Pumps the message loop twenty times so the print can finish writing the file.
        For i As Integer = 1 To 20
            Attendi()
        Next
        Dim Xml As String
        Using Zip As ZipArchive = ZipFile.OpenRead(Documento)
            Using Lettore As New StreamReader(Zip.GetEntry("word/document.xml").Open)
                Xml = Lettore.ReadToEnd
            End Using
        End Using
        ' Stripping every tag joins text that Word may split across runs before the formatted
        ' amount is searched.
        Assert.Contains("Crediti: " & Format(310.8D, Env.FormatoValuta), Text.RegularExpressions.Regex.Replace(Xml, "<[^>]*>", ""))
        f.Close()
        Main.Close()
        ' The structure's layouts are left as the other tests of Stampe find them.
        Programma.Esegui(Programma.Catalogo, "DELETE FROM Nota WHERE Descrizione = 'Relazione della struttura'")
    End Sub
End Class
