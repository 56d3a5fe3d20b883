Imports AppDb
Public Class FormuleVociConto
    Inherits AppDbTable

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString()
        End Get
    End Property

    ''' <summary>
    ''' Reads FormuleVociConto without any filter. A row is identified by Conto, Sottoconto and Tipo
    ''' together.
    ''' </summary>
    Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)

        ' MODIFICARE QUI
        ' ----------------------------------
        '%% MODIFY START
        MyBase.FromString = "FormuleVociConto"
        MyBase.KeyFieldsList = "Conto,Sottoconto,Tipo"
        '%% MODIFY END
        ' ----------------------------------

    End Sub

    ''' <summary>
    ''' Lists the formulas of every account line of one structure, each with its description in the
    ''' chosen translation.
    ''' </summary>
    Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal CodStruttura As Integer, ByVal CodTraduzione As Integer)
        MyBase.New(DataAdapterConn, Name)

        ' MODIFICARE QUI
        ' ----------------------------------
        '%% MODIFY START
        ' Modificare qui la clausola FROM. Es: CampiBalance 
        MyBase.FromString = "StruttureRighe AS SR " & _
        "INNER JOIN StruttureRigheForm AS SRF " & _
        "ON SR.Codice = SRF.Codice AND " & _
        "SR.Conto = SRF.Conto AND " & _
        "SR.Sottoconto = SRF.SottoConto " & _
        "LEFT OUTER JOIN StruttureRigheTrad AS SRT " & _
        "ON SR.Codice = SRT.Codice AND " & _
        "SR.Conto = SRT.Conto AND " & _
        "SR.Sottoconto = SRT.SottoConto "
        ' Modificare qui la lista dei campi. Es: CampiBalance.CodConto,CampiBalance.Descrizione
        MyBase.FieldsNameList = "SR.Conto,SR.Sottoconto,SRT.Descrizione AS DescrizioneConto,SRF.Tipo,SRF.Formula"
        ' Modificare qui la lista dei campi chiave (come elencati nella clausola FROM). Es: CampiBalance.CodConto
        MyBase.KeyFieldsList = "SR.Conto,SR.Sottoconto,SRF.Tipo"
        '%% MODIFY END
        ' ----------------------------------

        '%% NO MODIFY START
        MyBase.Param(0) = CodStruttura
        MyBase.Param(1) = CodTraduzione
        ' The two ? placeholders are bound by position, so Param(0) must stay the structure code
        ' and Param(1) the translation code. Because the WHERE tests SRT.CodTraduzione, lines with
        ' no row in that translation are not returned, despite the outer join.
        MyBase.WhereString = "(SR.Codice = ?) AND (SRT.CodTraduzione = ?)"
        '%% NO MODIFY END

    End Sub


    Public Function GetIntTable() As DataTable

        GetIntTable = MyBase.GetIntDataTable()

    End Function
End Class
