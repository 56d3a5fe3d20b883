' Holds one integer that is set when the object is built and read or changed through id.
Namespace AppBase
Public Class TreeNodeTabPage

    ''' <summary>
    ''' Backing value for id; any integer is accepted, with no checks.
    ''' </summary>
    Private index As Integer

    Public Sub New(ByVal index As Integer)
        Me.index = index
    End Sub


    Public Property id() As Integer
        Get
            Return index
        End Get
        Set(ByVal Value As Integer)
            index = Value
        End Set
    End Property


End Class
End Namespace
