Imports AppDb
Public Class FormuleParametri
    Inherits AppDbTable

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString()
        End Get
    End Property

    ''' <summary>
    ''' Lists the parameters of the single formula whose code is FormulaID.
    ''' </summary>
    Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal FormulaID As Integer)
        MyBase.New(DataAdapterConn, Name)

        ' MODIFICARE QUI
        ' ----------------------------------
        '%% MODIFY START
        ' Modificare qui la clausola FROM. Es: CampiBalance 
        MyBase.FromString = "FormuleParametri INNER JOIN FormulaSintassi ON FormuleParametri.CodFormula = FormulaSintassi.Codice INNER JOIN FormulaParametri ON FormuleParametri.CodParametro = FormulaParametri.Codice"
        ' Modificare qui la lista dei campi. Es: CampiBalance.CodConto,CampiBalance.Descrizione
        MyBase.FieldsNameList = "FormuleParametri.CodParametro,FormulaParametri.Parametro,FormulaParametri.Tipo,FormuleParametri.Posizione"
        ' Modificare qui la lista dei campi chiave (come elencati nella clausola FROM). Es: CampiBalance.CodConto
        MyBase.KeyFieldsList = "FormulaSintassi.Codice,FormuleParametri.CodParametro"
        ' Parameters come back in their Posizione order.
        MyBase.OrderFieldsList = "FormulaSintassi.Codice,FormuleParametri.Posizione"
        '%% MODIFY END
        ' ----------------------------------

        '%% NO MODIFY START
        MyBase.WhereString = "FormulaSintassi.Codice = ?"
        MyBase.Param(0) = FormulaID
        ' Called last, so the table it reads already has the filter and its parameter set.
        AddColumns()
        '%% NO MODIFY END

    End Sub

    Private Function AddColumns()
        ' No type is given, so the column holds String values.
        Dim Colonna As New DataColumn("Valore")
        Dim DT As DataTable

        DT = MyBase.GetIntDataTable()
        ' Aggiungo la colonna alla tabella.
        DT.Columns.Add(Colonna)

    End Function

    Public Function GetDataTable() As DataTable

        GetDataTable = MyBase.GetIntDataTable()

    End Function
End Class
