' Carries a conflict message to import event handlers and returns their choice in the writable
' Cancel field, initially False.
Imports System.ComponentModel
Namespace AppBase
Public Class ConflittoImportazioneEventArgs
    Inherits System.EventArgs
    Public Cancel As Boolean
    Private _Message As String
    Public ReadOnly Property Message
        Get
            Return _Message
        End Get
    End Property
    Public Sub New(ByVal Message As String)
        Cancel = False
        _Message = Message
    End Sub
End Class
End Namespace
