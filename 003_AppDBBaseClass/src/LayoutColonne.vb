' Wraps the StampaTemplateColonne table with default values for its columns. An optional filter
' selects the rows of one template code, and a computed label column can be added on demand to the
' in-memory table.
Imports AppDb

Public Class LayoutColonne
    Inherits AppDbLGTable

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)

        MyBase.New(DataAdapterConn, Name)

        ' Imposta parametri specifici della classe
        MyBase.FromString = "StampaTemplateColonne"
        Me.KeyFieldsList = "Codice,Conto,Sottoconto,Posizione"

        LoadDefaultValue = True

        Me.DefaultValues("Posizione") = 0
        Me.DefaultValues("TipoContenuto") = 0
        Me.DefaultValues("NoContenuto") = "F"
        Me.DefaultValues("TipoBilancio") = 1
        Me.DefaultValues("Divisa") = 1
        Me.DefaultValues("Periodo") = "A"
        Me.DefaultValues("Bordo") = 0

    End Sub

    ''' <summary>
    ''' TemplateID fills the first placeholder and the other two receive the same literal.
    ''' Predefinito true keeps rows whose Conto and Sottoconto both equal that literal; false keeps
    ''' rows where both differ from it.
    ''' </summary>
    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal TemplateID As Integer, ByVal Predefinito As Boolean)
        Me.New(DataAdapterConn, Name)

        If Predefinito Then
            Me.WhereString = "Codice = ? AND Conto = ? AND Sottoconto = ?"
        Else
            Me.WhereString = "Codice = ? AND Conto <> ? AND Sottoconto <> ?"
        End If
        Me.Param(0) = TemplateID
        Me.Param(1) = "_@"
        Me.Param(2) = "_@"

    End Sub

    ''' <summary>
    ''' Adds the expression column only once: a later call finds Descrizione present and leaves the
    ''' table unchanged. Doubling single quotes keeps the text a valid expression literal, so
    ''' Descrizione "Col" with Posizione 2 shows "Col2".
    ''' </summary>
    Public Function AddColumns(ByVal Descrizione As String) As Object
        ' Aggiunge la colonna solo se già non è presente
        With GetIntDataTable()
            If Not .Columns("Descrizione") Is Nothing Then Exit Function
            .Columns.Add("Descrizione", GetType(String), "'" & Replace(Descrizione, "'", "''") & "' + Posizione")
        End With
    End Function

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

    Public Function GetDataTable() As DataTable

        Return Me.GetIntDataTable()

    End Function

    Public Function GetTableSchema()

        MyBase.GetTableSchema()

    End Function

End Class
