' RtfToWord turns the text of the shared rich text control rtfDocument into a Word document built
' from a template. It walks the text tag by tag with FindTag, writing the plain RTF between tags
' and then acting on each tag. A tag can produce a page or column break, or a table built from
' database data by the TabelleToWord or TabelleToDocMgr overloads. The class fields TypeTag and
' CurrentTag carry the tag just found, and the fields Version and docMgr are also set here. One
' route pastes each segment through the clipboard into a live Word document. The other builds the
' content in a DocumentMgr, saves it to disk, then opens the template in Word, inserts that file
' into it and saves again. On failure Word is shut down and the caller gets a new Word instance
' back through objWordApp.
Imports System.Runtime.InteropServices.Marshal
Imports AppComponents
Imports DorleMex.XtraEditors
Imports DorleMex.Utils
Imports DocumentManager
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports Word = Microsoft.Office.Interop.Word
Imports CrystalDecisions.Windows.Forms
Imports System.IO
Imports AppDB.ADODB
Imports System.Data.SqlClient
Imports System.Data.OleDb

Namespace AppBase
Partial Public Class ToWord

    ''' <summary>
    ''' objWordApp is ByRef because the error handler replaces it with a new Word.Application. Conn
    ''' is the connection handed to the table writers, except for company tables, which get their
    ''' own connection. DotName is the template path and DocName the output path. For Word 12 and
    ''' later, both get "x" appended in the first route. In the second route only the template does,
    ''' and DocName's extension is replaced.
    ''' </summary>
    Public Sub RtfToWord(ByVal Conn As AppDb.AppDbConnection, ByRef objWordApp As Object, ByVal DotName As String, ByVal DocName As String, ByVal IsApplicationVisible As Boolean)
        '******* Scrittura del documento Word
        Dim CurrentPos As Integer = 0
        Dim LastPos As Integer = 0
        ' While True, text segments and tags are skipped. It is set on a TabellaDuplicaOpen tag
        ' and cleared on a TabellaDuplicaClose tag.
        Dim FlagPrintRTF As Boolean = False
        ' Selects the route. True uses the clipboard route that pastes into a live Word document.
        ' False uses the DocumentMgr route.
        Dim UseWordObj As Boolean = False

        Dim p As String
        Dim oDoc As Word.Document
        Dim _formato As Integer

        Dim NomeF As String

        Try
            ' Keeps only the part of the Word version before the first dot, so "16.0" gives "16".
            ' That value picks the template suffix, the save format and the error message suffix.
            Version = objWordApp.Application.Version.Split(".")(0)

            If UseWordObj Then
                MsgBox("Generazione documento Word... ver. " & Version)
                '****** Nel caso di Office 2007 e Office 2008 entrambi riportano 12.0.+nnnn numero build
                '****** Quindi poco indicativo
                '****** Per Office 2003 è 11.0.+Nn 
                '****** Per Office 2000 è 9.0.+nn                 
                objWordApp.Application.Visible = IsApplicationVisible
                ' For Word 12 and later, both file names get "x" appended. With DotName
                ' "C:\t\Nota.dot" the template opened is "C:\t\Nota.dotx".
                If Version >= "12" Then
                    _formato = Word.WdSaveFormat.wdFormatDocumentDefault
                    objWordApp.Documents.Add(DotName & "x", 0)
                    objWordApp.ActiveDocument.SaveAs(DocName & "x", _formato)
                Else
                    objWordApp.Documents.Add(DotName, 0)
                    objWordApp.ActiveDocument.SaveAs(DocName, Word.WdSaveFormat.wdFormatDocument)
                End If

                ' The first search starts at position 0, so any text before the first tag is
                ' written on the first pass.
                CurrentPos = FindTag(LastPos)
                Do While CurrentPos > -1
                    '* imposta la selezione sull'rtf
                    rtfDocument.SelectionStart = LastPos
                    ' The selection covers only the text between the end of the previous tag and
                    ' the start of this one. It is empty when two tags are adjacent.
                    rtfDocument.SelectionLength = CurrentPos - LastPos
                    ' Inside a duplicate block nothing is written, but LastPos still moves past
                    ' each tag. The skipped text is therefore never revisited.
                    If Not FlagPrintRTF Then
                        '* copia negli appunti la selezione e la incolla in Word
                        rtfDocument.Copy()
                        ' The segment travels through the system clipboard, so whatever the
                        ' clipboard held before is overwritten.
                        objWordApp.Selection.Paste()

                        '* ora modifica l'orientamento della pagina se necessario
                        objWordApp.Selection.PageSetup.Orientation = IIf(OrientamentoOrizzontale = "T", Word.WdOrientation.wdOrientLandscape, Word.WdOrientation.wdOrientPortrait)

                        '* imposta la gestione delle colonne
                        If FoglioInColonne = "T" Then
                            SetTextColumns(objWordApp)
                        End If

                        '* ora tratta i salti pagina 
                        Select Case TypeTag
                            Case AppComponents.EnhRichTextBox.TipoTag.PageBreak
                                objWordApp.Selection.InsertBreak(Word.WdBreakType.wdPageBreak)
                                objWordApp.Selection.TypeParagraph()
                            Case AppComponents.EnhRichTextBox.TipoTag.ColumnBreak
                                objWordApp.Selection.InsertBreak(Word.WdBreakType.wdColumnBreak)
                            Case AppComponents.EnhRichTextBox.TipoTag.Tabella
                                Select Case TipoNota
                                    Case AppDBBaseClass.Nota.TipoNota.Locale
                                        '******** Scrittura delle tabelle generiche con tabelle tratte da bilancio facendo riferimento alla società
                                        TabelleToWord(Conn, objWordApp, _
                                                   GetTabParm(Trim(Mid(CurrentTag, Len("< Tabella : ") + 1, Len(CurrentTag) - Len("< Tabella : ") - 1))), 1)
                                    Case AppDBBaseClass.Nota.TipoNota.Layout
                                        '******* Scrittura delle tabelle normali
                                        TabelleToWord(objWordApp, GetTabParm(Trim(Mid(CurrentTag, Len("< Tabella : ") + 1, Len(CurrentTag) - Len("< Tabella : ") - 1))), -3)
                                End Select
                            Case AppComponents.EnhRichTextBox.TipoTag.TabeBilancio
                                Select Case TipoNota
                                    Case AppDBBaseClass.Nota.TipoNota.Locale
                                        ' Individual-scope statements use mode 2 and all other
                                        ' scopes use mode 5. Both read the same table spec after
                                        ' the "< Tabella Bilancio : " prefix.
                                        If TestaBilancioColl("Ambito") = AppDBBaseClass.BilanciTeste.TipoAmbito.AmbitoIndividuale Then
                                            '******** Scrittura delle tabelle generiche con tabelle tratte da bilancio facendo riferimento al bilancio corrente
                                            TabelleToWord(Conn, objWordApp, _
                                                       GetTabParm(Trim(Mid(CurrentTag, Len("< Tabella Bilancio : ") + 1, Len(CurrentTag) - Len("< Tabella Bilancio : ") - 1))), 2)
                                        Else
                                            TabelleToWord(Conn, objWordApp, _
                                                     GetTabParm(Trim(Mid(CurrentTag, Len("< Tabella Bilancio : ") + 1, Len(CurrentTag) - Len("< Tabella Bilancio : ") - 1))), 5)

                                        End If
                                End Select
                            Case AppComponents.EnhRichTextBox.TipoTag.TabeBilancioTraslato
                                Select Case TipoNota
                                    Case AppDBBaseClass.Nota.TipoNota.Locale
                                        ' The prefix "< Tabella Società : " is 20 characters. Mid
                                        ' starts at character 21 and drops the final character.
                                        ' For the 25-character tag "< Tabella Società : 5;T1>" it
                                        ' yields "5;T1".
                                        Dim sTag As String = Mid(CurrentTag, Len("< Tabella Società : ") + 1, Len(CurrentTag) - Len("< Tabella Società : ") - 1)
                                        Dim Parms() As String = sTag.Split(";")
                                        ' The first field is the company code and the second the
                                        ' table. A third and fourth field are joined back on with
                                        ' ";" to form the table spec. A fifth or later field is
                                        ' ignored.
                                        If Parms.Length >= 2 Then
                                            Dim CodSocieta_M As String = Parms(0).Trim
                                            Dim sTabella As String = Parms(1).Trim
                                            If Parms.Length >= 3 Then
                                                sTabella &= ";" & Parms(2).Trim
                                            End If
                                            If Parms.Length >= 4 Then
                                                sTabella &= ";" & Parms(3).Trim
                                            End If
                                            ' Looks up the aggregation rule that links the current
                                            ' statement (TestaBilancioColl("Codice")) to this
                                            ' company in the local database. Without a matching
                                            ' row the tag writes nothing.
                                            Dim RegoleAggregazione As New AppDBBaseClass.RegoleAggregazione(AppEnv.EnvConnLocal.Conn, "RegoleAggregazione")
                                            RegoleAggregazione.WhereString = "BilancioID=? AND CodAzienda=?"
                                            RegoleAggregazione.Param(0) = TestaBilancioColl("Codice")
                                            RegoleAggregazione.Param(1) = CodSocieta_M
                                            RegoleAggregazione.GetTable()
                                            If RegoleAggregazione.GetDataTable.Rows.Count > 0 Then
                                                Dim env As New AppObject.EnvConn(AppEnv.CodiceApplicazione)
                                                ' Each company has its own connection named "Merger"
                                                ' plus its code padded to three digits, so "7" opens
                                                ' "Merger007". PadLeft never shortens a longer code.
                                                env.EnvConnOpen("Merger" & CodSocieta_M.PadLeft(3, "0"))
                                                Dim Bilancio As New AppDBBaseClass.BilanciTeste(env.Conn, "BilanciTeste")
                                                Bilancio.WhereString = "Codice=?"
                                                Bilancio.Param(0) = RegoleAggregazione.Item("CodBilancio")
                                                ' Loads the company's statement header whose Codice
                                                ' is the CodBilancio taken from the aggregation
                                                ' rule.
                                                Bilancio.GetTable()
                                                If Bilancio.GetDataTable.Rows.Count > 0 Then
                                                    '******* Scrittura delle tabelle generiche con tabelle tratte da bilancio facendo riferimento alla società
                                                    TabelleToWord(env.Conn, objWordApp, _
                                                               GetTabParm(sTabella), 2, Bilancio.GetDataTable.Rows(0))
                                                End If
                                            End If
                                        End If
                                End Select
                            Case AppComponents.EnhRichTextBox.TipoTag.TabellaGenerica
                                Select Case TipoNota
                                    Case AppDBBaseClass.Nota.TipoNota.Locale
                                        ' The prefix "< Tabella Generica : " is 21 characters. The
                                        ' remainder, minus its last character, is split on ";"
                                        ' into company name, statement token and table spec.
                                        Dim sTag As String = Mid(CurrentTag, Len("< Tabella Generica : ") + 1, Len(CurrentTag) - Len("< Tabella Generica : ") - 1)
                                        Dim Parms() As String = sTag.Split(";")
                                        If Parms.Length >= 3 Then
                                            Dim ragsoc As String = Parms(0).Trim
                                            Dim tab As String = Parms(1).Trim
                                            ' The statement code is the part of the second field
                                            ' before its first comma, with its first character
                                            ' removed. "B12,abc" gives "12". CInt at the query
                                            ' below throws on a non-numeric code, and the outer
                                            ' handler then catches it.
                                            Dim CodBilancio As String = tab.Split(",")(0).Substring(1)
                                            Dim sTabella As String = Parms(2).Trim
                                            If Parms.Length >= 4 Then
                                                sTabella &= ";" & Parms(3).Trim
                                            End If
                                            If Parms.Length >= 5 Then
                                                sTabella &= ";" & Parms(4).Trim
                                            End If

                                            ' The company list is read through the global
                                            ' connection. The company name from the tag is turned
                                            ' into the numeric code used to build the Merger
                                            ' connection name.
                                            Dim x As New AppDBBaseClass.Aziende(AppEnv.EnvConnGlobal.Conn, "ToWord_Aziende")
                                            x.GetTable()
                                            Dim CodAzienda As Integer = x.GetCodiceByCodAzienda(ragsoc)
                                            Dim env As New AppObject.EnvConn(AppEnv.CodiceApplicazione)
                                            env.EnvConnOpen("Merger" & CodAzienda.ToString.PadLeft(3, "0"))
                                            Dim Bilancio As New AppDBBaseClass.BilanciTeste(env.Conn, "BilanciTeste")
                                            Bilancio.WhereString = "Codice=?"
                                            Bilancio.Param(0) = CInt(CodBilancio)
                                            Bilancio.GetTable()
                                            If Bilancio.GetDataTable.Rows.Count > 0 Then
                                                '******* Scrittura delle tabelle generiche con tabelle tratte da bilancio facendo riferimento alla società
                                                TabelleToWord(env.Conn, objWordApp, _
                                                           GetTabParm(sTabella), 1, Bilancio.GetDataTable.Rows(0))
                                            End If
                                        End If
                                End Select
                        End Select
                    End If
                    ' The flags change only after the tag has been handled. The text before an
                    ' Open tag is still written, and the text before a Close tag is not.
                    If TypeTag = AppComponents.EnhRichTextBox.TipoTag.TabellaDuplicaOpen Then
                        FlagPrintRTF = True
                    End If
                    If TypeTag = AppComponents.EnhRichTextBox.TipoTag.TabellaDuplicaClose Then
                        FlagPrintRTF = False
                    End If
                    ' Moves past the whole tag text, so the tag itself never appears in the
                    ' output.
                    LastPos = CurrentPos + CurrentTag.Length
                    CurrentPos = FindTag(LastPos)
                Loop
                ' Writes whatever follows the last tag. A document with no tags at all is written
                ' here in one piece.
                If LastPos < rtfDocument.TextLength Then
                    '* se c'è un ultimo testo lo scrive
                    rtfDocument.SelectionStart = LastPos
                    rtfDocument.SelectionLength = rtfDocument.TextLength - LastPos

                    rtfDocument.Copy()
                    objWordApp.Selection.Paste()
                End If

                '* se è richiesto l'auto paragraph format lo esegue
                If AutoParagraphFormat Then
                    ' Paragraph spacing is applied once, after all content is in place, using the
                    ' class fields LineSpacingRule and LineSpacing.
                    SetParagraphFormat(objWordApp, LineSpacingRule, LineSpacing)
                End If

                objWordApp.ActiveDocument.Save()
                objWordApp.ActiveDocument.Close()
                ' This route saves and closes the document but leaves Word running, and it returns
                ' before the shutdown done by the other route.
                Exit Sub
            Else
                ' A fresh DocumentMgr is created on every call and stored in the class field
                ' docMgr, which the TabelleToDocMgr overloads also write into.
                docMgr = New DocumentMgr

                docMgr.NewDocument()
                LastPos = 0
                CurrentPos = FindTag(LastPos)
                ' Each pass writes the text from LastPos up to the tag at CurrentPos and then acts
                ' on that tag. The loop stops as soon as FindTag returns -1.
                Do While CurrentPos > -1
                    '* imposta la selezione sull'rtf
                    rtfDocument.SelectionStart = LastPos
                    rtfDocument.SelectionLength = CurrentPos - LastPos
                    ' Segments are passed as RTF markup (SelectedRtf), so no clipboard is involved
                    ' in this route.
                    If Not FlagPrintRTF Then
                        '* inserisce la selezione RTF
                        docMgr.AppendRtfText(rtfDocument.SelectedRtf)

                        '* ora modifica l'orientamento della pagina se necessario
                        docMgr.SetLandscape(IIf(OrientamentoOrizzontale = "T", True, False))

                        '* imposta la gestione delle colonne
                        If FoglioInColonne = "T" Then
                            docMgr.SetColumnLayout(0.2F, 2)
                        End If

                        '* ora tratta i salti pagina 
                        Select Case TypeTag
                            Case AppComponents.EnhRichTextBox.TipoTag.PageBreak
                                docMgr.InsertPageBreak()
                            Case AppComponents.EnhRichTextBox.TipoTag.ColumnBreak
                                docMgr.InsertColumnBreak()
                            ' The table spec is the tag text minus the 12-character "< Tabella : "
                            ' prefix and minus its last character. For a 20-character tag, Mid
                            ' takes characters 13 to 19. Only Locale and Layout notes
                            ' produce a table; other note types write nothing for this tag.
                            Case AppComponents.EnhRichTextBox.TipoTag.Tabella
                                Select Case TipoNota
                                    Case AppDBBaseClass.Nota.TipoNota.Locale
                                        '******** Scrittura delle tabelle generiche con tabelle tratte da bilancio facendo riferimento alla società
                                        TabelleToDocMgr(Conn, _
                                                      GetTabParm(Trim(Mid(CurrentTag, Len("< Tabella : ") + 1, Len(CurrentTag) - Len("< Tabella : ") - 1))), 1)
                                    Case AppDBBaseClass.Nota.TipoNota.Layout
                                        '******* Scrittura delle tabelle normali
                                        TabelleToDocMgr(GetTabParm(Trim(Mid(CurrentTag, Len("< Tabella : ") + 1, Len(CurrentTag) - Len("< Tabella : ") - 1))), -3)
                                End Select
                            ' The spec is cut the same way after the "< Tabella Bilancio : "
                            ' prefix. Only Locale notes produce a table. Mode 2 is used when the
                            ' current statement's Ambito is individual, and 5 otherwise.
                            Case AppComponents.EnhRichTextBox.TipoTag.TabeBilancio
                                Select Case TipoNota
                                    Case AppDBBaseClass.Nota.TipoNota.Locale
                                        If TestaBilancioColl("Ambito") = AppDBBaseClass.BilanciTeste.TipoAmbito.AmbitoIndividuale Then
                                            '******** Scrittura delle tabelle generiche con tabelle tratte da bilancio facendo riferimento al bilancio corrente
                                            TabelleToDocMgr(Conn, _
                                                       GetTabParm(Trim(Mid(CurrentTag, Len("< Tabella Bilancio : ") + 1, Len(CurrentTag) - Len("< Tabella Bilancio : ") - 1))), 2)
                                        Else
                                            TabelleToDocMgr(Conn, _
                                                     GetTabParm(Trim(Mid(CurrentTag, Len("< Tabella Bilancio : ") + 1, Len(CurrentTag) - Len("< Tabella Bilancio : ") - 1))), 5)

                                        End If
                                End Select
                            Case AppComponents.EnhRichTextBox.TipoTag.TabeBilancioTraslato
                                ' Same parsing and lookups as in the clipboard route. The only
                                ' difference is that the table is appended to docMgr instead of
                                ' being pasted into Word.
                                Select Case TipoNota
                                    Case AppDBBaseClass.Nota.TipoNota.Locale
                                        Dim sTag As String = Mid(CurrentTag, Len("< Tabella Società : ") + 1, Len(CurrentTag) - Len("< Tabella Società : ") - 1)
                                        Dim Parms() As String = sTag.Split(";")
                                        If Parms.Length >= 2 Then
                                            Dim CodSocieta_M As String = Parms(0).Trim
                                            Dim sTabella As String = Parms(1).Trim
                                            If Parms.Length >= 3 Then
                                                sTabella &= ";" & Parms(2).Trim
                                            End If
                                            If Parms.Length >= 4 Then
                                                sTabella &= ";" & Parms(3).Trim
                                            End If
                                            ' The aggregation rule comes from the local connection
                                            ' and the statement header from the company's Merger
                                            ' connection. The table writer gets the company
                                            ' connection, not Conn.
                                            Dim RegoleAggregazione As New AppDBBaseClass.RegoleAggregazione(AppEnv.EnvConnLocal.Conn, "RegoleAggregazione")
                                            RegoleAggregazione.WhereString = "BilancioID=? AND CodAzienda=?"
                                            RegoleAggregazione.Param(0) = TestaBilancioColl("Codice")
                                            RegoleAggregazione.Param(1) = CodSocieta_M
                                            RegoleAggregazione.GetTable()
                                            If RegoleAggregazione.GetDataTable.Rows.Count > 0 Then
                                                Dim env As New AppObject.EnvConn(AppEnv.CodiceApplicazione)
                                                env.EnvConnOpen("Merger" & CodSocieta_M.PadLeft(3, "0"))
                                                Dim Bilancio As New AppDBBaseClass.BilanciTeste(env.Conn, "BilanciTeste")
                                                Bilancio.WhereString = "Codice=?"
                                                Bilancio.Param(0) = RegoleAggregazione.Item("CodBilancio")
                                                Bilancio.GetTable()
                                                If Bilancio.GetDataTable.Rows.Count > 0 Then
                                                    '******* Scrittura delle tabelle generiche con tabelle tratte da bilancio facendo riferimento alla società
                                                    TabelleToDocMgr(env.Conn, _
                                                               GetTabParm(sTabella), 2, Bilancio.GetDataTable.Rows(0))
                                                End If
                                            End If
                                        End If
                                End Select
                            Case AppComponents.EnhRichTextBox.TipoTag.TabellaGenerica
                                Select Case TipoNota
                                    Case AppDBBaseClass.Nota.TipoNota.Locale
                                        Dim sTag As String = Mid(CurrentTag, Len("< Tabella Generica : ") + 1, Len(CurrentTag) - Len("< Tabella Generica : ") - 1)
                                        Dim Parms() As String = sTag.Split(";")
                                        If Parms.Length >= 3 Then
                                            Dim ragsoc As String = Parms(0).Trim
                                            Dim tab As String = Parms(1).Trim
                                            ' The same token rule applies: with "B12,abc" the code
                                            ' is "12". A token without a comma is used whole,
                                            ' minus its first character.
                                            Dim CodBilancio As String = tab.Split(",")(0).Substring(1)
                                            Dim sTabella As String = Parms(2).Trim
                                            If Parms.Length >= 4 Then
                                                sTabella &= ";" & Parms(3).Trim
                                            End If
                                            If Parms.Length >= 5 Then
                                                sTabella &= ";" & Parms(4).Trim
                                            End If

                                            ' A separate Aziende instance is loaded in full on
                                            ' each such tag. With several generic tags, the
                                            ' company list is read once per tag.
                                            Dim x As New AppDBBaseClass.Aziende(AppEnv.EnvConnGlobal.Conn, "ToWord_Aziende")
                                            x.GetTable()
                                            Dim CodAzienda As Integer = x.GetCodiceByCodAzienda(ragsoc)
                                            Dim env As New AppObject.EnvConn(AppEnv.CodiceApplicazione)
                                            env.EnvConnOpen("Merger" & CodAzienda.ToString.PadLeft(3, "0"))
                                            Dim Bilancio As New AppDBBaseClass.BilanciTeste(env.Conn, "BilanciTeste")
                                            Bilancio.WhereString = "Codice=?"
                                            Bilancio.Param(0) = CInt(CodBilancio)
                                            Bilancio.GetTable()
                                            If Bilancio.GetDataTable.Rows.Count > 0 Then
                                                '******* Scrittura delle tabelle generiche con tabelle tratte da bilancio facendo riferimento alla società
                                                TabelleToDocMgr(env.Conn, _
                                                           GetTabParm(sTabella), 1, Bilancio.GetDataTable.Rows(0))
                                            End If
                                        End If
                                End Select
                        End Select
                    End If
                    If TypeTag = AppComponents.EnhRichTextBox.TipoTag.TabellaDuplicaOpen Then
                        FlagPrintRTF = True
                    End If
                    If TypeTag = AppComponents.EnhRichTextBox.TipoTag.TabellaDuplicaClose Then
                        FlagPrintRTF = False
                    End If


                    ' LastPos now points just after the tag, and the next search starts there.
                    LastPos = CurrentPos + CurrentTag.Length
                    CurrentPos = FindTag(LastPos)
                Loop

                If LastPos < rtfDocument.TextLength Then
                    '* se c'è un ultimo testo lo scrive
                    rtfDocument.SelectionStart = LastPos
                    rtfDocument.SelectionLength = rtfDocument.TextLength - LastPos

                    '* inserisce la selezione RTF
                    docMgr.AppendRtfText(rtfDocument.SelectedRtf)
                End If

                '* se è richiesto l'auto paragraph format lo esegue
                If AutoParagraphFormat Then
                    docMgr.SetParagraphFormat(LineSpacingRule, LineSpacing)
                End If

                ' Splits DocName so the extension can be replaced. "C:\out\Nota.doc" gives p
                ' "C:\out\" and NomeF "Nota".
                p = Path.GetDirectoryName(DocName) & Path.DirectorySeparatorChar
                NomeF = Path.GetFileNameWithoutExtension(DocName)
                ' Missing.Value fills the optional COM arguments that are left unset.
                Dim oMissing As Object = System.Reflection.Missing.Value

                If Version >= "12" Then
                    ' The DocumentMgr output is first written as an OpenXml file at the final
                    ' path. It is then inserted into the template, and the combined result is
                    ' saved over that same path.
                    docMgr.SaveDocument(p & NomeF & ".Docx", DocuFormat.OpenXml)


                    '* Carico il documento contenente le info di solo testo da aggiungere 
                    oDoc = objWordApp.Documents.Open(DotName & "x", oMissing, oMissing, oMissing)

                    '* Aggiunge il file salvato al documento di base
                    oDoc.Range.InsertFile(p & NomeF & ".Docx", oMissing, oMissing, oMissing, oMissing)

                    _formato = Word.WdSaveFormat.wdFormatDocumentDefault
                    '* Salva il documento nel formato scelto per scrivere eventuali impostazioni aggiuntive con VBA se richiesto
                    oDoc.SaveAs(p & NomeF & ".Docx", _formato, oMissing, oMissing, oMissing, oMissing, _
                            oMissing, oMissing, oMissing, oMissing, oMissing, oMissing, oMissing)


                Else
                    ' In the older-Word path the DocumentMgr content is saved as DOC and then
                    ' inserted into the template. That file name is reused for every later save.
                    docMgr.SaveDocument(p & NomeF & ".Doc", DocuFormat.DOC)

                    '* Carico il documento contenente le info di solo testo da aggiungere 
                    oDoc = objWordApp.Documents.Open(DotName, oMissing, oMissing, oMissing)

                    '* Aggiunge il file salvato al documento di base
                    oDoc.Range.InsertFile(p & NomeF & ".Doc", oMissing, oMissing, oMissing, oMissing)

                    '* Salva il documento in formato RTF
                    oDoc.SaveAs(p & NomeF & ".Doc", Word.WdSaveFormat.wdFormatRTF, oMissing, oMissing, oMissing, oMissing, _
                            oMissing, oMissing, oMissing, oMissing, oMissing, oMissing, oMissing)
                    oDoc.Close(oMissing, oMissing, oMissing)

                    ' Reopening makes this file the active document. The save below rewrites it in
                    ' Word's binary document format at the same path.
                    objWordApp.Documents.Open(p & NomeF & ".Doc", oMissing, oMissing, oMissing)
                    '* Salva il documento come .doc nel formato scelto per scrivere eventuali impostazioni aggiuntive con VBA se richiesto
                    objWordApp.ActiveDocument.SaveAS(p & NomeF & ".Doc", Word.WdSaveFormat.wdFormatDocument, oMissing, oMissing, _
                            oMissing, oMissing, oMissing, oMissing, oMissing, _
                            oMissing, oMissing, oMissing, oMissing)


                End If

                ' Closes whichever document is active (the template-based one in each branch) and
                ' then quits Word. The caller's objWordApp is no longer usable after this.
                objWordApp.ActiveDocument.Close()
                objWordApp.Application.Quit()
            End If

        Catch ex As Exception
            ' Cleanup runs in its own Try, because Close fails when no document is open.
            Try
                '* Messaggio di anomalia e ritorno al passo precedente
                objWordApp.ActiveDocument.Close()
                objWordApp.Application.Quit()
                MsgBox("Si sono verificati degli errori durante la generazione del documento " + DocName + _
                       IIf(Version >= "12", "x.", ".") + ControlChars.Lf + ex.Message, MsgBoxStyle.Critical)
                ' The caller gets a new Word instance through the ByRef parameter, so later calls
                ' can go on after a failed generation.
                objWordApp = CreateObject("Word.Application")
            Catch ex1 As Exception
                ' Reached only when the cleanup itself fails. The message carries the original
                ' error's text, not the cleanup error.
                Throw New ApplicationException("Si sono verificati degli errori durante la generazione del documento " + DocName + _
                        IIf(Version >= "12", "x.", ".") + ControlChars.Lf + ex.Message)
            End Try
        End Try

    End Sub


End Class
End Namespace
