' Defines an exception type with no members beyond its base class.
Namespace AppBase
Public Class NoDataAvailableException
    Inherits System.ApplicationException
End Class
End Namespace
