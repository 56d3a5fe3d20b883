' Builds, at construction, a table of the balance rows with sub-account '000' that either belong
' to one given account or carry a non-null, non-zero adjustment.
Imports AppDb
Imports AppDBBaseClass
Imports AppObject

Namespace AppBase
Public Class DEVariazioneConti
    Inherits DEBilanciRighe

    Private WithEvents CurrTable As DataTable

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, CodiceBilancio As Integer, CodTraduzione As Integer, Conto As String)
        MyBase.New(DataAdapterConn, Name, CodiceBilancio, CodTraduzione)
        ' Quotes in Conto are doubled and Nothing becomes an empty string, so an account code A'B
        ' is matched as 'A''B'.
        MyBase.WhereString = "(BR.BilancioID=? AND BR.Sottoconto='000') AND (BR.Conto IN ('" + If(Conto, String.Empty).Replace("'", "''") + "') OR (BR.RettificaImporto <> 0 AND NOT BR.RettificaImporto IS Null))"
        CurrTable = MyBase.GetIntDataTable()
    End Sub

    Public Event SottocontiModificati(ByVal Conto As String, ByVal Sottoconto As String)

End Class
End Namespace
