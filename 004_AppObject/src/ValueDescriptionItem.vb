' Pairs a stored value of any type with a description; the constructor sets both, and either can
' be changed later through its property.
Option Explicit On 
Imports Microsoft.VisualBasic
Public Class ValueDescriptionItem
	''' <summary>
	''' Typed as Object, so value types are boxed when stored.
	''' </summary>
	Private prvValue As Object
	Public Property StoreValue() As Object
		Get
			StoreValue = prvValue
		End Get
		Set(ByVal Value As Object)
			prvValue = Value
		End Set
	End Property

	Private prvDesc As String
	Public Property Description() As String
		Get
			Description = prvDesc
		End Get
		Set(ByVal Value As String)
			prvDesc = Value
		End Set
	End Property

	Public Sub New(ByVal StoreValue As Object, ByVal Description As String)
		prvValue = StoreValue
		prvDesc = Description
	End Sub
End Class
