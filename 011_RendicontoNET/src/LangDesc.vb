''' <summary>
''' Rendiconto.NET's own texts (LangDesc.resx): the screens of this program read their captions
''' and messages through New ResourceManager(GetType(LangDesc)), under keys named
''' &lt;Screen&gt;_&lt;item&gt;.
''' </summary>
Friend Class LangDesc
End Class
