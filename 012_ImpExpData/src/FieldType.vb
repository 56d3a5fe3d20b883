''' <summary>
''' Codes are not contiguous, so never derive a kind by counting.
''' </summary>
Public Enum FieldType As Integer
    [INT] = 1
    [VARCHAR] = 10
    [FIXCHAR] = 11
    [ATTRIB] = 20 'return fields with attribute
End Enum
