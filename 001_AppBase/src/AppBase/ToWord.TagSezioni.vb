' Helpers used while turning a Word template into a note document. They convert the template to
' RTF, locate and strip angle-bracket tags in the rich text control rtfDocument, cut out unwanted
' sections, and read table lists and table options from the database. Almost every routine uses
' the control's selection as scratch space and resets or overwrites it, so callers must not rely
' on a selection surviving these calls. GetPosSezioni must fill ElencoSezioni before
' RimuoviSezioni runs, because the stored character offsets are valid only for the text as it was
' when it was scanned. FindTag reports its result through the shared TypeTag, CurrentTag and
' CurrentRTF fields as well as its return value.
Imports AppBase.TextFunctions
Imports AppBase.ExcelFunctions
Imports AppComponents
Imports System.IO
Imports AppObject
Imports AppDBBaseClass
Imports ImpExpData
Imports System.Drawing
Imports System.Threading
Imports System.ComponentModel
Imports Microsoft.Office.Interop
Imports DocumentManager
Imports System.Windows.Forms

Namespace AppBase
Partial Public Class ToWord
  'Codice della nota
  'tipo della nota
  'Testa del bilancio Collegato
  'Sezioni da mantenere nella nota

  'Document Manager

  'mostra la barra di progressione

#Region "Metodi e function per gestire la form delle progressione"
  Public Sub ShowWaitForm()
    ' When generation is flagged "T" no wait window is created, so frmWait stays Nothing and
    ' SetWaitFormProgressBar does nothing.
    If VisualizzaGenerazione = "T" Then
      Exit Sub
    End If
    frmWait = New frmWaitWindow()
    frmWait.Show()
    frmWait.Refresh()
    ' Blocks the calling thread for 800 ms after the window is shown and repainted.
    System.Threading.Thread.Sleep(800)
  End Sub

  Public Sub SetWaitFormProgressBar(ByVal value As Integer)
    If Not frmWait Is Nothing Then
      frmWait.SetPerformStep(value)
    End If
  End Sub
#End Region

