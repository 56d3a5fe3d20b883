' Lists the historical exchange header rows of each company, joining them with the company table
' to show code and business name. The second constructor narrows the same list to companies linked
' to a user, binding that user as the only query parameter. Update writes the loaded table back
' through a separate CambioStoricoTeste object, and Validating reports through ErrorCode whether
' the required IDs are present.
Imports AppDBBaseClass
Imports AppDb

Namespace AppBase
Public Class DECambioStorico
	Inherits AppDbTable

#Region " Class Implementation "

	Private wCambioStoricoTeste As CambioStoricoTeste

	Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)

		MyBase.New(DataAdapterConn, Name)

        ' The join attaches company code and name to every header row, and the CodiceAzienda alias
        ' keeps the company key apart from the header's own Codice column.
        MyBase.FromString = "Aziende A INNER JOIN CambioStoricoTeste CS ON A.Codice = CS.AziendaID"
        Me.FieldsNameList = "A.Codice AS CodiceAzienda,A.CodAzienda,A.RagioneSociale,CS.Codice,CS.AziendaID,CS.StrutturaBilancioID,CS.PrimaDivisaID,CS.SecondaDivisaID"
        Me.OrderFieldsList = "RagioneSociale"
		Me.LoadDefaultValue = True

        wCambioStoricoTeste = New CambioStoricoTeste(DataAdapterConn, "CambioStoricoTeste")

    End Sub

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal UserID As String)
        Me.New(DataAdapterConn, Name)
        ' This constructor first runs the base one and then replaces its FROM clause. The field
        ' list is rewritten because the alias changes from A to Aziende. The subquery's ? marker
        ' is bound from Param(0), so only companies linked to UserID in UtentiAziende are listed.
        MyBase.FromString = "Aziende INNER JOIN (SELECT AziendaID FROM UtentiAziende WHERE UtentiAziende.UserID = ?) UA ON Aziende.Codice = UA.AziendaID" & _
              " INNER JOIN CambioStoricoTeste CS ON Aziende.Codice = CS.AziendaID"
        Me.FieldsNameList = "Aziende.Codice AS CodiceAzienda,Aziende.CodAzienda,Aziende.RagioneSociale,CS.Codice,CS.AziendaID,CS.StrutturaBilancioID,CS.PrimaDivisaID,CS.SecondaDivisaID"
        Me.Param(0) = UserID

    End Sub
#End Region

#Region "  Data Member "
	Public ReadOnly Property FromString() As String
		Get
			Return MyBase.FromString
		End Get

	End Property

#End Region

#Region "   Method Override    "
	Public Overrides Function Update() As Object
		' The write goes through the separate CambioStoricoTeste object, and its field list holds
		' only base-table columns, so the joined company columns are never written. Only inserts
		' and deletes are requested.
		wCambioStoricoTeste.ParameterType = AppDbTable.ParameterTypeAvaiable.INTERNAL
		wCambioStoricoTeste.FieldsNameList = "Codice,AziendaID,StrutturaBilancioID,PrimaDivisaID,SecondaDivisaID"
		wCambioStoricoTeste.Update(Me.GetIntDataTable, True, AppDbTable.AvaiableOperationType.DB_INSERT Or AppDbTable.AvaiableOperationType.DB_DELETE)
	End Function

    Public Overrides Function Validating() As Object
        Dim ReturnValue As Boolean = False
        ' ErrorCode becomes 1 and the result False if any of the four IDs is DBNull; otherwise
        ' ErrorCode is 0 and the result True.
        If Me.Item("AziendaID") Is DBNull.Value Or _
           Me.Item("StrutturaBilancioID") Is DBNull.Value Or _
           Me.Item("PrimaDivisaID") Is DBNull.Value Or _
           Me.Item("SecondaDivisaID") Is DBNull.Value Then
            Me.ErrorCode = 1
        Else
            Me.ErrorCode = 0
            ReturnValue = True
        End If
        Return ReturnValue
    End Function
#End Region

End Class
End Namespace
