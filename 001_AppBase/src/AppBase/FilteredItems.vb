' Declares a delegate type for callbacks that receive a single color.
Namespace AppBase
Public Delegate Sub EnterColorHandler(ByVal color As System.Drawing.Color)

End Namespace
