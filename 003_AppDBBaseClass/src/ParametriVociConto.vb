''' <summary>
''' Balance parameters (ParametriVociConto). Rows of Tipo 1 are the squaring parameters that a
''' structure line points at through StruttureRighe.Parametro; their Categoria is the CodiceDb of
''' a category row, which has a Tipo other than 1.
''' </summary>
Public Class ParametriVociConto
    Inherits AppDb.AppDbTable

    ''' <summary>
    ''' Which lines a category is offered for: accounts (UsaInConto) or sub-accounts
    ''' (UsaInSottoconto).
    ''' </summary>
    Public Enum TipoVoceConto
        Conti = 1
        SottoConti = 2
    End Enum

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "ParametriVociConto"
        MyBase.KeyFieldsList = "Tipo,CodiceDb"
        MyBase.FieldsNameList = "Tipo,CodiceDb,Descrizione,Categoria,UsaInConto,UsaInSottoconto,TipoCE"
    End Sub

    ''' <summary>
    ''' The lines of one structure that carry a parameter, with the line's description in the
    ''' given translation and the parameter's code, category and description.
    ''' </summary>
    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal CodiceStruttura As Integer, ByVal CodTraduzione As Integer)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "(ParametriVociConto PVC INNER JOIN StruttureRighe SR ON PVC.CodiceDb = SR.Parametro) LEFT OUTER JOIN " & _
                            "StruttureRigheTrad SRT ON SR.Codice = SRT.Codice AND SR.Conto = SRT.Conto AND SR.Sottoconto = SRT.Sottoconto"
        MyBase.FieldsNameList = "SR.Conto AS Conto,SR.Sottoconto AS Sottoconto,SRT.Descrizione AS DescrizioneConto,PVC.CodiceDb AS CodiceDb," & _
                                "PVC.Categoria AS Categoria,PVC.Descrizione AS Descrizione"
        MyBase.KeyFieldsList = "Conto,Sottoconto"
        ' Param order follows the placeholders: the structure first, then the translation.
        MyBase.WhereString = "(SR.Codice = ?) AND (SRT.CodTraduzione = ?) AND NOT (SR.Parametro IS NULL) AND (SR.Parametro <> 0) AND (PVC.Tipo = 1)"
        MyBase.Param(0) = CodiceStruttura
        MyBase.Param(1) = CodTraduzione
    End Sub

    Public Function GetDataTable() As DataTable
        Return MyBase.GetIntDataTable()
    End Function

    Public Function GetIntTable() As DataTable
        Return MyBase.GetIntDataTable()
    End Function

    ''' <summary>
    ''' Loads and returns the categories (Tipo, CodiceDb, Descrizione) that hold at least one
    ''' squaring parameter usable on accounts or on sub-accounts.
    ''' </summary>
    Public Function LeggiCategorieParam(ByVal Tipo As TipoVoceConto) As DataTable
        MyBase.FieldsNameList = "Tipo,CodiceDb,Descrizione"
        If Tipo = TipoVoceConto.Conti Then
            MyBase.WhereString = "Tipo<>1 AND CodiceDb IN (SELECT Categoria FROM ParametriVociConto WHERE Tipo=1 AND UsaInConto='T')"
        Else
            MyBase.WhereString = "Tipo<>1 AND CodiceDb IN (SELECT Categoria FROM ParametriVociConto WHERE Tipo=1 AND UsaInSottoconto='T')"
        End If
        MyBase.GetTable()
        Return MyBase.GetIntDataTable()
    End Function

    ''' <summary>
    ''' Clears the parameter of every line of the structure.
    ''' </summary>
    Public Shared Sub CancellaParametri(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal CodiceStruttura As Integer)
        Dim Cmd As New AppDb.AppDbCommand(DataAdapterConn.ProviderType)

        Cmd.Connection = DataAdapterConn
        Cmd.Parameters.Add(CType(Cmd.CreateParameter("@Codice"), AppDb.AppDbDataParameter))
        Cmd.Parameters(0).Value = CodiceStruttura
        Cmd.CommandText = "UPDATE StruttureRighe SET Parametro = NULL WHERE Codice = ?"
        Cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Sets the parameter of one line of the structure; False when the structure has no such
    ''' line.
    ''' </summary>
    Public Shared Function SalvaParametro(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal CodiceStruttura As Integer, _
                                          ByVal Conto As String, ByVal Sottoconto As String, ByVal CodiceDb As Integer) As Boolean
        Dim Cmd As New AppDb.AppDbCommand(DataAdapterConn.ProviderType)

        Cmd.Connection = DataAdapterConn
        Cmd.Parameters.Add(CType(Cmd.CreateParameter("@Parametro"), AppDb.AppDbDataParameter))
        Cmd.Parameters.Add(CType(Cmd.CreateParameter("@Codice"), AppDb.AppDbDataParameter))
        Cmd.Parameters.Add(CType(Cmd.CreateParameter("@Conto"), AppDb.AppDbDataParameter))
        Cmd.Parameters.Add(CType(Cmd.CreateParameter("@Sottoconto"), AppDb.AppDbDataParameter))
        Cmd.Parameters(0).Value = CodiceDb
        Cmd.Parameters(1).Value = CodiceStruttura
        Cmd.Parameters(2).Value = Conto
        Cmd.Parameters(3).Value = Sottoconto
        Cmd.CommandText = "UPDATE StruttureRighe SET Parametro = ? WHERE Codice = ? AND Conto = ? AND Sottoconto = ?"
        Return Cmd.ExecuteNonQuery() > 0
    End Function

End Class
