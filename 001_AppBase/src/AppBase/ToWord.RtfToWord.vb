' Builds a Word document from the tagged rich text in rtfDocument, replacing each tag with a page
' or column break, a list of tables, or a table drawn from the current balance or from another
' company's database. The text is scanned in segments. FindTag gives the position of the next tag
' from iPrec, the text before it is emitted, the tag is handled through TypeTag and CurrentTag,
' and iPrec moves past the tag. Two output routes share this scan. One pastes through the
' clipboard into Word; the other appends RTF to a DocumentMgr and then pours the saved file into
' the template opened in Word.
Imports Word = Microsoft.Office.Interop.Word
Imports AppComponents.EnhRichTextBox
Imports AppDBBaseClass.Nota

Namespace AppBase
Partial Public Class ToWord

    ''' <summary>
    ''' DotName is the template path and DocName the target file. For Word 12 and later both get "x"
    ''' appended, so "nota.dot" becomes "nota.dotx". IsApplicationVisible is read only by the
    ''' clipboard route. Errors end in a message box and are not rethrown.
    ''' </summary>
    Public Sub RtfToWord(ByVal DotName As String, ByVal DocName As String, ByVal IsApplicationVisible As Boolean)
        Dim i As Int32 = 0
        Dim iPrec As Int32 = 0
        ' True when Word was started here. At the end and in the error handler it decides whether
        ' Word is quit or only its window closed.
        Dim IsWobjNew As Boolean = True
        Dim IsWW As Boolean = False
        Dim WW As Object
        ' Set by a TabellaDuplicaOpen tag and cleared by TabellaDuplicaClose. While set, both the
        ' text before each tag and that tag's action are skipped.
        Dim ExcludeTextBefore As Boolean
        Dim FileFormat As Int32

        ExcludeTextBefore = False
        Try
            ' GetObject attaches to a Word instance that is already running and throws when there
            ' is none, which sends control to the Catch that starts a new one.
            WW = GetObject(, "Word.Application")
            DetectWord()
            IsWobjNew = False
        Catch ex As Exception
            WW = CreateObject("Word.Application")
            IsWobjNew = True
        End Try

        ' Memorizza versione di word utilizzata
        Version = WW.Application.Version.Split(".")(0)

        Try
            ' Appended to the template and document names on Word 12 and later, so a ".doc" name
            ' becomes ".docx".
            Const ExtDocVersione12 = "x"

            If IsWW Then
                MsgBox("Generazione documento Word... ver. " & Version)
                WW.Application.Visible = IsApplicationVisible
                ' Word 12 and later get the x-suffixed template and file names with FileFormat 16;
                ' earlier versions use the plain names and the classic document format.
                If Version >= "12" Then
                    FileFormat = 16
                    WW.Documents.Add(DotName & ExtDocVersione12, 0)
                    ' The document is saved under its final name right after creation, so the
                    ' closing Save of this route writes to that name.
                    WW.ActiveDocument.SaveAs(DocName & ExtDocVersione12, FileFormat)
                Else
                    WW.Documents.Add(DotName, 0)
                    WW.ActiveDocument.SaveAs(DocName, Word.WdSaveFormat.wdFormatDocument)
                End If
                ' The loop goes on while FindTag finds a tag, also at position 0. -1 ends the
                ' scan, and the rest of the text is pasted whole after the loop.
                i = FindTag(iPrec)
                While (i > -1)

                    ' Selects the text between the end of the previous tag and the start of this
                    ' one. For example, iPrec 0 and a tag at 40 select characters 0 to 39.
                    rtfDocument.SelectionStart = iPrec
                    rtfDocument.SelectionLength = i - iPrec

                    If Not ExcludeTextBefore Then
                        ' The segment goes through the clipboard and is pasted at the Word
                        ' selection with its formatting; whatever the clipboard held before is
                        ' replaced.
                        rtfDocument.Copy()

                        WW.Selection.Paste()

                        ' Orientation and text columns are reapplied after every pasted segment.
                        ' They come from OrientamentoOrizzontale and FoglioInColonne, where "T"
                        ' turns them on.
                        WW.Selection.PageSetup.Orientation = IIf(OrientamentoOrizzontale = "T", Word.WdOrientation.wdOrientLandscape, Word.WdOrientation.wdOrientPortrait)
                        If FoglioInColonne = "T" Then
                            SetTextColumns(WW)
                        End If

                        ' Only the tag kinds listed here produce output. Others, including the
                        ' duplicate open and close tags, only delimit the text.
                        Select Case Me.TypeTag

                            Case TipoTag.PageBreak
                                WW.Selection.InsertBreak(Word.WdBreakType.wdPageBreak)
                                ' On this route a paragraph mark follows the page break; the
                                ' DocumentMgr route inserts only the break.
                                WW.Selection.TypeParagraph()
                            Case TipoTag.ColumnBreak
                                WW.Selection.InsertBreak(Word.WdBreakType.wdColumnBreak)
                            Case TipoTag.ElencoTabelle
                                ' The list of tables is typed as text at the selection right after
                                ' the segment before its tag.
                                WW.Selection.TypeText(GetElencoTabelle(AppDBBaseClass.TabelleTeste.TipoTabella.NOTA))
                            Case TipoTag.ElencoTabelleBilancio

                                ' Ambito 0 selects the base balance tables and any other value the
                                ' consolidated ones; TabeBilancio tags make the same choice.
                                If TestaBilancioColl.Item("Ambito") = 0 Then 'Impianto di base
                                    WW.Selection.TypeText(GetElencoTabelle(AppDBBaseClass.TabelleTeste.TipoTabella.BILANCIO))
                                Else
                                    WW.Selection.TypeText(GetElencoTabelle(AppDBBaseClass.TabelleTeste.TipoTabella.BILANCIO_CONSOLIDATO))
                                End If

                            Case TipoTag.Tabella
                                Select Case TipoNota
                                    Case AppDBBaseClass.Nota.TipoNota.Locale
                                        ' The table parameter is cut from the tag by dropping the
                                        ' 12-character prefix "< Tabella : " and the last
                                        ' character, then trimmed. For "< Tabella : 5>", Mid takes
                                        ' 1 character from position 13, giving "5". XBRL notes
                                        ' take the same table from the balance set instead of the
                                        ' note set.
                                        TabelleToWord(WW, GetTabParm(Trim(Mid(CurrentTag, Len("< Tabella : ") + 1, Len(CurrentTag) - Len("< Tabella : ") - 1))), AppDBBaseClass.TabelleTeste.TipoTabella.NOTA)
                                    Case AppDBBaseClass.Nota.TipoNota.XBRL
                                        TabelleToWord(WW, GetTabParm(Trim(Mid(CurrentTag, Len("< Tabella : ") + 1, Len(CurrentTag) - Len("< Tabella : ") - 1))), AppDBBaseClass.TabelleTeste.TipoTabella.BILANCIO)
                                End Select

                            Case TipoTag.TabeBilancio

                                Select Case TipoNota

                                    Case AppDBBaseClass.Nota.TipoNota.Locale
                                        If TestaBilancioColl.Item("Ambito") = 0 Then 'Impianto di base
                                            ' Same cut with the 21-character prefix "< Tabella
                                            ' Bilancio : ". Only Locale notes handle this tag, so
                                            ' XBRL notes emit nothing for it.
                                            TabelleToWord(WW, GetTabParm(Trim(Mid(CurrentTag, Len("< Tabella Bilancio : ") + 1, Len(CurrentTag) - Len("< Tabella Bilancio : ") - 1))), AppDBBaseClass.TabelleTeste.TipoTabella.BILANCIO)
                                        Else
                                            TabelleToWord(WW, GetTabParm(Trim(Mid(CurrentTag, Len("< Tabella Bilancio : ") + 1, Len(CurrentTag) - Len("< Tabella Bilancio : ") - 1))), AppDBBaseClass.TabelleTeste.TipoTabella.BILANCIO_CONSOLIDATO)
                                        End If
                                End Select

                            Case TipoTag.TabeBilancioTraslato

                                Select Case TipoNota

                                    Case AppDBBaseClass.Nota.TipoNota.Locale
                                        ' The cut uses the 20-character prefix "< Tabella Società
                                        ' : ". Fields are split on ";". The first is the company
                                        ' code; up to three more are re-joined with ";" as the
                                        ' table parameter, and any beyond that are dropped. For
                                        ' example, "7; 12; 3" gives company "7" and parameter
                                        ' "12;3". Fewer than two fields emit nothing.
                                        Dim arr As String() = Mid(CurrentTag, Len("< Tabella Società : ") + 1, Len(CurrentTag) - Len("< Tabella Società : ") - 1).Split(";")
                                        Dim CodAzienda, strSubFCodBilancio As String
                                        If arr.Length >= 2 Then
                                            CodAzienda = arr(0).Trim
                                            strSubFCodBilancio = arr(1).Trim
                                            If arr.Length >= 3 Then
                                                strSubFCodBilancio = strSubFCodBilancio & ";" & arr(2).Trim
                                            End If
                                            If arr.Length >= 4 Then
                                                strSubFCodBilancio = strSubFCodBilancio & ";" & arr(3).Trim
                                            End If

                                            ' The aggregation rules in the local database link the
                                            ' current balance, by its Codice, to the company. The
                                            ' rule read through Item gives the other company's
                                            ' balance code.
                                            Dim RegAgg As New AppDBBaseClass.RegoleAggregazione(AppEnv.EnvConnLocal.Conn, "RegoleAggregazione")
                                            RegAgg.WhereString = "BilancioID=? AND CodAzienda=?"
                                            RegAgg.Param(0) = TestaBilancioColl.Item("Codice")
                                            RegAgg.Param(1) = CodAzienda
                                            RegAgg.GetTable()
                                            ' Without a matching rule, or later without a header
                                            ' row, the tag emits nothing and the scan goes on.
                                            If RegAgg.GetDataTable.Rows.Count > 0 Then

                                                Dim EnvConn As New AppObject.EnvConn(AppEnv.CodiceApplicazione)
                                                ' Each company has its own database, opened by name:
                                                ' code "7" is padded to "Merger007". Here the code
                                                ' from the tag is used directly, while
                                                ' TabellaGenerica first maps it through Aziende.
                                                EnvConn.EnvConnOpen("Merger" & CodAzienda.PadLeft(3, "0"))

                                                Dim TestaBilancioCollOther As New AppDBBaseClass.BilanciTeste(EnvConn.Conn, "BilanciTeste")

                                                TestaBilancioCollOther.WhereString = "Codice=?"
                                                TestaBilancioCollOther.Param(0) = RegAgg.Item("CodBilancio")
                                                TestaBilancioCollOther.GetTable()
                                                If TestaBilancioCollOther.GetDataTable.Rows.Count > 0 Then
                                                    Dim DataRow As DataRow = TestaBilancioCollOther.GetDataTable.Rows(0)

                                                    ' This overload is passed the other company's
                                                    ' connection and the first balance header row found
                                                    ' there.
                                                    TabelleToWord(EnvConn.Conn, WW, GetTabParm(strSubFCodBilancio), AppDBBaseClass.TabelleTeste.TipoTabella.BILANCIO, DataRow)
                                                End If
                                            End If
                                        End If
                                End Select

                            Case TipoTag.TabellaGenerica

                                Select Case TipoNota
                                    Case AppDBBaseClass.Nota.TipoNota.Locale
                                        ' Needs at least three fields: company code, a balance
                                        ' field and a format code. The format code is re-joined
                                        ' with up to two further fields, and anything past the
                                        ' fifth field is dropped.
                                        Dim arr As String() = Mid(CurrentTag, Len("< Tabella Generica : ") + 1, Len(CurrentTag) - Len("< Tabella Generica : ") - 1).Split(";")
                                        Dim CodAzienda, strSubFCodBilancio, strCodFormatoBilancio, CodBilancio As String
                                        If arr.Length >= 3 Then

                                            ' CodiceAzienda
                                            CodAzienda = arr(0).Trim

                                            ' strSubFCodBilancio
                                            strSubFCodBilancio = arr(1).Trim

                                            ' The balance code is the first comma-separated piece
                                            ' of the second field, minus its first character. For
                                            ' example, "B25,3" gives "25". An empty piece makes
                                            ' Substring throw, which ends generation through the
                                            ' outer Catch.
                                            CodBilancio = strSubFCodBilancio.Split(",")(0).Substring(1)

                                            ' Codice formato bilancio
                                            strCodFormatoBilancio = arr(2).Trim
                                            If arr.Length >= 4 Then
                                                strCodFormatoBilancio = strCodFormatoBilancio & ";" & arr(3).Trim
                                            End If
                                            If arr.Length >= 5 Then
                                                strCodFormatoBilancio = strCodFormatoBilancio & ";" & arr(4).Trim
                                            End If

                                            Dim Azienda As New AppDBBaseClass.Aziende(AppEnv.EnvConnGlobal.Conn, "ToWord_Aziende")
                                            Azienda.GetTable()
                                            ' The tag carries the company code, which Aziende in
                                            ' the global database maps to the numeric Codice used
                                            ' to name the company's database.
                                            Dim Codice As Int32 = Azienda.GetCodiceByCodAzienda(CodAzienda)

                                            Dim EnvConn As New AppObject.EnvConn(AppEnv.CodiceApplicazione)
                                            EnvConn.EnvConnOpen("Merger" & Codice.ToString.PadLeft(3, "0"))

                                            Dim TestaBilancioCollOther As New AppDBBaseClass.BilanciTeste(EnvConn.Conn, "BilanciTeste")

                                            TestaBilancioCollOther.WhereString = "Codice=?"
                                            ' CInt throws on a code that is not numeric, ending
                                            ' generation through the outer Catch.
                                            TestaBilancioCollOther.Param(0) = CInt(CodBilancio)
                                            TestaBilancioCollOther.GetTable()
                                            If TestaBilancioCollOther.GetDataTable.Rows.Count > 0 Then
                                                Dim DataRow As DataRow = TestaBilancioCollOther.GetDataTable.Rows(0)

                                                ' Unlike TabeBilancioTraslato, this table is taken
                                                ' from the note set, with the format code as its
                                                ' parameter.
                                                TabelleToWord(EnvConn.Conn, WW, GetTabParm(strCodFormatoBilancio), AppDBBaseClass.TabelleTeste.TipoTabella.NOTA, DataRow)
                                            End If
                                        End If
                                End Select

                        End Select
                    End If

                    ' The flag changes only after the tag is handled. So the text before the open
                    ' tag is still emitted, and the text before the close tag is still skipped.
                    If TypeTag = TipoTag.TabellaDuplicaOpen Then
                        ExcludeTextBefore = True
                    End If

                    If TypeTag = TipoTag.TabellaDuplicaClose Then
                        ExcludeTextBefore = False
                    End If

                    ' Skips past the tag itself: a 14-character tag at 40 makes the next scan
                    ' start at 54.
                    iPrec = i + CurrentTag.Length
                    i = FindTag(iPrec)
                End While

                ' Text after the last tag is emitted even if a duplicate block is still open.
                If iPrec < rtfDocument.TextLength Then
                    rtfDocument.SelectionStart = iPrec
                    rtfDocument.SelectionLength = rtfDocument.TextLength - iPrec

                    rtfDocument.Copy()
                    WW.Selection.Paste()
                End If
                ' Imposta formattazione documento
                If AutoParagraphFormat Then
                    SetParagraphFormat(WW, LineSpacingRule, LineSpacing)
                End If

                WW.ActiveDocument.Save()
                ' Word is quit only if it was started here. A reused instance keeps running and
                ' loses only the new document's window.
                If IsWobjNew Then
                    WW.Application.Quit()
                Else
                    WW.ActiveWindow.Close()
                End If

                MsgBox("Il documento " & DocName & IIf(Version >= "12", ExtDocVersione12, "") & " è stato generato." & vbLf & "Per la sua gestione usare WORD.")
                ' This route returns here, so the release of WW and docMgr at the end of the
                ' method is not reached.
                Exit Sub
            End If

            ' Second route: the content is assembled as RTF in DocumentMgr, with the same tags
            ' handled in the same order. Word is used only afterwards, to merge the result into
            ' the template.
            docMgr = New DocumentManager.DocumentMgr()
            docMgr.NewDocument()

            iPrec = 0
            i = FindTag(iPrec)

            While (i > -1)
                rtfDocument.SelectionStart = iPrec
                rtfDocument.SelectionLength = i - iPrec

                If Not ExcludeTextBefore Then
                    ' SelectedRtf passes the segment's RTF markup directly, so this route leaves
                    ' the clipboard untouched.
                    docMgr.AppendRtfText(rtfDocument.SelectedRtf)

                    ' controllo se il primo oggetto prevede l'orientamento orizzontale del foglio
                    docMgr.SetLandscape(IIf(OrientamentoOrizzontale = "T", True, False))

                    ' Landscape and columns are reapplied for every segment, as on the Word route.
                    If FoglioInColonne = "T" Then
                        docMgr.SetColumnLayout(0.2F, 2)
                    End If

                    Select Case Me.TypeTag

                        Case TipoTag.PageBreak
                            docMgr.InsertPageBreak()
                        Case TipoTag.ColumnBreak
                            docMgr.InsertColumnBreak()
                        Case TipoTag.ElencoTabelle
                            ' The list of tables is passed to AppendRtfText; the Word route types
                            ' the same string with TypeText.
                            docMgr.AppendRtfText(GetElencoTabelle(AppDBBaseClass.TabelleTeste.TipoTabella.NOTA))
                        Case TipoTag.ElencoTabelleBilancio
                            If TestaBilancioColl.Item("Ambito") = 0 Then 'Impianto di base
                                docMgr.AppendRtfText(GetElencoTabelle(AppDBBaseClass.TabelleTeste.TipoTabella.BILANCIO))
                            Else
                                docMgr.AppendRtfText(GetElencoTabelle(AppDBBaseClass.TabelleTeste.TipoTabella.BILANCIO_CONSOLIDATO))
                            End If

                        Case TipoTag.Tabella

                            Select Case TipoNota
                                Case AppDBBaseClass.Nota.TipoNota.Locale
                                    ' Tag cutting and the choice by note type match the Word
                                    ' route. Tables go to TabelleToDocMgr, which writes into
                                    ' docMgr.
                                    TabelleToDocMgr(GetTabParm(Trim(Mid(CurrentTag, Len("< Tabella : ") + 1, Len(CurrentTag) - Len("< Tabella : ") - 1))), AppDBBaseClass.TabelleTeste.TipoTabella.NOTA)
                                Case AppDBBaseClass.Nota.TipoNota.XBRL
                                    TabelleToDocMgr(GetTabParm(Trim(Mid(CurrentTag, Len("< Tabella : ") + 1, Len(CurrentTag) - Len("< Tabella : ") - 1))), AppDBBaseClass.TabelleTeste.TipoTabella.BILANCIO)
                            End Select

                        Case TipoTag.TabeBilancio

                            Select Case TipoNota

                                Case AppDBBaseClass.Nota.TipoNota.Locale

                                    If TestaBilancioColl.Item("Ambito") = 0 Then 'Impianto di base
                                        TabelleToDocMgr(GetTabParm(Trim(Mid(CurrentTag, Len("< Tabella Bilancio : ") + 1, Len(CurrentTag) - Len("< Tabella Bilancio : ") - 1))), AppDBBaseClass.TabelleTeste.TipoTabella.BILANCIO)
                                    Else
                                        TabelleToDocMgr(GetTabParm(Trim(Mid(CurrentTag, Len("< Tabella Bilancio : ") + 1, Len(CurrentTag) - Len("< Tabella Bilancio : ") - 1))), AppDBBaseClass.TabelleTeste.TipoTabella.BILANCIO_CONSOLIDATO)
                                    End If
                            End Select

                        Case TipoTag.TabeBilancioTraslato

                            Select Case TipoNota
                                Case AppDBBaseClass.Nota.TipoNota.Locale
                                    ' Same 20-character prefix and field rules as on the Word
                                    ' route: company code first, then up to three fields re-joined
                                    ' as the parameter.
                                    Dim arr As String() = Mid(CurrentTag, Len("< Tabella Società : ") + 1, Len(CurrentTag) - Len("< Tabella Società : ") - 1).Split(";")
                                    Dim CodAzienda, strSubFCodBilancio As String
                                    If arr.Length >= 2 Then
                                        CodAzienda = arr(0).Trim
                                        strSubFCodBilancio = arr(1).Trim
                                        If arr.Length >= 3 Then
                                            strSubFCodBilancio = strSubFCodBilancio & ";" & arr(2).Trim
                                        End If
                                        If arr.Length >= 4 Then
                                            strSubFCodBilancio = strSubFCodBilancio & ";" & arr(3).Trim
                                        End If

                                        Dim RegAgg As New AppDBBaseClass.RegoleAggregazione(AppEnv.EnvConnLocal.Conn, "RegoleAggregazione")
                                        RegAgg.WhereString = "BilancioID=? AND CodAzienda=?"
                                        RegAgg.Param(0) = TestaBilancioColl.Item("Codice")
                                        RegAgg.Param(1) = CodAzienda
                                        RegAgg.GetTable()
                                        If RegAgg.GetDataTable.Rows.Count > 0 Then

                                            Dim EnvConn As New AppObject.EnvConn(AppEnv.CodiceApplicazione)
                                            EnvConn.EnvConnOpen("Merger" & CodAzienda.PadLeft(3, "0"))

                                            Dim TestaBilancioCollOther As New AppDBBaseClass.BilanciTeste(EnvConn.Conn, "BilanciTeste")

                                            TestaBilancioCollOther.WhereString = "Codice=?"
                                            TestaBilancioCollOther.Param(0) = RegAgg.Item("CodBilancio")
                                            TestaBilancioCollOther.GetTable()
                                            If TestaBilancioCollOther.GetDataTable.Rows.Count > 0 Then
                                                Dim DataRow As DataRow = TestaBilancioCollOther.GetDataTable.Rows(0)

                                                ' The other company's connection and header row are
                                                ' passed just as on the Word route.
                                                TabelleToDocMgr(EnvConn.Conn, GetTabParm(strSubFCodBilancio), AppDBBaseClass.TabelleTeste.TipoTabella.BILANCIO, DataRow)
                                            End If
                                        End If
                                    End If
                            End Select
                        Case TipoTag.TabellaGenerica

                            Select Case TipoNota
                                Case AppDBBaseClass.Nota.TipoNota.Locale
                                    Dim arr As String() = Mid(CurrentTag, Len("< Tabella Generica : ") + 1, Len(CurrentTag) - Len("< Tabella Generica : ") - 1).Split(";")
                                    Dim CodAzienda, strSubFCodBilancio, strCodFormatoBilancio, CodBilancio As String
                                    If arr.Length >= 3 Then

                                        ' CodiceAzienda
                                        CodAzienda = arr(0).Trim

                                        ' strSubFCodBilancio
                                        strSubFCodBilancio = arr(1).Trim

                                        ' Same rule as on the Word route: first comma-separated
                                        ' piece of the second field, minus its first character.
                                        CodBilancio = strSubFCodBilancio.Split(",")(0).Substring(1)

                                        ' Codice formato bilancio
                                        strCodFormatoBilancio = arr(2).Trim
                                        If arr.Length >= 4 Then
                                            strCodFormatoBilancio = strCodFormatoBilancio & ";" & arr(3).Trim
                                        End If
                                        If arr.Length >= 5 Then
                                            strCodFormatoBilancio = strCodFormatoBilancio & ";" & arr(4).Trim
                                        End If

                                        Dim Azienda As New AppDBBaseClass.Aziende(AppEnv.EnvConnGlobal.Conn, "ToWord_Aziende")
                                        Azienda.GetTable()
                                        Dim Codice As Int32 = Azienda.GetCodiceByCodAzienda(CodAzienda)

                                        Dim EnvConn As New AppObject.EnvConn(AppEnv.CodiceApplicazione)
                                        EnvConn.EnvConnOpen("Merger" & Codice.ToString.PadLeft(3, "0"))

                                        Dim TestaBilancioCollOther As New AppDBBaseClass.BilanciTeste(EnvConn.Conn, "BilanciTeste")

                                        TestaBilancioCollOther.WhereString = "Codice=?"
                                        TestaBilancioCollOther.Param(0) = CInt(CodBilancio)
                                        TestaBilancioCollOther.GetTable()
                                        If TestaBilancioCollOther.GetDataTable.Rows.Count > 0 Then
                                            Dim DataRow As DataRow = TestaBilancioCollOther.GetDataTable.Rows(0)

                                            TabelleToDocMgr(EnvConn.Conn, GetTabParm(strCodFormatoBilancio), AppDBBaseClass.TabelleTeste.TipoTabella.NOTA, DataRow)
                                        End If
                                    End If
                            End Select
                    End Select
                End If

                ' As on the Word route, the flag changes after the tag is handled, so the block
                ' boundaries fall on the tags themselves.
                If TypeTag = TipoTag.TabellaDuplicaOpen Then
                    ExcludeTextBefore = True
                End If

                If TypeTag = TipoTag.TabellaDuplicaClose Then
                    ExcludeTextBefore = False
                End If

                ' Advance past the tag, as on the Word route.
                iPrec = i + CurrentTag.Length
                i = FindTag(iPrec)
            End While


            ' Any text after the last tag is appended as RTF.
            If iPrec < rtfDocument.TextLength Then
                rtfDocument.SelectionStart = iPrec
                rtfDocument.SelectionLength = rtfDocument.TextLength - iPrec

                docMgr.AppendRtfText(rtfDocument.SelectedRtf)
            End If

            If frmWait IsNot Nothing Then
                ' Advances the wait form, when one is shown, before the save stage.
                frmWait.SetPerformStep(90)
            End If

            ' Imposta formattazione documento
            If AutoParagraphFormat Then
                docMgr.SetParagraphFormat(LineSpacingRule, LineSpacing)
            End If

            ' Folder and bare name come from DocName, whose own extension is dropped. For example,
            ' "out\nota.doc" gives "out\" and "nota"; the file is then written as .Docx or .Doc.
            Dim strPathFile As String = System.IO.Path.GetDirectoryName(DocName) & System.IO.Path.DirectorySeparatorChar
            Dim strFileName As String = System.IO.Path.GetFileNameWithoutExtension(DocName)


            ' Salva come
            ' Word 95/97 .Doc
            ' Word 2007 .Docx

            Dim Doc As Word.Document
            Dim opt As Object
            opt = Type.Missing

            ' DocumentMgr saves the content first. The template is then opened in Word, the saved
            ' file is inserted into it, and the result is saved back under the same name.
            If Version >= "12" Then
                ' CONVERTI RTF to DOCX (Ma si perdono le caratteristiche del documento "modulo")
                docMgr.SaveDocument(strPathFile & strFileName & ".Docx", DocumentManager.DocuFormat.OpenXml)

                ' Pulisce documento
                Doc = WW.Documents.Open(DotName & ExtDocVersione12, opt, opt, opt)
                ' A Range with missing start and end covers the whole template document, which is
                ' where InsertFile puts the generated file.
                Doc.Range(Type.Missing, Type.Missing).InsertFile(strPathFile & strFileName & ".Docx", opt, opt, opt, opt)
                FileFormat = 16

                ' Overwrites the DocumentMgr output with the merged document.
                Doc.SaveAs(strPathFile & strFileName & ".Docx", FileFormat, opt, opt, opt, opt, opt, opt, opt, opt, opt, opt, opt)


            Else
                ' CONVERTI RTF to DOC
                docMgr.SaveDocument(strPathFile & strFileName & ".Doc", DocumentManager.DocuFormat.Doc)

                ' Pulisce documento
                Doc = WW.Documents.Open(DotName, opt, opt, opt)
                Doc.Range(Type.Missing, Type.Missing).InsertFile(strPathFile & strFileName & ".Doc", opt, opt, opt, opt)

                ' For older versions the merged document is first saved as RTF under the .Doc
                ' name. It is then closed, reopened and saved again in the classic document
                ' format.
                Doc.SaveAs(strPathFile & strFileName & ".Doc", Word.WdSaveFormat.wdFormatRTF, opt, opt, opt, opt, opt, opt, opt, opt, opt, opt, opt)


                ' Chiude doc temporaneo se è aperto
                Doc.Close(opt, opt, opt)

                ' Reopening makes this file the active document, which the next SaveAs and the
                ' final close act on.
                WW.Documents.Open(strPathFile & strFileName & ".Doc", opt, opt, opt)


                WW.ActiveDocument.SaveAs(strPathFile & strFileName & ".Doc", Word.WdSaveFormat.wdFormatDocument, opt, opt, opt, opt, opt, opt, opt, opt, opt, opt, opt)
            End If

            If frmWait Is Nothing = False Then
                frmWait.Close()
            End If

            ' With VisualizzaGenerazione "T", Word is shown with the new document active and left
            ' open. Otherwise Word is closed and the path is reported, with "x" added for Word 12
            ' and later.
            If VisualizzaGenerazione = "T" Then
                WW.Visible = True
                WW.ActiveDocument.Activate()
            Else

                If IsWobjNew Then
                    ' When Word was started here, both the active document and Word are closed.
                    WW.ActiveDocument.Close()
                    WW.Application.Quit()
                Else
                    WW.ActiveWindow.Close()
                End If

                MsgBox("Il documento " & strPathFile & strFileName & IIf(Version >= "12", ".Doc" & ExtDocVersione12, ".Doc") & " è stato generato." & vbLf & "Per la sua gestione usare WORD.")
            End If

        Catch ex As Exception

            ' Word is quit only when this method started it; a reused Word keeps its documents. A
            ' failure of Quit itself is swallowed so that the error message below is still shown.
            If IsWobjNew Then
                Try : WW.Application.Quit() : Catch : End Try
            End If

            MsgBox("Si sono verificati degli errori durante la generazione del documento." & vbLf & ex.Message, MsgBoxStyle.Critical)

        End Try

        ' Reached after the DocumentMgr route or after an error. The references are dropped so
        ' that Word's COM object is no longer held by this method.
        WW = Nothing
        docMgr = Nothing
    End Sub

End Class
End Namespace
