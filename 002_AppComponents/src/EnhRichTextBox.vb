''' <summary>
''' RichTextBox for the note documents. Tags are bracketed markers such as "&lt; SegnaLibro &gt;"
''' or "&lt; Tabella : X &gt;", written in a colour of their own, that the export to Word finds and
''' replaces.
''' </summary>
Public Class EnhRichTextBox
   Inherits System.Windows.Forms.RichTextBox

   ''' <summary>
   ''' The marker of a bookmark, as inserted by the note editor.
   ''' </summary>
   Private Const BookMarkTag As String = "< SegnaLibro >"

   ''' <summary>
   ''' Kinds of tag the export recognises in a document, in the order of its list of tag texts.
   ''' </summary>
   Public Enum TipoTag
      PageBreak
      Tabella
      TabellaDuplicaOpen
      TabellaDuplicaClose
      TabeBilancio
      TabeBilancioTraslato
      ColumnBreak
      ElencoTabelle
      ElencoTabelleBilancio
      TabellaGenerica
   End Enum

   Public Sub New()
      MyBase.New()
   End Sub

   ''' <summary>
   ''' Format 0 (DataFormats.GetFormat(0), which Mono does not name) asks whether the clipboard holds
   ''' anything the box can paste, i.e. rich or plain text; other formats are checked by RichTextBox.
   ''' </summary>
   Public Shadows Function CanPaste(ByVal clipFormat As DataFormats.Format) As Boolean
      If clipFormat Is Nothing OrElse clipFormat.Id = 0 Then
         Return Clipboard.ContainsText(TextDataFormat.Rtf) OrElse Clipboard.ContainsText()
      End If
      Return MyBase.CanPaste(clipFormat)
   End Function

   ''' <summary>
   ''' The font of the selection, Nothing when the selection has no single font, as in RichTextBox;
   ''' Mono's RichTextBox throws instead where no piece of text follows the caret.
   ''' </summary>
   Public Shadows Property SelectionFont() As Font
      Get
         Try
            Return MyBase.SelectionFont
         Catch ex As NullReferenceException
            Return Nothing
         End Try
      End Get
      Set(ByVal Value As Font)
         MyBase.SelectionFont = Value
      End Set
   End Property

   ''' <summary>
   ''' Searches the text as RichTextBox.Find does and selects the text found, which Mono's
   ''' RichTextBox leaves unselected; returns its position, -1 when it is not found.
   ''' </summary>
   Public Shadows Function Find(ByVal str As String, ByVal options As RichTextBoxFinds) As Integer
      Return Seleziona(MyBase.Find(str, options), str)
   End Function

   Public Shadows Function Find(ByVal str As String, ByVal start As Integer, ByVal options As RichTextBoxFinds) As Integer
      Return Seleziona(MyBase.Find(str, start, options), str)
   End Function

   Public Shadows Function Find(ByVal str As String, ByVal start As Integer, ByVal [end] As Integer, ByVal options As RichTextBoxFinds) As Integer
      Return Seleziona(MyBase.Find(str, start, [end], options), str)
   End Function

   Private Function Seleziona(ByVal Pos As Integer, ByVal str As String) As Integer
      If Pos >= 0 Then Me.Select(Pos, str.Length)
      Return Pos
   End Function

   ''' <summary>
   ''' Writes the tag in place of the selection, in the given colour, and leaves the caret after it.
   ''' Text typed afterwards takes the colour the caret had before.
   ''' </summary>
   Public Sub InsertTag(ByVal Tag As String, ByVal TagColor As Color)
      Dim prevColor As Color = Me.SelectionColor
      Dim start As Integer = Me.SelectionStart
      Me.SelectedText = Tag
      Me.Select(start, Tag.Length)
      Me.SelectionColor = TagColor
      Me.Select(start + Tag.Length, 0)
      Me.SelectionColor = prevColor
   End Sub

   ''' <summary>
   ''' Like InsertTag, with the tag on a line of its own: a line feed goes before it when the caret
   ''' is not at the start of a line, and one always follows it.
   ''' </summary>
   Public Sub InsertTagLf(ByVal Tag As String, ByVal TagColor As Color)
      Dim pos As Integer = Me.SelectionStart
      If pos > 0 AndAlso Me.Text.Chars(pos - 1) <> ControlChars.Lf Then
         Me.SelectedText = ControlChars.Lf
      End If
      InsertTag(Tag, TagColor)
      Me.SelectedText = ControlChars.Lf
   End Sub

   ''' <summary>
   ''' Deletes the tag that contains the character at Index, from its "&lt;" through its "&gt;", and
   ''' puts the caret where the tag began. An index outside any tag changes nothing.
   ''' </summary>
   Public Sub RemoveTag(ByVal Index As Integer)
      Dim txt As String = Me.Text
      If Index < 0 OrElse Index >= txt.Length Then Return
      ' The tag begins at the last "<" at or before Index, provided no ">" closes it before Index.
      Dim tagStart As Integer = txt.LastIndexOf("<"c, Index)
      If tagStart < 0 Then Return
      Dim closeAt As Integer = txt.IndexOf(">"c, tagStart)
      If closeAt < 0 OrElse closeAt < Index Then Return
      Me.SelectionStart = tagStart
      Me.SelectionLength = closeAt - tagStart + 1
      Me.SelectedText = ""
      Me.SelectionStart = tagStart
      Me.SelectionLength = 0
   End Sub

   ''' <summary>
   ''' Deletes every bookmark tag of the document.
   ''' </summary>
   Public Sub RemoveBookMark()
      Dim pos As Integer = Me.Find(BookMarkTag, RichTextBoxFinds.MatchCase)
      While pos >= 0
         Me.Select(pos, BookMarkTag.Length)
         Me.SelectedText = ""
         pos = Me.Find(BookMarkTag, RichTextBoxFinds.MatchCase)
      End While
      Me.SelectionLength = 0
   End Sub

End Class
