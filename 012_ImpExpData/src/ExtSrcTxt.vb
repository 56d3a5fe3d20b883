' Reads or writes a text file one record at a time, either as separator-delimited fields or as
' fixed-width fields cut out by column ranges. A constructor opens the file in one direction only,
' a reader for import or a writer for export, and Dispose closes that same stream. On import,
' callers either call GetLine, which reads and splits in one step, or FetchLine followed by
' ParseLine or ParseLineQuoted. The values land in a shared field array that is read through
' Field, while EOF and PercentDone track progress. On export, callers set FieldCount, fill each
' Field, then call PutLine.
Option Strict Off
Option Explicit On 

Imports System.IO
Imports System.Text

Public Class ExtSrcTxt
    Implements IExtSrcManager


    ''' <summary>
    ''' Used only until a constructor runs; both constructors replace it with the given name.
    ''' </summary>
    Const DEFAULT_FILE_NAME As String = "Import.txt"
    Const DEFAULT_SEPARATOR As Char = ";"
    ''' <summary>
    ''' Ctrl+Z character; the read loops skip a line made of only this character, as they skip a
    ''' blank line.
    ''' </summary>
    Const CHAR_EOF As Char = Chr(26)

    Enum Direction
        Import = 0
        Export = 1
    End Enum

    Enum TypeIE
        Separator = 0
        Fixed = 1
    End Enum

    Dim mFileName As String = DEFAULT_FILE_NAME
    ''' <summary>
    ''' Taken when the object is created, so a relative run location decides the folder unless the
    ''' four-argument constructor supplies one.
    ''' </summary>
    Dim mPath As String = System.Environment.CurrentDirectory
    ''' <summary>
    ''' These hold the TypeIE and Direction values as bytes; Dispose reuses mDirection to close the
    ''' stream that was opened.
    ''' </summary>
    Dim mTypeIE As Byte
    Dim mDirection As Byte

    Dim SrReadLine As StreamReader
    Dim SrWriteLine As StreamWriter


    Dim mEOF As Boolean
    ''' <summary>
    ''' Split treats every character here as a separator, PutLine writes only the first one, and
    ''' CheckStringDelim rejoins with the whole array.
    ''' </summary>
    Dim mFieldSeparator() As Char = {";"}
    Dim mRowSeparator As Char
    Dim mStringDelimiter As Char
    ''' <summary>
    ''' Fixed-width layout: row i holds the 1-based start column in (i,0) and the inclusive end
    ''' column in (i,1); it must be set before any fixed-width read.
    ''' </summary>
    Public FieldFromTo As Integer(,)
    Dim mCurrentLine As String = ""
    Dim mPercentDone As Single = -1
    ''' <summary>
    ''' mLengthEnd is the file size in bytes, while mLengthPos adds characters plus one per line, so
    ''' progress is approximate when characters or line ends take more than one byte.
    ''' </summary>
    Dim mLengthEnd As Long
    Dim mLengthPos As Long
    Dim mFieldCount As Integer = -1
    Dim mField() As String
    ''' <summary>
    ''' Loop counter shared by the parse methods; after each loop it equals the number of layout
    ''' rows, which Array.Copy then uses as the count.
    ''' </summary>
    Dim I As Integer
    ''' <summary>
    ''' Counts every line read, blank lines included.
    ''' </summary>
    Dim RowPos As Integer

    Public Sub Dispose()
        CloseSource(mDirection)
    End Sub

    Public Sub New(ByVal FileName As String, ByVal TypeIE As TypeIE, ByVal Direction As Direction)
        mFileName = FileName
        mTypeIE = TypeIE
        mDirection = Direction
        OpenSource(Direction)
    End Sub

    Public Sub New(ByVal FileName As String, ByVal Path As String, ByVal TypeIE As TypeIE, ByVal Direction As Direction)
        mFileName = FileName
        mPath = Path
        mTypeIE = TypeIE
        mDirection = Direction
        OpenSource(Direction)
    End Sub

    Private Sub OpenSource(ByVal Direction As Direction)
        Try
            Select Case Direction
                Case 0
                    ' Encoding.Default is the system ANSI code page, so import and export use the
                    ' same encoding.
                    SrReadLine = New StreamReader(mPath & Path.DirectorySeparatorChar & mFileName, System.Text.Encoding.Default)
                    If SrReadLine.BaseStream.CanSeek Then
                        SrReadLine.BaseStream.Seek(0, SeekOrigin.Begin)
                    End If
                    mLengthEnd = SrReadLine.BaseStream.Length()
                    mPercentDone = 0
                    RowPos = 0
                    ' An empty file starts with EOF already true.
                    mEOF = (SrReadLine.Peek() <= -1)
                Case 1
                    ' False overwrites any existing file instead of appending.
                    SrWriteLine = New StreamWriter(mPath & Path.DirectorySeparatorChar & mFileName, False, System.Text.Encoding.Default)
            End Select
        Catch ex As Exception
            Throw
        End Try

    End Sub

    Private Sub CloseSource(ByVal Direction As Direction)
        Try
            Select Case Direction
                Case 0
                    SrReadLine.Close()
                Case 1
                    SrWriteLine.Close()
            End Select
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Returns 0, or -1 if the record type is neither layout. Fixed joins fields with nothing
    ''' between them, so each value must already be padded to its width; Separator puts the first
    ''' separator character between fields, e.g. {"a","b"} with ";" gives a;b.
    ''' </summary>
    Public Function PutLine() As Integer Implements IExtSrcManager.PutLine
        Dim i As Integer
        Try
            PutLine = 0
            Select Case mTypeIE
                Case TypeIE.Fixed
                    mCurrentLine = ""
                    For i = 0 To mField.Length - 1
                        mCurrentLine &= mField(i)
                    Next
                    SrWriteLine.WriteLine(mCurrentLine)
                Case TypeIE.Separator
                    mCurrentLine = mField(0)
                    For i = 1 To mField.Length - 1
                        mCurrentLine &= mFieldSeparator(0) & mField(i)
                    Next
                    SrWriteLine.WriteLine(mCurrentLine)
                Case Else
                    PutLine = -1
            End Select

        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Reads up to the next line that is not blank and not a lone Ctrl+Z, then splits it.
    ''' Returns the Peek code of the last line read, or -1 at end of file.
    ''' </summary>
    Public Function GetLine() As Integer Implements IExtSrcManager.GetLine
        Dim Car As Integer
        Dim FT As String()
        Dim c As Integer

        Try
            Do
                ' Car is the Peek code taken before the last read, so it is -1 only when the loop
                ' stopped at end of file.
                Car = SrReadLine.Peek()
                If SrReadLine.Peek() > -1 Then
                    mCurrentLine = SrReadLine.ReadLine
                    RowPos += 1
                    ' A blank line is read but neither parsed nor added to progress, and the loop
                    ' moves on to the next line.
                    If mCurrentLine.Trim <> "" Then
                        If mTypeIE = TypeIE.Separator Then
                            mField = mCurrentLine.Split(mFieldSeparator)
                            mFieldCount = mField.Length
                        Else
                            FT = New String(FieldFromTo.GetUpperBound(0)) {}
                            For I = FieldFromTo.GetLowerBound(0) To FieldFromTo.GetUpperBound(0)
                                ' Example: with start 3, end 5 and the line ABCDEFG,
                                ' Substring(2,3) gives CDE; if the line is only ABCD, the next
                                ' branch takes Substring(2,2), giving CD.
                                If FieldFromTo.GetValue(I, 1) <= mCurrentLine.Length Then
                                    FT(I) = mCurrentLine.Substring(FieldFromTo.GetValue(I, 0) - 1, FieldFromTo.GetValue(I, 1) - FieldFromTo.GetValue(I, 0) + 1) 'sostituisce MID di Access
                                    c += 1
                                Else
                                    ' A start at or past the line's length leaves the slot Nothing
                                    ' and uncounted; Field later turns it into "".
                                    If FieldFromTo.GetValue(I, 0) >= mCurrentLine.Length Then
                                    Else
                                        FT(I) = mCurrentLine.Substring(FieldFromTo.GetValue(I, 0) - 1, mCurrentLine.Length - FieldFromTo.GetValue(I, 0) + 1) 'sostituisce MID di Access
                                        c += 1
                                    End If
                                End If
                            Next
                            ' Counts only the slots actually filled, so it can be lower than the
                            ' number of layout rows.
                            mFieldCount = c
                            mField = New String(FieldFromTo.GetUpperBound(0)) {}
                            Array.Copy(FT, mField, I)
                        End If
                        mLengthPos += mCurrentLine.Length + 1
                        ' Example: in a 1000-byte file, a 49-character line adds 50, giving 5
                        ' percent.
                        mPercentDone = mLengthPos * 100 / mLengthEnd
                    End If
                Else
                    mCurrentLine = ""
                    ' At end of file, Split of "" yields one empty field, so every Field index
                    ' returns "", while mFieldCount keeps its previous value.
                    mField = mCurrentLine.Split(mFieldSeparator)
                    mEOF = True
                    mPercentDone = 100
                End If
            Loop While (mCurrentLine.Trim = "" Or mCurrentLine = CHAR_EOF) And Not mEOF
        Catch ex As Exception
            Throw
        End Try
        Return Car
    End Function

    ''' <summary>
    ''' Reads the next line without splitting it. Use ParseLine or ParseLineQuoted afterwards. Unlike
    ''' GetLine, every line read counts toward progress.
    ''' </summary>
    Public Function FetchLine() As Integer
        Dim Car As Integer

        Try
            Do
                Car = SrReadLine.Peek()
                If SrReadLine.Peek() > -1 Then
                    mCurrentLine = SrReadLine.ReadLine
                    RowPos += 1
                    ' Progress is added for every line here, blank or not, unlike in GetLine.
                    mLengthPos += mCurrentLine.Length + 1
                    mPercentDone = mLengthPos * 100 / mLengthEnd
                Else
                    mCurrentLine = ""
                    mField = mCurrentLine.Split(mFieldSeparator)
                    mEOF = True
                    mPercentDone = 100
                End If
            Loop While (mCurrentLine.Trim = "" Or mCurrentLine = CHAR_EOF) And Not mEOF
        Catch ex As Exception
            Throw
        End Try
        Return Car
    End Function

    ''' <summary>
    ''' Splits mCurrentLine, as left by FetchLine, with the same rules as GetLine; a blank current
    ''' line leaves mField from the previous record.
    ''' </summary>
    Public Function ParseLine() As Object
        Dim FT As String()
        Dim c As Integer

        If mCurrentLine.Trim <> "" Then
            If mTypeIE = TypeIE.Separator Then
                mField = mCurrentLine.Split(mFieldSeparator)
                mFieldCount = mField.Length
            Else
                FT = New String(FieldFromTo.GetUpperBound(0)) {}
                For I = FieldFromTo.GetLowerBound(0) To FieldFromTo.GetUpperBound(0)
                    If FieldFromTo.GetValue(I, 1) <= mCurrentLine.Length Then
                        FT(I) = mCurrentLine.Substring(FieldFromTo.GetValue(I, 0) - 1, FieldFromTo.GetValue(I, 1) - FieldFromTo.GetValue(I, 0) + 1) 'sostituisce MID di Access
                        c += 1
                    Else
                        If FieldFromTo.GetValue(I, 0) >= mCurrentLine.Length Then
                        Else
                            FT(I) = mCurrentLine.Substring(FieldFromTo.GetValue(I, 0) - 1, mCurrentLine.Length - FieldFromTo.GetValue(I, 0) + 1) 'sostituisce MID di Access
                            c += 1
                        End If
                    End If
                Next
                mFieldCount = c
                mField = New String(FieldFromTo.GetUpperBound(0)) {}
                Array.Copy(FT, mField, I)
            End If
        End If
    End Function

    ''' <summary>
    ''' Same as ParseLine, except that separator records pass through CheckStringDelim so separators
    ''' inside delimited strings stay in the value.
    ''' </summary>
    Public Function ParseLineQuoted() As Object
        Dim FT As String()
        Dim c As Integer
        If mCurrentLine.Trim <> "" Then
            If mTypeIE = TypeIE.Separator Then
                mField = mCurrentLine.Split(mFieldSeparator)
                CheckStringDelim()
                mFieldCount = mField.Length
            Else
                FT = New String(FieldFromTo.GetUpperBound(0)) {}
                For I = FieldFromTo.GetLowerBound(0) To FieldFromTo.GetUpperBound(0)
                    If FieldFromTo.GetValue(I, 1) <= mCurrentLine.Length Then
                        FT(I) = mCurrentLine.Substring(FieldFromTo.GetValue(I, 0) - 1, FieldFromTo.GetValue(I, 1) - FieldFromTo.GetValue(I, 0) + 1) 'sostituisce MID di Access
                        c += 1
                    Else
                        If FieldFromTo.GetValue(I, 0) >= mCurrentLine.Length Then
                        Else
                            FT(I) = mCurrentLine.Substring(FieldFromTo.GetValue(I, 0) - 1, mCurrentLine.Length - FieldFromTo.GetValue(I, 0) + 1) 'sostituisce MID di Access
                            c += 1
                        End If
                    End If
                Next
                mFieldCount = c
                mField = New String(FieldFromTo.GetUpperBound(0)) {}
                Array.Copy(FT, mField, I)
            End If
        End If
    End Function


    ''' <summary>
    ''' A field that opens a delimited string but does not close it is merged into the next one.
    ''' Example: with delimiter " and the line "a;b;c", Split gives "a | b | c". i=0 forwards "a;b
    ''' into slot 1, i=1 forwards "a;b;c" into slot 2, and i=2 keeps it, leaving one field.
    ''' </summary>
    Private Sub CheckStringDelim()
        Dim t As String()
        Dim i As Integer
        Dim c As Integer
        t = New String(mField.GetUpperBound(0)) {}
        For i = 0 To mField.GetUpperBound(0)
            If mField(i).StartsWith(mStringDelimiter) AndAlso _
                Not mField(i).EndsWith(mStringDelimiter) AndAlso _
                i < mField.GetUpperBound(0) Then
                mField(i + 1) = mField(i) & New String(mFieldSeparator) & mField(i + 1)
            Else
                t(c) = mField(i)
                c += 1
            End If
        Next
        ' Only the kept entries survive; c is at least 1 because the last field is never merged
        ' forward.
        mField = New String(c - 1) {}
        For i = 0 To c - 1
            mField(i) = t(i)
        Next
    End Sub

    Public ReadOnly Property CurrentLine() As String
        Get
            Return mCurrentLine
        End Get
    End Property

    Public ReadOnly Property EOF() As Boolean Implements IExtSrcManager.EOF
        Get
            Return mEOF
        End Get
    End Property

    Public ReadOnly Property PercentDone() As Long Implements IExtSrcManager.PercentDone
        Get
            ' The Single is rounded to a Long, so callers see whole percentages.
            Return mPercentDone
        End Get
    End Property

    Public Property Field(ByVal Index As Integer) As String Implements IExtSrcManager.Field
        Get
            Try
                ' An index past the array gives "" instead of an error, so callers can ask for
                ' more fields than a short line has.
                If Index > mField.GetUpperBound(0) Then
                    Field = ""
                Else
                    If mField(Index) Is Nothing Then
                        mField(Index) = ""
                    End If
                    ' Strips the string delimiter from both ends; a Nothing slot is first stored
                    ' back as "".
                    Field = mField(Index).Trim(mStringDelimiter)
                End If
            Catch ex As Exception
                Throw ex
            End Try

        End Get
        Set(ByVal Value As String)
            Try
                mField(Index) = Value
            Catch ex As Exception
                Throw ex
            End Try

        End Set
    End Property

    Public Property FieldCount() As Integer Implements IExtSrcManager.FieldCount
        Get
            Return mFieldCount
        End Get
        Set(ByVal Value As Integer)
            mFieldCount = Value
            ' Reallocating discards earlier values, so set this before filling Field for PutLine.
            mField = New String(mFieldCount - 1) {}
        End Set
    End Property

    Public Property FieldSeparator() As String
        Get
            Return mFieldSeparator
        End Get
        Set(ByVal Value As String)
            ' The string is stored as a character array.
            mFieldSeparator = Value
        End Set
    End Property

    Public Property RecordType() As TypeIE
        Get
            Return mTypeIE
        End Get
        Set(ByVal Value As TypeIE)
            mTypeIE = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns lines read, while the setter moves the stream to a byte offset and leaves
    ''' RowPos and the progress counters unchanged.
    ''' </summary>
    Public Property FilePos() As Long
        Get
            Return RowPos
        End Get
        Set(ByVal Value As Long)
            SrReadLine.BaseStream.Seek(Value, SeekOrigin.Begin)
        End Set
    End Property

    Public ReadOnly Property FileName() As String
        Get
            Return mFileName
        End Get
    End Property

    Public Property StringDelimiter() As Char
        Get
            Return mStringDelimiter
        End Get
        Set(ByVal Value As Char)
            mStringDelimiter = Value
        End Set
    End Property


End Class
