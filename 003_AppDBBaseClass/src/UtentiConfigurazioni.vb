' Points the base wrapper at UtentiConfigurazioni keyed on CodApp and UserID; the second
' constructor also presets a filter for one application and user.
Imports AppDb
Public Class UtentiConfigurazioni
    Inherits AppDb.AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "UtentiConfigurazioni"
        KeyFieldsList = "CodApp,UserID"
    End Sub
    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal CodApp As Integer, ByVal UserID As Integer)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "UtentiConfigurazioni"
        KeyFieldsList = "CodApp,UserID"
        ' Params 0 and 1 fill the two placeholders in order, so later loads read only rows for
        ' that CodApp and UserID.
        MyBase.WhereString = "CodApp=? AND UserID=?"
        Param(0) = CodApp
        Param(1) = UserID

    End Sub
    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

End Class
