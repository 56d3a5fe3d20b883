''' <summary>
''' Stand-in for the licence reader AppCore.AppCore that Bilancio.NET and Rendiconto.NET read at
''' start (010 NOTAUE.NET.vb, 011 StartUp.vb): the number of databases the licence allows and
''' whether it allows the external data source. The real reader is not part of this code. This
''' stand-in always refuses: it reads no file, key or setting, allows no database and no external
''' data source.
''' </summary>
Public Class AppCore

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Number of company databases the licence allows: none.
    ''' </summary>
    Public Function GetNumeroDBGestiti() As Integer
        Return 0
    End Function

    ''' <summary>
    ''' Whether the licence allows the external data source: it does not.
    ''' </summary>
    Public Function GetFonteDatiEsterna() As Boolean
        Return False
    End Function

End Class
