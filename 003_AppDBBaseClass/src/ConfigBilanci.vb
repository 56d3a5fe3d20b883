' Wraps two balance-sheet configuration tables as typed objects over the AppDb table base class.
' Each constructor only sets the base's source (FromString), key and field lists, and an optional
' filter. Loading and saving stay in the base and are reached through GetDataTable, GetTableSchema
' and Update.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports AppDb

Public Class ParametriImportazione
	Inherits AppDbLGTable
	Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)
		MyBase.New(DataAdapterConn, Name)
		MyBase.FromString = "Aziende"
		MyBase.KeyFieldsList = "Codice"
		MyBase.FieldsNameList = "Codice,CodAzienda,RagioneSociale,StrutturaID,Tipo"
	End Sub

	Public ReadOnly Property FromString() As String
		Get
			Return MyBase.FromString
		End Get
	End Property

	''' <summary>
	''' Writes changes through the base only while Validating is True; otherwise the call does
	''' nothing.
	''' </summary>
	Public Function Update()
		If Me.Validating Then MyBase.Update()
	End Function

	Public Function GetDataTable() As DataTable
		Return MyBase.GetIntDataTable
	End Function
End Class
Public Class ParametriBilancio
	Inherits AppDb.AppDbLGTable
	Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)
		MyBase.New(DataAdapterConn, Name)
		MyBase.FromString = "ParametriBilancio"
		MyBase.KeyFieldsList = "Codice,AziendaID"
	End Sub
	''' <summary>
	''' Reads the parameter sets linked to one company. The join keeps only PB columns, and the
	''' filter embeds the integer, so AziendaID 7 gives APB.AziendaID = 7.
	''' </summary>
	Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal AziendaID As Integer)
		MyBase.New(DataAdapterConn, Name)
		MyBase.FromString = "ParametriBilancio PB INNER JOIN Aziende_ParametriBilancio APB ON PB.Codice = APB.ParametroID"
		MyBase.FieldsNameList = "PB.Codice,PB.Descrizione,PB.StrutturaBilancio,PB.PrimaDivisa,PB.ArrotondaPD,PB.DecimaliContoPD,PB.DecimaliSottocontoPD,PB.SecondaDivisa,PB.ArrotondaSD,PB.DecimaliContoSD,PB.DecimaliSottocontoSD,PB.Intercompany,PB.SommaIntercompany,PB.TabellaGlobale"
		MyBase.KeyFieldsList = "Codice,AziendaID"
		MyBase.WhereString = "APB.AziendaID = " & AziendaID.ToString
	End Sub

	Public ReadOnly Property FromString() As String
		Get
			Return MyBase.FromString
		End Get
	End Property

	Public Function GetDataTable() As DataTable
		Return MyBase.GetIntDataTable
	End Function

	Public Sub GetTableSchema()
		MyBase.GetTableSchema()
	End Sub
End Class