#Region "Features utillize per manipolare il file RTF"
  ''' <summary>
  ''' Returns the path of an RTF file with the same name in the same folder as the template, so
  ''' Nota.dotx gives Nota.rtf. When that file already exists it is returned as is and no conversion
  ''' runs.
  ''' </summary>
  Private Function ConvertDotToRtf(ByVal pathFileName As String, ByVal docMgr As DocumentManager.DocumentMgr) As String
    Dim pathFile As String = Path.GetDirectoryName(pathFileName) & Path.DirectorySeparatorChar
    Dim nomefile As String = Path.GetFileNameWithoutExtension(pathFileName)
    Dim estensione As String = System.IO.Path.GetExtension(pathFileName)
    If Not File.Exists(pathFile & nomefile & ".rtf") Then
      ' Only a ".dotx" extension, in any case, is loaded as DotX. Every other extension is loaded
      ' as Doc.
      If estensione.ToLower = ".dotx" Then
        docMgr.LoadDocument(pathFile & nomefile & estensione, DocumentManager.DocuFormat.DotX)
      Else
        docMgr.LoadDocument(pathFile & nomefile & estensione, DocumentManager.DocuFormat.Doc)
      End If
      docMgr.SaveDocument(pathFile & nomefile & ".rtf", DocumentManager.DocuFormat.Rtf)
    End If
    Return pathFile & nomefile & ".rtf"
  End Function
  ''' <summary>
  ''' Works late-bound on the Word application object. CentimetersToPoints turns the 1.25 cm gap
  ''' between the two columns into points.
  ''' </summary>
  Private Sub SetTextColumns(ByRef objWordApp As Object)
    'imposta le colonne su 2
    objWordApp.ActiveDocument.PageSetup.TextColumns.SetCount(NumColumns:=2)
    objWordApp.ActiveDocument.PageSetup.TextColumns.EvenlySpaced = True
    objWordApp.ActiveDocument.PageSetup.TextColumns.LineBetween = False
    objWordApp.ActiveDocument.PageSetup.TextColumns.Spacing = objWordApp.CentimetersToPoints(1.25)
  End Sub
  ''' <summary>
  ''' Returns the RTF between &lt;Tassonomia&gt; and &lt;/Tassonomia&gt;, matched case-sensitively,
  ''' and writes the trimmed plain text into Text. If either tag is missing, the return value is
  ''' Nothing and Text is left unchanged.
  ''' </summary>
  Public Function GetTestoTassonomia(ByVal Tassonomia As String, ByRef Text As String) As String
    Dim Rtf As String
    Dim IndStart As Integer = -1, IndEnd As Integer = -1

    'cerca l'indice in cui comincia la tassonomia "Debiti" esempio
    IndStart = rtfDocument.Find("<" & Tassonomia & ">", RichTextBoxFinds.MatchCase)

    If IndStart < 0 Then
      Exit Function
    End If

    'Calcola l'indice da cui comincia il testo
    IndStart += Tassonomia.Length + 2
    'Cerca la tassonomia di fine cella 
    IndEnd = rtfDocument.Find("</" & Tassonomia & ">", IndStart, RichTextBoxFinds.MatchCase)
    If IndEnd > 0 Then
      rtfDocument.SelectionStart = IndStart
      rtfDocument.SelectionLength = IndEnd - IndStart
      rtfDocument.Select(IndStart, IndEnd - IndStart)
      Rtf = rtfDocument.SelectedRtf.Trim
      Text = rtfDocument.SelectedText.Trim
    End If
    ' Clears the selection so later Find calls and edits do not work on a leftover range.
    rtfDocument.SelectionStart = 0
    rtfDocument.SelectionLength = 0
    Return Rtf
  End Function
  ''' <summary>
  ''' Searches from StartIndex for every entry of ArrayTag and returns the earliest position found,
  ''' or -1. The tag type and text at that position are left in TypeTag, CurrentTag and CurrentRTF.
  ''' </summary>
  Private Function FindTag(ByVal StartIndex As Integer) As Integer
    Dim i As Integer
    Dim IndStart, IndEnd As Integer
    Dim Indice As Integer
    IndStart = -1
    IndEnd = -1
    Indice = -1

    If StartIndex >= 0 And StartIndex < rtfDocument.TextLength Then
      For i = 0 To ArrayTag.Length - 1
        IndStart = rtfDocument.Find(ArrayTag(i), StartIndex, RichTextBoxFinds.MatchCase)

        ' Keeps the smallest non-negative position found so far. When two tags start at the same
        ' place, the one earlier in ArrayTag wins because the comparison is strict. For example, a
        ' hit at 120 for entry 1 and then a hit at 40 for entry 4 leaves 40 with type
        ' TabeBilancio.
        If IndEnd >= 0 Then
          IndEnd = IIf(IndStart >= 0 And IndStart < IndEnd, IndStart, IndEnd)
        Else
          IndEnd = IndStart
        End If

        ' Updates the shared fields only when the best position changed. The Case numbers must
        ' stay in the same order as the entries of ArrayTag.
        If IndEnd <> Indice Then 'append value if exists a new row
          Select Case i
            Case 0
              TypeTag = EnhRichTextBox.TipoTag.PageBreak
            Case 1
              TypeTag = EnhRichTextBox.TipoTag.Tabella
            Case 2
              TypeTag = EnhRichTextBox.TipoTag.TabellaDuplicaOpen
            Case 3
              TypeTag = EnhRichTextBox.TipoTag.TabellaDuplicaClose
            Case 4
              TypeTag = EnhRichTextBox.TipoTag.TabeBilancio
            Case 5
              TypeTag = EnhRichTextBox.TipoTag.TabeBilancioTraslato
            Case 6
              TypeTag = EnhRichTextBox.TipoTag.ColumnBreak
            Case 7
              TypeTag = EnhRichTextBox.TipoTag.ElencoTabelle
            Case 8
              TypeTag = EnhRichTextBox.TipoTag.ElencoTabelleBilancio
            Case 9
              TypeTag = EnhRichTextBox.TipoTag.TabellaGenerica
          End Select

          CurrentTag = GetTag(IndEnd)
          ' GetTag has just selected the whole tag, so SelectedRtf is the tag's own RTF.
          CurrentRTF = rtfDocument.SelectedRtf
          Indice = IndEnd
        End If
      Next
    End If
    rtfDocument.SelectionStart = 0
    rtfDocument.SelectionLength = 0
    Return IndEnd
  End Function
  ''' <summary>
  ''' Records each section-start tag as a pair of its character offset and section name, in document
  ''' order.
  ''' </summary>
  Private Sub GetPosSezioni()
    Dim IndStart As Integer
    Dim Tag As String = Trim("< Inizio Sezione : ")
    Dim IndEnd As Integer
    ElencoSezioni = New ArrayList
    IndStart = rtfDocument.Find(Tag, RichTextBoxFinds.MatchCase)

    Dim NomeSezione As String
    While IndStart >= 0
      NomeSezione = GetTag(IndStart)
      IndEnd = IndStart + NomeSezione.Length
      ' Drops the marker plus one space at the front and " >" at the end. "< Inizio Sezione :
      ' Crediti >" has 28 characters, so this takes Substring(19, 28 - 18 - 3 = 7), which is
      ' "Crediti". Trim has already shortened the marker to 18 characters.
      NomeSezione = NomeSezione.Substring(Tag.Length + 1, NomeSezione.Length - Tag.Length - 3)
      ElencoSezioni.Add(New ValueDescriptionItem(IndStart, NomeSezione))
      IndStart = rtfDocument.Find(Tag, IndEnd, RichTextBoxFinds.MatchCase)

    End While
  End Sub

  ''' <summary>
  ''' Returns Nothing unless the character at Index is "&lt;". On a match it leaves the whole tag,
  ''' up to and including the next "&gt;", selected.
  ''' </summary>
  Private Function GetTag(ByVal Index As Integer) As String
    Dim c As Char

    If Index >= 0 And Index < rtfDocument.TextLength Then
      c = rtfDocument.Text.Chars(Index)
      If c = "<" Then
        rtfDocument.SelectionStart = Index
        rtfDocument.SelectionLength = rtfDocument.Text.IndexOf(">", Index) - Index + 1
        GetTag = rtfDocument.SelectedText
      Else

      End If
    Else

    End If
  End Function


  ''' <summary>
  ''' Doubles every single quote so the name can sit inside a quoted filter string, so dell'attivo
  ''' becomes dell''attivo. An empty input comes back empty.
  ''' </summary>
  Private Function AddApice(ByVal Stringa As String) As String
    Dim c As Integer
    Dim vet() As String
    vet = Stringa.Split("'")
    AddApice = ""
    For c = vet.GetLowerBound(0) To vet.GetUpperBound(0)
      AddApice = AddApice + IIf(c > 0, "''", "") + vet(c)
    Next
    AddApice = IIf(AddApice = "", Stringa, AddApice)
  End Function

  Private Sub RimuoviFormulaTag()
    RimuoviTag(" Formula : ")
  End Sub

  Private Sub RimuoviTassonomiaXBRL()
    RimuoviTag("itcc-ci")
    RimuoviTag("/itcc-ci")
    RimuoviTag(" Tabella_HTML : ")
  End Sub
  Private Sub RimuoviTag(ByVal value As String)
    Dim IndStart As Integer
    Dim i As Integer
    ' Trim drops the trailing space, so " Formula : " searches for "< Formula :".
    Dim Tag As String = Trim("<" & value)
    IndStart = rtfDocument.Find(Tag, RichTextBoxFinds.MatchCase)

    ' Each pass searches again from the start, because removing text shifts every later offset.
    While IndStart >= 0
      rtfDocument.RemoveTag(IndStart)
      If rtfDocument.SelectionStart < rtfDocument.TextLength Then
        ' If another tag follows right after the removed one, only its "<" and ">" are deleted.
        ' The text between them stays in the document.
        If rtfDocument.Text.Chars(rtfDocument.SelectionStart) = "<" Then
          rtfDocument.SelectionLength = 1
          rtfDocument.SelectedText = ""
          i = rtfDocument.SelectionStart
          While rtfDocument.Text.Chars(i) <> ">"
            i += 1
          End While
          If rtfDocument.Text.Chars(i) = ">" Then
            rtfDocument.SelectionStart = i
            rtfDocument.SelectionLength = 1
            rtfDocument.SelectedText = ""
          End If
        End If
      End If
      IndStart = rtfDocument.Find(Tag, RichTextBoxFinds.MatchCase)

    End While
  End Sub

  Private Sub RimuoviSezioni()
    RimuoviSezioni(AppEnv.EnvConnLocal.Conn)
  End Sub
  Private Sub RimuoviSezioni(ByVal Conn As AppDb.AppDbConnection)
    Dim CapNota As NotaCapitoli
    Dim IntStart As Integer
    Dim IntEnd As Integer
    Dim x As Integer

    ' Each section runs from its own start to the start of the next section, or to the end of the
    ' text for the last one.
    IntEnd = rtfDocument.TextLength 'deve cominciare dalla lunghezza dell'rtf  perchè elimino elementi dalla fine al fondo.
    ' Globale and Layout notes read their chapters through the global connection. Locale and XBRL
    ' notes use the connection passed in.
    Select Case TipoNota
      Case AppDBBaseClass.Nota.TipoNota.Globale, AppDBBaseClass.Nota.TipoNota.Layout
        CapNota = New NotaCapitoli(AppEnv.EnvConnGlobal.Conn, "CapitoliNota", NotaID)
      Case AppDBBaseClass.Nota.TipoNota.Locale, AppDBBaseClass.Nota.TipoNota.XBRL
        CapNota = New NotaCapitoli(Conn, "CapitoliNota", NotaID)
    End Select
    CapNota.GetTable()
    ' Works from the last section to the first, so deleting a later range never moves the offsets
    ' of sections still waiting to be handled. For example, with sections at 100 and 400 in 1000
    ' characters, it first handles 400 with length 600, then 100 with length 300.
    For x = ElencoSezioni.Count - 1 To 0 Step -1
      IntStart = ElencoSezioni.Item(x).StoreValue
      IntEnd -= IntStart
      'rimuove la sezione se esiste per il modello ma non è tra le sezioni della nota.
      With CapNota
        ' The whole expression is true only when CapitoliNota has a row with this description and
        ' ChkSezione finds no matching entry in Sezioni. In that case the whole range is deleted.
        If (.SelectRow("Descrizione = '" + AddApice(ElencoSezioni.Item(x).Description) + "'").Length <= 0 OrElse ChkSezione(ElencoSezioni.Item(x).Description)) = False Then
          RimuoviSezione(IntStart, IntEnd)
        Else
          ' A kept section loses only its start tag, plus a line feed directly after it.
          rtfDocument.RemoveTag(IntStart)
          If rtfDocument.Text.Chars(rtfDocument.SelectionStart) = Chr(10) Then
            rtfDocument.SelectionLength = 1
            rtfDocument.SelectedText = ""
          End If
        End If
      End With
      IntEnd = IntStart
    Next
  End Sub
  Private Sub RimuoviSezione(ByVal Start As Integer, ByVal Length As Integer)
    rtfDocument.SelectionStart = Start
    rtfDocument.SelectionLength = Length
    rtfDocument.SelectedText = ""
  End Sub
  ''' <summary>
  ''' Compares Sezione with the "Descrizione" of each row in Sezioni and stops at the first match.
  ''' It returns False when nothing matches or when Sezioni has no rows.
  ''' </summary>
  Public Function ChkSezione(ByVal Sezione As String) As Boolean
    Dim i As Integer
    ChkSezione = False
    For i = 0 To Sezioni.Length - 1
      If Sezioni(i).Item("Descrizione") = Sezione Then
        ChkSezione = True
        Exit For
      End If
    Next
  End Function
  Private Function GetElencoTabelle(ByVal TipoTabella As TabelleTeste.TipoTabella) As String
    Dim Tab As TabelleTeste
    GetElencoTabelle = ""
    ' The two "?" placeholders are bound by position: Param(0) is the linked entity code from
    ' TestaBilancioColl(0), and Param(1) is the table type.
    Tab = New TabelleTeste(AppEnv.EnvConnLocal.Conn, "TabelleTeste")
    Tab.WhereString = "CodEntitaColl=? And Tipo=?"
    Tab.Param(0) = TestaBilancioColl(0)
    Tab.Param(1) = TipoTabella
    Tab.GetTable()
    While Not Tab.NoMoreRows
      ' Each description is followed by a Chr(15) separator, and the result is an empty string
      ' when no rows match.
      GetElencoTabelle += Tab.Item("Descrizione") + Chr(15)
      Tab.GetNextRow()
    End While
  End Function
  ''' <summary>
  ''' Turns a ";"-separated argument list into three slots. "OO" goes to slot 1, "AUTOFIT" goes to
  ''' slot 2, and all other items are joined back with ";" into slot 0. For example,
  ''' "A;OO;B;AUTOFIT" gives {"A;B", "OO", "AUTOFIT"}, and any flag that is absent stays Nothing.
  ''' </summary>
  Public Function GetTabParm(ByVal Args As String) As String()
    Dim i As Integer
    Dim vet() As String
    Dim ParamGrid(2) As String
    'Estrapolazione dei parametri
    vet = Args.Split(";")
    For i = 0 To vet.Length - 1
      Select Case vet(i)
        Case "OO"
          ParamGrid(1) = vet(i)
        Case "AUTOFIT"
          ParamGrid(2) = vet(i)
        Case Else
          If ParamGrid(0) = "" Then
            ParamGrid(0) = vet(i)
          Else
            ParamGrid(0) += ";" + vet(i)
          End If
      End Select
    Next
    GetTabParm = ParamGrid
  End Function
  'carica dinamicamente il contenuto delle tabelle anagrafiche nell'documento rtf
  Private Sub TabelleToWord(ByVal WordApp As Object, ByVal CodTab() As String, ByVal TipoTab As Integer)
    ' Uses the local connection and passes Nothing for the last argument of the five-argument
    ' overload.
    TabelleToWord(AppEnv.EnvConnLocal.Conn, WordApp, CodTab, TipoTab, Nothing)
  End Sub
  ''' <summary>
  ''' Same as the overload above, but with a caller-supplied connection.
  ''' </summary>
  Private Sub TabelleToWord(ByVal Conn As AppDb.AppDbConnection, ByVal WordApp As Object, ByVal CodTab() As String, ByVal TipoTab As Integer)
    TabelleToWord(Conn, WordApp, CodTab, TipoTab, Nothing)
  End Sub
#End Region
End Class
End Namespace
