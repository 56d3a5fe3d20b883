''' <summary>
''' Exception that carries a caller-supplied integer error number, readable through ErrNum,
''' alongside the message passed to the base.
''' </summary>
Public Class MapExecException
    Inherits Exception
    Private prvErrNum As Integer
    Private prvMessage As String
    Private prvex As Exception
    Public ReadOnly Property ErrNum() As Integer
        Get
            Return prvErrNum
        End Get
    End Property
    Public Sub New(ByVal Number As Integer, ByVal message As String)
        MyBase.New(message)
        ' Every instance reports this same fixed Source tag, whatever code constructs it.
        Me.Source = "[ImpExpData Module]"
        prvErrNum = Number
    End Sub
End Class
