' Shows translation rows for structure lines and saves edits back to one of two tables, either the
' standard one or the exceptions one, chosen by the Eccezioni argument. The constructor creates
' only the writer object for the chosen table and stores the flag in prvEccezioni. Update then
' checks the same flag, so it always uses the writer that was created. Both writers get the same
' field list, so the columns read here match the columns written back.
Imports AppDb
Imports AppDBBaseClass
Namespace AppBase
Public Class DEStruttureRigheTrad
    Inherits AppDb.AppDbTable
    Private prvEccezioni As Boolean = False

    Private wStruttureRigheTrad As AppDBBaseClass.StruttureRigheTrad
    Private wStruttureRigheTradEcc As StruttureRigheTradEcc
    Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal Eccezioni As Boolean)
        MyBase.New(DataAdapterConn, Name, True)
        If Eccezioni Then
            ' Traduzioni is the left side of the outer join, so every translation is listed even
            ' when it has no exception row; the SRT columns are then null.
            MyBase.FromString = "Traduzioni T LEFT OUTER JOIN StruttureRigheTradEcc SRT ON T.Codice=SRT.CodTraduzione"
            wStruttureRigheTradEcc = New AppDBBaseClass.StruttureRigheTradEcc(DataAdapterConn, "Conti_Trad_Ecc")
            wStruttureRigheTradEcc.FieldsNameList = "Codice,Conto,SottoConto,CodTraduzione,Descrizione"
        Else
            MyBase.FromString = "Traduzioni T LEFT OUTER JOIN StruttureRigheTrad SRT ON T.Codice=SRT.CodTraduzione"
            wStruttureRigheTrad = New AppDBBaseClass.StruttureRigheTrad(DataAdapterConn, "Conti_Trad")
            wStruttureRigheTrad.FieldsNameList = "Codice,Conto,SottoConto,CodTraduzione,Descrizione"
        End If
        ' The key uses all four columns because one Codice can have many account and sub-account
        ' rows, and each can have several translations.
        MyBase.KeyFieldsList = "Codice,Conto,Sottoconto,CodTraduzione"
        ' T.Descrizione is renamed LangDesc so it does not clash with SRT.Descrizione, which is
        ' the column that is saved.
        MyBase.FieldsNameList = "SRT.Codice AS Codice,SRT.Conto AS Conto,SRT.Sottoconto AS Sottoconto,SRT.CodTraduzione,T.Descrizione AS LangDesc,SRT.Descrizione"
        prvEccezioni = Eccezioni
    End Sub
    Public Overrides Function Update() As Object
        If prvEccezioni Then
            ' The writer gets the in-memory table shared with this view, so inserts, updates and
            ' deletes made here are all sent to the exceptions table.
            wStruttureRigheTradEcc.Update(MyBase.GetIntDataTable, True, AvaiableOperationType.DB_INSERT Or AvaiableOperationType.DB_UPDATE Or AvaiableOperationType.DB_DELETE)
        Else
            wStruttureRigheTrad.Update(MyBase.GetIntDataTable, True, AvaiableOperationType.DB_INSERT Or AvaiableOperationType.DB_UPDATE Or AvaiableOperationType.DB_DELETE)
        End If
    End Function
End Class
End Namespace
