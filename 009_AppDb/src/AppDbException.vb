Imports System
''' <summary>
''' Carries a numeric error code in ErrNum next to the base message.
''' </summary>
Public Class AppDbException
    Inherits Exception

    Private prvErrNum As Integer
    Private prvMessage As String
    Private prvex As Exception
    Private prvFaultObject as Object

    Public ReadOnly Property ErrNum As Integer
    get
        return prvErrNum
    End get
    End Property

    '============================================================================
    ' Description:	Default Constructor overloads initialize the Library Exception 
    '				object. In the default constructor the prvErrNum is set to zero.
    ' Declaration:	public AppDbException()
    ' Parameters:	None
    ' Returns:		None
    ' Remarks:		This constructor initializes the Exception object.
    '============================================================================		
    Public Sub New()
    End Sub
	
    Public Sub New( Number As Integer, message As String )
        MyBase.New(message)
        prvErrNum=Number
    End Sub

End Class

''' <summary>
''' Derives from ApplicationException, not AppDbException, so a Catch for AppDbException does not
''' catch it.
''' </summary>
Public Class AppDbViolatedIndex
    Inherits ApplicationException

    Private prvTableName As String

    Public Sub New( ex As Exception, TableName As String )
        ' ex must not be Nothing. Only its InnerException becomes the inner exception, so ex
        ' itself is not in the chain. For table Orders the message reads "Violated index
        ' constraints in table Orders".
        MyBase.new( "Violated index constraints in table " & TableName, ex.InnerException )
        prvTableName = TableName
    End Sub

    public readonly Property TableName As String
    get
        return prvTableName
    End get
    End Property
End Class

Public Class AppDbNoNullAllowedException
    Inherits ApplicationException

    Private prvTableName As String

    Public Sub New( ex As Exception, TableName As String )
        ' Same rule as the index error: ex must not be Nothing and only ex.InnerException is kept.
        MyBase.new( "No NULL Value allowed in " & TableName, ex.InnerException )
        prvTableName = TableName
    End Sub

    public readonly Property TableName As String
    get
        return prvTableName
    End get
    End Property

End Class
