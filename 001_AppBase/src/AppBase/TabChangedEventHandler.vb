' Declares a delegate for callbacks given the previous and current tab pages.
Namespace AppBase
Public Delegate Sub TabChangedEventHandler(ByVal old As TabPageInfo, ByVal cur As TabPageInfo)

End Namespace
