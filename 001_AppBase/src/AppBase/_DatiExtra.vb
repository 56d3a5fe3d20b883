' Declares the state shared by the parts of partial class _DatiExtra; the constructor only builds
' its designer components.
Imports AppBase.Funzioni_DatiExtra
Imports AppBase.Funzioni_ElencoDatiBilancio
Imports AppComponents.dsConfigurazione
Imports AppDb
Imports AppDBBaseClass
Imports AppObject.Assembly
Imports AppWindows


Namespace AppBase
Partial Public Class _DatiExtra
	Dim currConn As AppDbConnection
	Dim prvElencoDatiExtra As DefinizioneDatiExt
	Dim prvDatiExtra As DatiExtra

	''' <summary>
	''' WithEvents lets methods with a Handles clause react to this binding manager's events.
	''' </summary>
	Private WithEvents RigheDatiBindingMgr As AppDb.AppBindingManager

	Dim DatiBilCont As Contatore
	Public AppEnv As AppObject.AppEnv

	Public CodiceNota As Integer = -1
	Public CodiceDatoExt As Integer = -1

	Public Sub New()
		InitializeComponent()
	End Sub

End Class
End Namespace
