' Part of the command that holds its parameter collection object.
Partial Public Class AppDbCommand

	Private prvParameterCollectionObj As AppDbDataParameterCollection

End Class
