' Shared input-event handler that empties the sending control's text; the sender must be a
' Control.
Namespace AppBase
Public Class EventError

    Public Shared Sub InputEventError(ByVal sender As System.Object, ByVal e As System.EventArgs)

        CType(sender, Control).Text = ""

    End Sub


End Class
End Namespace
