' Loads an RTF file into a private rich text box when the object is built and flags a load failure
' instead of throwing. The PrepareToWord overloads and PrepareToXBRL then work on that same box in
' a fixed order: remove bookmarks, call GetPosSezioni before RimuoviSezioni, then
' RimuoviFormulaTag. All three PrepareToWord overloads also call RimuoviTassonomiaXBRL, and
' PrepareToXBRL does not. The overload that takes a category and amount type first runs
' NotaValorizzata over the text, using the public AppEnv and TestaBilancioColl fields, which must
' be set beforehand. DetectWord looks for a top-level window by class name and sends it a message.
Imports System.Runtime.InteropServices
Imports AppDb.AppDbCType
Imports AppComponents
Imports DocumentManager

Namespace AppBase
    Partial Public Class ToWord

        ''' <summary>
        ''' Handed to NotaValorizzata by the two-argument PrepareToWord, so it must be assigned
        ''' before that call.
        ''' </summary>
        Public AppEnv As AppObject.AppEnv
        Public CodTraduzione As Integer = 1

        'Dichiarazione variabili globali
        Public NotaID As Integer
        Public TipoNota As AppDBBaseClass.Nota.TipoNota
        ''' <summary>
        ''' Read by the two-argument PrepareToWord: positions 0, 2 and 5 go through CInt, so DBNull
        ''' there throws; PerConsolidare and CodHolding are read only when both columns exist.
        ''' </summary>
        Public TestaBilancioColl As DataRow
        Public Sezioni() As DataRow

        ''' <summary>
        ''' Set only by the constructor when LoadFile throws; callers check it before preparing the
        ''' document.
        ''' </summary>
        Public DocumentError As Boolean = False

        Public DivisaTabRif As AppObject.Analizzatore.TipiImporto = AppObject.Analizzatore.TipiImporto.PRIMA_DIVISA
        Public TipoBilRif As AppObject.CategoriaBilancio = AppObject.CategoriaBilancio.BILANCIO

        Public AutoCalc As Boolean = True

        Public AutoParagraphFormat As Boolean = True
        Public LineSpacingRule As Integer
        Public LineSpacing As Double

        ''' <summary>
        ''' Options are kept as "T"/"F" characters rather than Boolean; all default to "F" except
        ''' FormatoTabellePredefinito.
        ''' </summary>
        Public EscludiCommenti As Char = "F"
        Public EscludiSottoconti As Char = "F"
        Public EscludiSottocontiAZero As Char = "F"
        Public EscludiContiAZero As Char = "F"
        Public EscludiSoloContiConTuttiSottocontiAZero As Char = "F"

        Public VisualizzaGenerazione As Char = "F"
        Public FormatoTabellePredefinito As Char = "T"
        Public OrientamentoOrizzontale As Char = "F"
        Public FoglioInColonne As Char = "F"

        Private rtfDocument As New EnhRichTextBox
        Private ArrayTag() As String = {"< Interruzione di Pagina >", _
                        "< Tabella : ", _
                        "< Commento >", _
                        "< Fine Commento >", _
                        "< Tabella Bilancio : ", _
                        "< Tabella Società : ", _
                        "< Interruzione di Colonna >", _
                        "< Elenco Tabelle >", _
                        "< Elenco Tabelle Bilancio >", _
                        "< Tabella Generica : "}

        Private ElencoSezioni As ArrayList

        Private TypeTag As EnhRichTextBox.TipoTag

        Private CurrentTag As String
        Private CurrentRTF As String
        Private Version As String
        Private docMgr As DocumentMgr
        Private frmWait As frmWaitWindow

        Public Sub New(ByVal rtfName As String)
            Try
                ' A failed load is reported with a message box and DocumentError instead of an
                ' exception, so construction always completes.
                rtfDocument.LoadFile(rtfName)
            Catch ex As Exception
                MsgBox("Errore durante l'apertura del documento." & vbLf & ex.Message, MsgBoxStyle.Critical)
                DocumentError = True
            End Try
        End Sub

        Public Sub PrepareToWord(ByVal CategoriaBilancio As AppObject.CategoriaBilancio, _
                                ByVal TipoImporto As AppObject.Analizzatore.TipiImporto)

            ' Valorizza e click le formule presenti nel testo //
            Dim QCFields As Integer

            ' Verifica se è stata passata  query con colonne della nota
            ' anche quelle di integrazione


            If TestaBilancioColl.Table.Columns.Contains("PerConsolidare") AndAlso _
              TestaBilancioColl.Table.Columns.Contains("CodHolding") Then
                ' QCFields is an Integer tested as a condition: 1 counts as True and 0 as False.
                QCFields = 1
            Else
                QCFields = 0
            End If

            Dim tmpNotaValorizzata As NotaValorizzata
            If QCFields Then

                ' With both columns present, the holding code and PerConsolidare come from the
                ' row; otherwise DBNull and "F" are passed instead.
                tmpNotaValorizzata = New NotaValorizzata( _
                    CInt(TestaBilancioColl(0)), CInt(TestaBilancioColl(2)), CInt(TestaBilancioColl(5)), _
                        CategoriaBilancio, _
                        TipoImporto, _
                        TestaBilancioColl("CodHolding"), CStr(TestaBilancioColl("PerConsolidare")))
            Else
                tmpNotaValorizzata = New NotaValorizzata( _
                        CInt(TestaBilancioColl(0)), CInt(TestaBilancioColl(2)), CInt(TestaBilancioColl(5)), _
                        CategoriaBilancio, _
                        TipoImporto, System.DBNull.Value, "F")
            End If
            ' Both properties are assigned before Valorize is called, so it works on this
            ' instance's rich text box.
            tmpNotaValorizzata.AppEnv = AppEnv
            tmpNotaValorizzata.rtfDocument = rtfDocument
            tmpNotaValorizzata.Valorizza()
            ' Here bookmarks are removed after valorization, whereas the other overloads remove
            ' them as their first step.
            rtfDocument.RemoveBookMark()

            ' ---------------------------------------------//

            GetPosSezioni()
            RimuoviSezioni()

            RimuoviFormulaTag()
            RimuoviTassonomiaXBRL()

        End Sub

        ''' <summary>
        ''' Same cleanup sequence without running NotaValorizzata, so formulas in the text are not
        ''' valued.
        ''' </summary>
        Public Sub PrepareToWord()

            rtfDocument.RemoveBookMark()
            GetPosSezioni()
            RimuoviSezioni()

            RimuoviFormulaTag()
            RimuoviTassonomiaXBRL()
        End Sub


        Public Sub PrepareToWord(ByVal Conn As AppDb.AppDbConnection)
            rtfDocument.RemoveBookMark()
            GetPosSezioni()
            ' The connection is passed only to RimuoviSezioni; the other steps are unchanged.
            RimuoviSezioni(Conn)
            RimuoviFormulaTag()
            RimuoviTassonomiaXBRL()
        End Sub

        ''' <summary>
        ''' Matches the parameterless PrepareToWord except that RimuoviTassonomiaXBRL is skipped, so
        ''' the XBRL taxonomy tags stay in the text.
        ''' </summary>
        Public Sub PrepareToXBRL()
            rtfDocument.RemoveBookMark()
            GetPosSezioni()
            RimuoviSezioni()
            RimuoviFormulaTag()
        End Sub

        Public Sub DetectWord()
            'Determina il nome della classe da cercare
            Dim ClassName As String = "WDMAIN"
            Dim ptr As Long

            'Determina l'handle della finestra Top-Level 
            'avente il Class name determinato prima
            ptr = FindWindow(ClassName, 0)

            'Se ha Trovato il handle Identifica una finestra aperta
            'e corrispondente alla ricerca
            If ptr = 0 Then

            Else

                ' FindWindow returns zero when no matching window exists, in which case nothing is
                ' sent; otherwise message &H412 is sent with both parameters zero.
                SendMessage(ptr, &H412, 0, 0)

            End If
        End Sub

        ''' <summary>
        ''' ANSI entry point; passing zero as the window name lets any title match, so only the
        ''' class name filters.
        ''' </summary>
        Public Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As IntPtr) As IntPtr

        ''' <summary>
        ''' SendMessage waits until the target window has processed the message before returning.
        ''' </summary>
        Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hWnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr

    End Class

End Namespace
