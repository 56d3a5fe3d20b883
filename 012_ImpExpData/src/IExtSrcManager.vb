''' <summary>
''' Line-by-line access to an external source, with indexed fields, an end flag and progress.
''' </summary>
Interface IExtSrcManager

    Function GetLine() As Integer
    ReadOnly Property EOF() As Boolean
    ReadOnly Property PercentDone() As Long
    Property FieldCount() As Integer
    Function PutLine() As Integer
    Property Field(ByVal Index As Integer) As String

End Interface
