' Wraps an existing IDataReader and passes row reading, result-set navigation, schema lookup,
' closing and column access straight through to it. The constructor keeps the inner reader in a
' field that every forwarding member reads. Dispose disposes that reader and then clears the
' field, so no member should be called after Dispose. Callers call Read before reading columns,
' and call NextResult to move to any later result set.
Imports System
Imports System.Data

Public Class AppDbDataReader
    Implements IDataReader

	Private prvProviderType As ProviderSupported
	''' <summary>
	''' Every forwarding member dereferences this field, so it must hold a reader from construction
	''' until Dispose.
	''' </summary>
	Private prvDataReaderObj As IDataReader	' the data reader object
    ''' <summary>
    ''' Stays False until the first Dispose. After that, later Dispose calls do nothing, so the
    ''' inner reader is disposed only once.
    ''' </summary>
    Private disposed As Boolean

	''' <summary>
	''' Dispose later disposes DataReaderObj, so this wrapper ends the inner reader's lifetime.
	''' Nothing is checked here, so passing Nothing only fails on first use.
	''' </summary>
	Public Sub New(ByVal ProviderType As ProviderSupported, ByVal DataReaderObj As IDataReader)
	prvProviderType = ProviderType
	prvDataReaderObj = DataReaderObj
    End Sub

    Public ReadOnly Property Depth() As Integer Implements IDataReader.Depth
			get
				Return prvDataReaderObj.Depth
			End get
    End Property


    Public ReadOnly Property IsClosed() As Boolean Implements IDataReader.IsClosed
	    get
			Return prvDataReaderObj.IsClosed
	    End get
    End Property

    Public ReadOnly Property RecordsAffected() As Integer Implements IDataReader.RecordsAffected
	    get
			Return prvDataReaderObj.RecordsAffected
	    End get
    End Property

    Public ReadOnly Property FieldCount() As Integer Implements IDataRecord.FieldCount
	    get
			Return prvDataReaderObj.FieldCount
	    End get
	End Property

	Default Public ReadOnly Property Item(ByVal name As String) As Object Implements IDataRecord.Item
	    get
			' In VB, assigning to the property name sets the value the getter returns.
			item = prvDataReaderObj.Item( name )
	    End get
	End Property
	''' <summary>
	''' Ordinal lookup follows IDataRecord, where column indexes start at 0.
	''' </summary>
	Default Public ReadOnly Property Item(ByVal i As Integer) As Object Implements IDataRecord.Item
	    get
			item = prvDataReaderObj.Item( i )
	    End get
	End Property

    Public Sub Close() Implements IDataReader.Close
		prvDataReaderObj.Close()
    End Sub

	Public Function GetSchemaTable() As DataTable Implements IDataReader.GetSchemaTable
		Dim Tbl as DataTable
		Tbl = prvDataReaderObj.GetSchemaTable()
		Return Tbl
    End Function

	''' <summary>
	''' Returns False when no result set remains. After True, Read must be called again before
	''' reading columns of the new set.
	''' </summary>
	Public Function NextResult() As Boolean Implements IDataReader.NextResult
		Dim ret as Boolean
		ret = prvDataReaderObj.NextResult()
		Return ret
    End Function

	''' <summary>
	''' The inner reader starts before the first row, so this must return True once before Item is
	''' read. False means the rows are used up.
	''' </summary>
	Public Function Read() As Boolean Implements IDataReader.Read
		Dim ret as Boolean
		ret = prvDataReaderObj.Read()
		Return ret
    End Function

    'Implement IDisposable.
    'Do not make this method Overridable.
    'A derived class should not be able to override this method.
    Public Sub Dispose() Implements IDisposable.Dispose
        'Check to see if Dispose has already been called.
        If Not Me.disposed Then
            ' Disposes the inner reader, which also ends any open reading on it.
            prvDataReaderObj.Dispose
            ' Clearing the field means any later forwarding call raises NullReferenceException
            ' instead of reaching a disposed reader.
            prvDataReaderObj = Nothing
            ' Set last, so the flag is True only once the inner reader has been disposed.
            Me.disposed = True
        End If
    End Sub

#Region " Unimplemented Functions "
    'unimplemented functions
    Private Function GetBoolean(ByVal i As Integer) As Boolean Implements System.Data.IDataRecord.GetBoolean
    End Function

    Private Function GetByte(ByVal i As Integer) As Byte Implements System.Data.IDataRecord.GetByte

    End Function

    Private Function GetBytes(ByVal i As Integer, ByVal fieldOffset As Long, _
    ByVal buffer() As Byte, ByVal bufferoffset As Integer, ByVal length As _
    Integer) As Long Implements System.Data.IDataRecord.GetBytes

    End Function

    Private Function GetChar(ByVal i As Integer) As Char Implements System.Data.IDataRecord.GetChar

    End Function

    Private Function GetChars(ByVal i As Integer, ByVal fieldoffset As Long, _
    ByVal buffer() As Char, ByVal bufferoffset As Integer, ByVal length _
    As Integer) As Long Implements System.Data.IDataRecord.GetChars

    End Function

    Private Function GetData(ByVal i As Integer) As System.Data.IDataReader _
    Implements System.Data.IDataRecord.GetData

    End Function

    Private Function GetDataTypeName(ByVal i As Integer) As String Implements _
    System.Data.IDataRecord.GetDataTypeName

    End Function

    Private Function GetDateTime(ByVal i As Integer) As Date Implements System.Data.IDataRecord.GetDateTime

    End Function

    Public Function GetDecimal(ByVal i As Integer) As Decimal Implements System.Data.IDataRecord.GetDecimal

    End Function
    Private Function GetDouble(ByVal i As Integer) As Double Implements System.Data.IDataRecord.GetDouble

    End Function

    Private Function GetFieldType(ByVal i As Integer) As Type Implements System.Data.IDataRecord.GetFieldType

    End Function

    Private Function GetFloat(ByVal i As Integer) As Single Implements System.Data.IDataRecord.GetFloat

    End Function

    Private Function GetGuid(ByVal i As Integer) As System.Guid Implements _
    System.Data.IDataRecord.GetGuid

    End Function

    Private Function GetInt16(ByVal i As Integer) As Short Implements System.Data.IDataRecord.GetInt16

    End Function

    Private Function GetInt32(ByVal i As Integer) As Integer Implements _
    System.Data.IDataRecord.GetInt32

    End Function

    Private Function GetInt64(ByVal i As Integer) As Long Implements System.Data.IDataRecord.GetInt64

    End Function

    Private Function GetName(ByVal i As Integer) As String Implements System.Data.IDataRecord.GetName

    End Function

    Private Function GetOrdinal(ByVal name As String) As Integer Implements _
    System.Data.IDataRecord.GetOrdinal

    End Function

    Private Function GetString(ByVal i As Integer) As String Implements _
    System.Data.IDataRecord.GetString

    End Function

    Private Function GetValue(ByVal i As Integer) As Object Implements _
    System.Data.IDataRecord.GetValue

    End Function

    Private Function GetValues(ByVal values() As Object) As Integer Implements _
    System.Data.IDataRecord.GetValues

    End Function

    Private Function IsDBNull(ByVal i As Integer) As Boolean Implements _
    System.Data.IDataRecord.IsDBNull
        ' Assigning to the function name sets its result. Checking this before Item lets callers
        ' tell a DBNull column from a real value.
        IsDBNull = prvDataReaderObj.IsDBNull( i )
    End Function

#End Region

End Class
