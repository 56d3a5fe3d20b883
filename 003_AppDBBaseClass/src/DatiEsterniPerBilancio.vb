''' <summary>
''' External data linked to one balance through BilanciDatiEsterni. The single ? marker in the
''' FROM text takes the balance code, so Param(0) must be set before the first read.
''' </summary>
Public Class DatiEsterniPerBilancio
    Inherits AppDb.AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "DatiEsterni INNER JOIN (SELECT BilancioID,DatiEsterniID FROM BilanciDatiEsterni WHERE BilancioID=?) T " & _
                            "ON DatiEsterni.CodDefinizione=T.DatiEsterniID"
        MyBase.FieldsNameList = "CodDefinizione,CodTabella,PosRiga,Colonna,Valore,Testo,BilancioID"
        MyBase.KeyFieldsList = "BilancioID,CodDefinizione,CodTabella,PosRiga,Colonna"
    End Sub

    Public Function GetDataTable() As DataTable
        Return MyBase.GetIntDataTable()
    End Function

    ''' <summary>
    ''' Comma list of the distinct Colonna values that the current WhereString selects for the
    ''' balance, in the order first read, e.g. "Imp,Descr". No rows give "".
    ''' </summary>
    Public Function LeggiElencoColonne(ByVal CodiceBilancio As Integer) As String
        Dim Colonne As New ArrayList

        MyBase.Param(0) = CodiceBilancio
        MyBase.GetTable()
        For Each Riga As DataRow In MyBase.GetIntDataTable.Rows
            If Not Colonne.Contains(Riga("Colonna")) Then Colonne.Add(Riga("Colonna"))
        Next
        Return Join(Colonne.ToArray, ",")
    End Function

End Class
