''' <summary>
''' Storage of the parameter collection: the one-based Collection that holds the parameters and
''' the provider command whose own parameter list is kept in step with it.
''' </summary>
Partial Public Class AppDbDataParameterCollection

	Private prvCollectionObj As Collection
	Friend fthCommandObj As IDbCommand

	Private ReadOnly Property IsSynchronized() As Boolean Implements ICollection.IsSynchronized
		Get
			Return False
		End Get
	End Property
End Class
