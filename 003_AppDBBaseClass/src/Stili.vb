''' <summary>
''' Text styles (font, flags and colours) shared by grids, tables and prints. Codice 0 is the
''' default style, negative codes are system styles and positive codes are the users' own.
''' </summary>
Public Class Stili
    Inherits AppDb.AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "Stili"
        MyBase.KeyFieldsList = "Codice"
        MyBase.FieldsNameList = "Codice,Nome,NomeFont,SizeFont,Grassetto,Corsivo,Sottolineato,Barrato,BackColor,ForeColor,TabellaGlobale,EntitaLocale"
        ' A new style starts as the default style (Codice 0): the screen reads its font, size, colours and flags.
        LoadDefaultValue = True
        DefaultValues("NomeFont") = "Microsoft Sans Serif"
        DefaultValues("SizeFont") = 8.25
        DefaultValues("Grassetto") = "F"
        DefaultValues("Corsivo") = "F"
        DefaultValues("Sottolineato") = "F"
        DefaultValues("Barrato") = "F"
        DefaultValues("BackColor") = "255,255,255"
        DefaultValues("ForeColor") = "0,0,0"
    End Sub

    Public Function GetDataTable() As DataTable
        Return MyBase.GetIntDataTable()
    End Function

    ''' <summary>
    ''' Adds the default style (Codice 0) to the rows already loaded, whatever WhereString
    ''' selected them; the WhereString is left as it was.
    ''' </summary>
    Public Sub LoadDefaultStyle()
        Dim Filtro As String = MyBase.WhereString

        MyBase.WhereString = "Codice=0"
        MyBase.GetTable(False)
        MyBase.WhereString = Filtro
    End Sub

End Class
